' Prints a set of form sheets for one declaration. IniziaStampa reads the company, the cover
' record and every recipient row over the ADODB connection held in Base. It copies them into
' string arrays whose indexes mirror the numeric suffixes of the table columns, then passes those
' arrays to CreaFoglio1 through CreaFoglio8. For each recipient in table D it walks the G1 modules
' in MODULO order, joining the G2 and G3 rows that share ID, company, PROGRESSIVO and MODULO, and
' then reads the H rows. CampoDiTabella turns a requested sort name into a real column of D before
' that name enters the SQL text. When a file named CU2017.sln sits in the startup folder, no table
' is read and every sheet is built once from runs of X.
Imports ADODB
Imports System.IO
Imports System.Windows.Forms
Imports DllStampaModello.BasCostanti
Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloSintetico


   ''' <summary>
   ''' Returns what ControllaEsistenzaModelli(Path) reports, and reads tables only when that is
   ''' True. The X-filled run builds its sheets whatever that check returned. Progressivo 0 prints
   ''' all recipients, while a nonzero value limits the run to that PROGRESSIVO. CampoDOrdinamento
   ''' names the column of D to sort by, and a non-empty CampoOrdinamentoDaStampare keeps only
   ''' recipients whose sort column equals it.
   ''' </summary>
   Public Function IniziaStampa(ByVal Path As String, ByVal Idc As String, ByVal ConnessioneVista As String, ByVal CodiceAzienda As String, ByVal Progressivo As Long _
                                , ByVal CampoDOrdinamento As String, ByVal CampoOrdinamentoDaStampare As String) As Boolean
      ' Set first so the function has a defined result even if an error jumps to L1 before the
      ' template check below overwrites it.
      IniziaStampa = True
      ' On any runtime error control goes to L1. If Resume Next is taken there, execution
      ' continues at the statement after the failing one, so a bad field or query skips just that
      ' step rather than the whole run.
      On Error GoTo L1

      ' Arrays are declared by upper bound, so S(39) holds slots 0 to 39. Sq, Sc and ScFF are
      ' indexed directly by the three-digit suffix of their DB001, DC001 or DF001 columns, so for
      ' example Sq(444) receives DB001444.
      Dim S(39) As String 'F001
      Dim Sq(444) As String 'G1

      Dim Sc(813) As String 'G2

      Dim ScFF(920) As String 'G2

      ' H collects the G2 fields DB601 to DB610 in slots 1 to 67, laid out in the groups described
      ' where they are filled.
      Dim H(67) As String
      ' CFQUADRO3 to CFQUADRO6 each hold 12 marks, one per character of a code taken from ScFF(8),
      ' ScFF(36), ScFF(38) and ScFF(46) respectively.
      Dim CFQUADRO3(12) As String
      Dim CFQUADRO4(12) As String
      Dim CFQUADRO5(12) As String
      Dim CFQUADRO6(12) As String

      ' QuadroH is indexed by AU001 field suffix, up to 138.
      Dim QuadroH(138) As String

      ' One character of the company's RCFRS column per slot, from index 1.
      Dim RCFRS(16) As String

      Dim CFRAPPRESENTANTE As String
      Dim CODICECARICA As String
      Dim COGNOMERAPPRESENTANTE As String
      Dim NOMERAPPRESENTANTE As String

      Dim COMUNEAZ As String
      Dim PROVINCIAAZ As String
      Dim INDIRIZZOAZ As String
      Dim CAPAZ As String
      Dim CODICEATTIVITAAZ As String
      Dim CODICESEDEAZ As String

      ' Declared as Object because it receives either an empty string or the raw ANNOTAZIONI
      ' value, which is then handed to CreaFoglio5.
      Dim Annot As Object

      Dim DATAFIRMA As String

      Dim J As Integer

      ' These locals start empty so that, if AB_AZIENDE has no matching row, the S slots filled
      ' from them for each recipient get empty strings rather than Nothing.
      CFRAPPRESENTANTE = ""
      CODICECARICA = ""
      COGNOMERAPPRESENTANTE = ""
      NOMERAPPRESENTANTE = ""

      COMUNEAZ = ""
      PROVINCIAAZ = ""
      INDIRIZZOAZ = ""
      CAPAZ = ""
      CODICEATTIVITAAZ = ""
      CODICESEDEAZ = ""

      DATAFIRMA = ""
      ' TbPrincipale is reused for three successive queries (company, cover record, recipients),
      ' and TbGruppo1 serves both the G1 modules and the H rows. Each query is closed before its
      ' variable is opened again.
      Dim TbPrincipale As New Recordset
      Dim TbGruppo1 As New Recordset
      Dim TbGruppo2 As New Recordset
      Dim TbGruppo3 As New Recordset
      Dim ControllaPersonale As Boolean

      ' Clears the list view on FrmL and drops PDFPrincipale, so nothing from an earlier call
      ' carries into this run.
      FrmL.lstvLista.Items.Clear()
      PDFPrincipale = Nothing

      ' PathModelli and IDs are class-level, so the template folder and identifier remain
      ' available to other members of the class after this call.
      PathModelli = Path

      IDs = Idc

      ' Every query below runs on Base, which is closed and released at the end of this method, so
      ' ApriDataBase has to run first on each call.
      ApriDataBase(ConnessioneVista)
      IniziaStampa = ControllaEsistenzaModelli(Path)

      ' X-filled run: triggered only by the presence of CU2017.sln beside the executable. It sets
      ' Prova, fills every company field with runs of X, and builds each sheet once with
      ' progressive "0", module "XX" and the all-X code.
      If System.IO.File.Exists(Application.StartupPath & "\CU2017.sln") = True Then

         Prova = True
         CFAZINTERO = "XXXXXXXXXXXXXXXX"
         Dim Indice As Integer
         ' CFAZ is used from index 1, one X per character of the 16-character CFAZINTERO above.
         For Indice = 1 To 16
            Me.CFAZ(Indice) = "X"
         Next
         DENOMINAZIONEAZ = "XXXXXXXXXXXXXXX"
         NOMEAZ = "XXXXXXXXXXXXXXX"
         TELAZ = "XXXXXXXXXXXXXXX"
         EMAILAZ = "XXXXXXXXXXXXXXX"

         For Indice = 1 To 16
            RCFRS(Indice) = "X"
         Next

         CFRAPPRESENTANTE = "XXXXXXXXXXXXXXXX"
         CODICECARICA = "XXXXXX"
         COGNOMERAPPRESENTANTE = "XXXXXXXXXXXXXXX"
         NOMERAPPRESENTANTE = "XXXXXXXXXXXXXXX"
         CFINTERMEDIARIO = "XXXXXXXXXXXXXXXX"

         COMUNEAZ = "XXXXXXXXXXXXXXXX"
         PROVINCIAAZ = "XX"
         INDIRIZZOAZ = "XXXXX"
         CAPAZ = "XXXXXXXXXXXXXXXX"

         CODICEATTIVITAAZ = "XXX"
         CODICESEDEAZ = "XXX"

         ' Each array is passed with 0 and its Length, which is one more than its upper bound (40
         ' for S), so the whole array is covered.
         SvuotaCampi(S, 0, S.Length)
         SvuotaCampi(Sq, 0, Sq.Length)
         SvuotaCampi(Sc, 0, Sc.Length)
         SvuotaCampi(ScFF, 0, ScFF.Length)

         SvuotaCampi(H, 0, H.Length)

         SvuotaCampi(QuadroH, 0, QuadroH.Length)
         SvuotaCampi(CFQUADRO3, 0, CFQUADRO3.Length)
         SvuotaCampi(CFQUADRO4, 0, CFQUADRO4.Length)
         SvuotaCampi(CFQUADRO5, 0, CFQUADRO5.Length)
         SvuotaCampi(CFQUADRO6, 0, CFQUADRO6.Length)

         ' Each builder is called once here with the same argument shapes as in the database
         ' branch, so every sheet is produced without reading any table.
         CreaFoglio1(S)
         CreaFoglio2(Sq, "0", "XX", CFAZINTERO)
         CreaFoglio3(Sc, "0", "XX", CFAZINTERO, H)
         CreaFoglio4(ScFF, "0", "XX", CFAZINTERO, CFQUADRO3, CFQUADRO4, CFQUADRO5, CFQUADRO6)
         Dim ST As String
         ST = ""
         ' A 1024-character run of X, passed to CreaFoglio5 in place of annotation text.
         For J = 1 To 1024
            ST = ST & "X"
         Next
         CreaFoglio5(ST, "0", "XX", CFAZINTERO)
         CreaFoglio6(QuadroH, "0", "XX", CFAZINTERO)
         CreaFoglio7(S)
         ' In this branch CreaFoglio8 gets the company's character array CFAZ, whereas the
         ' database branch passes each recipient's CFSPEZZATO.
         CreaFoglio8(CFAZ)

      Else
         ' Reached only when the template check passed. Otherwise the method skips straight to
         ' closing Base and returns False.
         If IniziaStampa Then

            Dim N As Integer
            Dim P As Integer
            Dim X1 As Integer, X2 As Integer

            Dim i, Indice As Integer

            FiltroSingoloProgressivo = ""
            ' Zero means no filter. A value such as 12 appends " AND PROGRESSIVO=12 " to the
            ' recipient query, so only that recipient is printed.
            If Progressivo <> 0 Then
               FiltroSingoloProgressivo = " AND PROGRESSIVO=" & Progressivo & " "
            End If

            ' The wait cursor and progress form are shown only in the database branch.
            Cursor.Current = Cursors.WaitCursor
            frmProg = New frmProgresso()
            frmProg.Show()

            ' Single quotes are doubled so the company code stays inside its SQL literal; for
            ' example A'B becomes A''B.
            CodiceAzienda = Replace(CodiceAzienda, "'", "''")

            Dim IdNumerico As Long
            ' Round-trips the identifier through Long so only a plain number reaches the SQL text:
            ' "007" becomes "7", and a non-numeric value raises an error that goes to L1.
            IdNumerico = CLng(Idc)
            Idc = CStr(IdNumerico)

            TbPrincipale = New ADODB.Recordset
            ' Reads the company record. If no row matches, the class-level company strings keep
            ' whatever values they already had.
            TbPrincipale.Open("SELECT * FROM AB_AZIENDE WHERE CodiceAz='" & CodiceAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If TbPrincipale.EOF = False Then
               ' CFAZINTERO keeps the whole code, while CFAZ receives one character per slot from
               ' index 1, so a 16-character code fills CFAZ(1) to CFAZ(16).
               CFAZINTERO = TbPrincipale.Fields("CF").Value
               If Len(TbPrincipale.Fields("CF").Value) > 0 Then
                  N = Len(TbPrincipale.Fields("CF").Value)
                  For X1 = 1 To N
                     Me.CFAZ(X1) = Mid(TbPrincipale.Fields("CF").Value, X1, 1)

                  Next
               End If

               ' A PERSONA value of True takes surname and first name into DENOMINAZIONEAZ and
               ' NOMEAZ. Otherwise the name in RS is used and NOMEAZ is left empty.
               If TbPrincipale.Fields("PERSONA").Value = True Then
                  DENOMINAZIONEAZ = TbPrincipale.Fields("COGNOME").Value
                  NOMEAZ = TbPrincipale.Fields("NOME").Value
               Else
                  DENOMINAZIONEAZ = TbPrincipale.Fields("RS").Value
                  NOMEAZ = ""
               End If

               TELAZ = TbPrincipale.Fields("TEL_FAX").Value
               EMAILAZ = TbPrincipale.Fields("EMAIL").Value

               ' Split the same way as the company code: each character of RCFRS goes to RCFRS(1),
               ' RCFRS(2) and so on.
               If Len(TbPrincipale.Fields("RCFRS").Value) > 0 Then
                  N = Len(TbPrincipale.Fields("RCFRS").Value)
                  For X2 = 1 To N
                     RCFRS(X2) = Mid(TbPrincipale.Fields("RCFRS").Value, X2, 1)

                  Next
               End If
               CFRAPPRESENTANTE = TbPrincipale.Fields("RCF").Value
               CODICECARICA = TbPrincipale.Fields("RCODICECARICA").Value
               COGNOMERAPPRESENTANTE = TbPrincipale.Fields("RCOGNOME").Value
               NOMERAPPRESENTANTE = TbPrincipale.Fields("RNOME").Value
               CFINTERMEDIARIO = TbPrincipale.Fields("INTCF").Value
               ' The address and activity fields read here are copied into S(4) to S(11) for every
               ' recipient.
               COMUNEAZ = TbPrincipale.Fields("COMUNE").Value
               PROVINCIAAZ = TbPrincipale.Fields("PR").Value
               CAPAZ = TbPrincipale.Fields("CAP").Value
               INDIRIZZOAZ = TbPrincipale.Fields("INDIRIZZO").Value
               CODICEATTIVITAAZ = TbPrincipale.Fields("CODICEATTIVITA").Value
               CODICESEDEAZ = TbPrincipale.Fields("CODICESEDE").Value
            End If
            TbPrincipale.Close()
            TbPrincipale = Nothing


            TbPrincipale = New ADODB.Recordset
            ' The cover record supplies the signing date and FIRMA. A null FIRMAST becomes an
            ' empty string, so FIRMA never holds DBNull after this read.
            TbPrincipale.Open("SELECT * FROM AB_FRONTESPIZIO WHERE ID=" & Idc & "  AND CodiceAz='" & CodiceAzienda & "'", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If TbPrincipale.EOF = False Then

               DATAFIRMA = TbPrincipale.Fields("DATAFIRMA").Value
               If IsDBNull(TbPrincipale.Fields("FIRMAST").Value) = False Then FIRMA = TbPrincipale.Fields("FIRMAST").Value Else FIRMA = ""
            End If
            TbPrincipale.Close()
            TbPrincipale = Nothing


            ' Cleared here and again for each recipient, which then fills positions 1 up to the
            ' length of its own code.
            For J = 1 To 16
               CFSPEZZATO(J) = ""
            Next

            Cursor.Current = Cursors.WaitCursor
            TbPrincipale = New Recordset

            Dim FiltroOrdinamentoDaStampare As String = ""

            ' CampoDiTabella returns the matching column of D in the table's own spelling, or an
            ' empty string for an unknown name. That returned name, not the caller's text, is what
            ' goes into the WHERE and ORDER BY clauses.
            Dim CampoRichiesto As String = CampoDOrdinamento
            CampoDOrdinamento = ""
            CampoDOrdinamento = CampoDiTabella("D", CampoRichiesto)

            ' An empty value adds no filter. Otherwise the query keeps only rows whose sort column
            ' equals the value, with quotes doubled as for the company code.
            If CampoOrdinamentoDaStampare <> "" Then
               FiltroOrdinamentoDaStampare = " AND " & CampoDOrdinamento & "='" & Replace(CampoOrdinamentoDaStampare, "'", "''") & "'"
            End If

            ' One row per recipient, in the order of the mapped column. Everything up to the
            ' matching MoveNext builds that recipient's sheets.
            TbPrincipale.Open("SELECT * FROM D WHERE ID=" & Idc & "  AND CodiceAz='" & CodiceAzienda & "'" & FiltroSingoloProgressivo & FiltroOrdinamentoDaStampare &
                              " ORDER BY " & CampoDOrdinamento & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            Do While TbPrincipale.EOF = False
               ' Slots 0 to 37 are reset per recipient. Slots 38 and 39 are assigned
               ' unconditionally below, so they need no reset.
               SvuotaCampi(S, 0, 37)
               ' Slot 0 holds a fixed "2016" and slots 1 to 11 repeat the company data for every
               ' recipient. Slots from 12 onward come from the current row of D.
               S(0) = "2016"
               S(1) = CFAZINTERO
               S(2) = DENOMINAZIONEAZ
               S(3) = NOMEAZ
               S(4) = COMUNEAZ
               S(5) = PROVINCIAAZ
               S(6) = CAPAZ
               S(7) = INDIRIZZOAZ
               S(8) = TELAZ
               S(9) = EMAILAZ
               S(10) = CODICEATTIVITAAZ
               S(11) = CODICESEDEAZ

               ' S(12) keeps the recipient's whole code, while CFSPEZZATO receives its characters
               ' one per slot.
               S(12) = TbPrincipale.Fields("CF").Value
               ' Positions 1 to 16 are reset first, so a shorter code does not keep trailing
               ' characters from the previous recipient.
               SvuotaCampi(CFSPEZZATO, 1, 16)
               If Len(TbPrincipale.Fields("CF").Value) > 0 Then
                  N = Len(TbPrincipale.Fields("CF").Value)
                  For P = 1 To N
                     CFSPEZZATO(P) = Mid(TbPrincipale.Fields("CF").Value, P, 1)
                  Next
               End If

               S(13) = TbPrincipale.Fields("COGNOME").Value
               S(14) = TbPrincipale.Fields("NOME").Value
               S(15) = TbPrincipale.Fields("SESSO").Value
               S(16) = ""
               S(17) = ""
               S(18) = ""
               ' A valid birth date is split into two-digit day, two-digit month and year; for
               ' example 5 March 1980 gives "05", "03" and "1980". An empty or non-date value
               ' leaves all three slots empty.
               If Len(TbPrincipale.Fields("DATANASCITA").Value) > 0 Then
                  If IsDate(TbPrincipale.Fields("DATANASCITA").Value) = True Then
                     S(16) = Format(CDate(TbPrincipale.Fields("DATANASCITA").Value).Day, "00")
                     S(17) = Format(CDate(TbPrincipale.Fields("DATANASCITA").Value).Month, "00")
                     S(18) = CDate(TbPrincipale.Fields("DATANASCITA").Value).Year
                  End If
               End If
               S(19) = TbPrincipale.Fields("COMUNENASCITA").Value
               S(20) = TbPrincipale.Fields("PRNASCITA").Value
               S(21) = TbPrincipale.Fields("CATECORIEPARTICOLARI").Value
               S(22) = TbPrincipale.Fields("EVENTIECCEZ").Value
               S(23) = TbPrincipale.Fields("CASIDIESCLUSIONE").Value

               S(24) = TbPrincipale.Fields("COMUNE2016").Value
               S(25) = TbPrincipale.Fields("PR2016").Value
               S(26) = TbPrincipale.Fields("CODICECOMUNE2016").Value
               S(27) = TbPrincipale.Fields("COMUNE2017").Value
               S(28) = TbPrincipale.Fields("PR2017").Value
               S(29) = TbPrincipale.Fields("CODICECOMUNE2017").Value
               S(30) = TbPrincipale.Fields("RCF").Value
               S(31) = TbPrincipale.Fields("ECF").Value
               S(32) = TbPrincipale.Fields("ELOCALITA").Value
               S(33) = TbPrincipale.Fields("EINDIRIZZO").Value
               S(34) = TbPrincipale.Fields("ENORESSHUMAKER").Value
               S(35) = TbPrincipale.Fields("ECODICESTATO").Value

               S(36) = ""
               S(37) = ""
               S(38) = ""

               ' When Prova is True the signing date becomes the current date and time, converted
               ' to a string, so it passes the IsDate check below.
               If Prova = True Then
                  DATAFIRMA = Now
               End If

               ' Split like the birth date into S(36) to S(38). A missing or unparsable signing
               ' date leaves those slots empty.
               If Len(DATAFIRMA) > 0 Then
                  If IsDate(DATAFIRMA) = True Then
                     S(36) = Format(CDate(DATAFIRMA).Day, "00")
                     S(37) = Format(CDate(DATAFIRMA).Month, "00")
                     S(38) = CDate(DATAFIRMA).Year
                  End If
               End If

               S(39) = TbPrincipale.Fields("FUSIONECOMUNI2017").Value

               ' CreaFoglio1 runs once per recipient, before any of that recipient's modules.
               CreaFoglio1(S)

               TbGruppo1 = New Recordset

               ' Modules of this recipient in MODULO order. Each module leads to a CreaFoglio2 and
               ' a CreaFoglio5 call, plus CreaFoglio3 and CreaFoglio4 when a G2 row exists.
               TbGruppo1.Open("SELECT * FROM G1 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & TbPrincipale.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
               Do While TbGruppo1.EOF = False

                  ' The reset ranges match what each module fills (all of Sq, and ScFF 0 to 76 and
                  ' 801 to 920). This keeps a module without a G2 or G3 row from inheriting the
                  ' previous module's values.
                  SvuotaCampi(Sq, 0, 444)
                  SvuotaCampi(H, 0, 77)
                  SvuotaCampi(ScFF, 0, 76)
                  SvuotaCampi(ScFF, 801, 920)

                  SvuotaCampi(CFQUADRO3, 0, 12)
                  SvuotaCampi(CFQUADRO4, 0, 12)
                  SvuotaCampi(CFQUADRO5, 0, 12)
                  SvuotaCampi(CFQUADRO6, 0, CFQUADRO6.Length)



                  ' Format(Indice, "000") builds the three-digit suffix, so Indice 5 reads
                  ' DB001005 into Sq(5). Slots not read in this block, such as 12 to 20, stay
                  ' empty.
                  For Indice = 1 To 11
                     Sq(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next
                  For Indice = 21 To 31
                     Sq(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  ' Single columns between the ranges are copied one by one, each into the slot
                  ' equal to its suffix.
                  Sq(33) = TbGruppo1.Fields("DB001033").Value
                  Sq(34) = TbGruppo1.Fields("DB001034").Value

                  Sq(53) = TbGruppo1.Fields("DB001053").Value
                  Sq(54) = TbGruppo1.Fields("DB001054").Value
                  Sq(64) = TbGruppo1.Fields("DB001064").Value
                  Sq(74) = TbGruppo1.Fields("DB001074").Value
                  Sq(84) = TbGruppo1.Fields("DB001084").Value
                  Sq(94) = TbGruppo1.Fields("DB001094").Value


                  Sq(121) = TbGruppo1.Fields("DB001121").Value
                  Sq(122) = TbGruppo1.Fields("DB001122").Value
                  Sq(124) = TbGruppo1.Fields("DB001124").Value
                  Sq(126) = TbGruppo1.Fields("DB001126").Value
                  Sq(127) = TbGruppo1.Fields("DB001127").Value
                  Sq(131) = TbGruppo1.Fields("DB001131").Value
                  Sq(132) = TbGruppo1.Fields("DB001132").Value
                  Sq(133) = TbGruppo1.Fields("DB001133").Value

                  Sq(264) = TbGruppo1.Fields("DB001264").Value
                  Sq(274) = TbGruppo1.Fields("DB001274").Value
                  Sq(284) = TbGruppo1.Fields("DB001284").Value
                  Sq(294) = TbGruppo1.Fields("DB001294").Value

                  Sq(321) = TbGruppo1.Fields("DB001321").Value
                  Sq(322) = TbGruppo1.Fields("DB001322").Value
                  Sq(324) = TbGruppo1.Fields("DB001324").Value
                  Sq(326) = TbGruppo1.Fields("DB001326").Value
                  Sq(327) = TbGruppo1.Fields("DB001327").Value
                  Sq(331) = TbGruppo1.Fields("DB001331").Value
                  Sq(332) = TbGruppo1.Fields("DB001332").Value
                  Sq(333) = TbGruppo1.Fields("DB001333").Value

                  For Indice = 341 To 352 'Data
                     Sq(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next


                  For Indice = 361 To 378 'Data
                     Sq(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  For Indice = 391 To 393 'Data
                     Sq(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  For Indice = 411 To 423 'Data
                     Sq(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  For Indice = 431 To 437 'Data
                     Sq(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  Sq(440) = TbGruppo1.Fields("DB001440").Value
                  Sq(441) = TbGruppo1.Fields("DB001441").Value
                  Sq(442) = TbGruppo1.Fields("DB001442").Value

                  Sq(444) = TbGruppo1.Fields("DB001444").Value
                  ' The sheet is tagged with the module's PROGRESSIVO and MODULO and with the
                  ' recipient's code from D.
                  CreaFoglio2(Sq, TbGruppo1.Fields("PROGRESSIVO").Value, TbGruppo1.Fields("MODULO").Value, TbPrincipale.Fields("CF").Value)

                  ' Sc slots 451 to 813 are reset per module. Slots 451 to 501 are filled from G1,
                  ' and the later slots from G2.
                  SvuotaCampi(Sc, 451, 813)

                  For Indice = 451 To 459
                     Sc(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  For Indice = 466 To 469
                     Sc(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  Sc(473) = TbGruppo1.Fields("DB001473").Value

                  For Indice = 475 To 478
                     Sc(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  For Indice = 481 To 483
                     Sc(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  For Indice = 496 To 501
                     Sc(Indice) = TbGruppo1.Fields("DB001" & Format(Indice, "000").ToString).Value
                  Next

                  TbGruppo2 = New Recordset
                  ' Only the first G2 row for this module is used. Without a row, CreaFoglio3 and
                  ' CreaFoglio4 are skipped for the module, while CreaFoglio5 still runs.
                  TbGruppo2.Open("SELECT * FROM G2 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & TbPrincipale.Fields("PROGRESSIVO").Value & " AND MODULO=" & TbGruppo1.Fields("MODULO").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                  If TbGruppo2.EOF = False Then

                     ' G2 fills Sc in ranges from 511 to 584. Slots 515 to 530, 537, 547 to 560
                     ' and 565 to 570 are not read and stay reset.
                     For Indice = 511 To 514
                        Sc(Indice) = TbGruppo2.Fields("DB001" & Format(Indice, "000").ToString).Value
                     Next


                     For Indice = 531 To 536
                        Sc(Indice) = TbGruppo2.Fields("DB001" & Format(Indice, "000").ToString).Value
                     Next

                     For Indice = 538 To 546
                        Sc(Indice) = TbGruppo2.Fields("DB001" & Format(Indice, "000").ToString).Value
                     Next

                     For Indice = 561 To 564
                        Sc(Indice) = TbGruppo2.Fields("DB001" & Format(Indice, "000").ToString).Value
                     Next

                     For Indice = 571 To 584
                        Sc(Indice) = TbGruppo2.Fields("DB001" & Format(Indice, "000").ToString).Value
                     Next

                     ' Flag fields are copied only when True, so the slot then holds the Boolean
                     ' converted to the string "True". A False value leaves the slot empty.
                     If TbGruppo2.Fields("DB601001").Value = True Then
                        H(1) = TbGruppo2.Fields("DB601001").Value
                     End If
                     H(2) = TbGruppo2.Fields("DB601004").Value
                     H(3) = TbGruppo2.Fields("DB601005").Value


                     ' DB602 to DB609 share one pattern of 8 slots. First, the code in field 001
                     ' sets one check slot to X (F, A or D; DB602 has only F and D, so it uses 7
                     ' slots). Fields 004 to 006 are copied next. The 07 slot takes B07 when it is
                     ' non-empty, otherwise A07 when above zero. Field 008 is copied only when
                     ' True. DB603 starts at H(11) and each later group starts 8 slots on, so
                     ' DB609 starts at H(59).
                     Select Case TbGruppo2.Fields("DB602001").Value
                        Case "F"
                           H(4) = "X"
                        Case "D"
                           H(5) = "X"
                     End Select
                     H(6) = TbGruppo2.Fields("DB602004").Value
                     H(7) = TbGruppo2.Fields("DB602005").Value
                     H(8) = TbGruppo2.Fields("DB602006").Value
                     ' B07 takes precedence over A07. If B07 is empty and A07 is 0, H(9) stays
                     ' empty.
                     If Len(TbGruppo2.Fields("DB602B07").Value) > 0 Then
                        H(9) = TbGruppo2.Fields("DB602B07").Value
                     Else
                        ' CDec makes the comparison with zero numeric, whether A07 is stored as
                        ' text or as a number.
                        If CDec(TbGruppo2.Fields("DB602A07").Value) > 0 Then
                           H(9) = TbGruppo2.Fields("DB602A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB602008").Value = True Then
                        H(10) = TbGruppo2.Fields("DB602008").Value
                     End If

                     Select Case TbGruppo2.Fields("DB603001").Value
                        Case "F"
                           H(11) = "X"
                        Case "A"
                           H(12) = "X"
                        Case "D"
                           H(13) = "X"
                     End Select
                     H(14) = TbGruppo2.Fields("DB603004").Value
                     H(15) = TbGruppo2.Fields("DB603005").Value
                     H(16) = TbGruppo2.Fields("DB603006").Value
                     If Len(TbGruppo2.Fields("DB603B07").Value) > 0 Then
                        H(17) = TbGruppo2.Fields("DB603B07").Value
                     Else
                        If CDec(TbGruppo2.Fields("DB603A07").Value) > 0 Then
                           H(17) = TbGruppo2.Fields("DB603A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB603008").Value = True Then
                        H(18) = TbGruppo2.Fields("DB603008").Value
                     End If

                     Select Case TbGruppo2.Fields("DB604001").Value
                        Case "F"
                           H(19) = "X"
                        Case "A"
                           H(20) = "X"
                        Case "D"
                           H(21) = "X"
                     End Select
                     H(22) = TbGruppo2.Fields("DB604004").Value
                     H(23) = TbGruppo2.Fields("DB604005").Value
                     H(24) = TbGruppo2.Fields("DB604006").Value
                     If Len(TbGruppo2.Fields("DB604B07").Value) > 0 Then
                        H(25) = TbGruppo2.Fields("DB604B07").Value
                     Else
                        If CDec(TbGruppo2.Fields("DB604A07").Value) > 0 Then
                           H(25) = TbGruppo2.Fields("DB604A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB604008").Value = True Then
                        H(26) = TbGruppo2.Fields("DB604008").Value
                     End If

                     Select Case TbGruppo2.Fields("DB605001").Value
                        Case "F"
                           H(27) = "X"
                        Case "A"
                           H(28) = "X"
                        Case "D"
                           H(29) = "X"
                     End Select
                     H(30) = TbGruppo2.Fields("DB605004").Value
                     H(31) = TbGruppo2.Fields("DB605005").Value
                     H(32) = TbGruppo2.Fields("DB605006").Value
                     If Len(TbGruppo2.Fields("DB605B07").Value) > 0 Then
                        H(33) = TbGruppo2.Fields("DB605B07").Value
                     Else
                        If CDec(TbGruppo2.Fields("DB605A07").Value) > 0 Then
                           H(33) = TbGruppo2.Fields("DB605A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB605008").Value = True Then
                        H(34) = TbGruppo2.Fields("DB605008").Value
                     End If


                     Select Case TbGruppo2.Fields("DB606001").Value
                        Case "F"
                           H(35) = "X"
                        Case "A"
                           H(36) = "X"
                        Case "D"
                           H(37) = "X"
                     End Select
                     H(38) = TbGruppo2.Fields("DB606004").Value
                     H(39) = TbGruppo2.Fields("DB606005").Value
                     H(40) = TbGruppo2.Fields("DB606006").Value
                     If Len(TbGruppo2.Fields("DB606B07").Value) > 0 Then
                        H(41) = TbGruppo2.Fields("DB606B07").Value
                     Else
                        If CDec(TbGruppo2.Fields("DB606A07").Value) > 0 Then
                           H(41) = TbGruppo2.Fields("DB606A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB606008").Value = True Then
                        H(42) = TbGruppo2.Fields("DB606008").Value
                     End If


                     Select Case TbGruppo2.Fields("DB607001").Value
                        Case "F"
                           H(43) = "X"
                        Case "A"
                           H(44) = "X"
                        Case "D"
                           H(45) = "X"
                     End Select
                     H(46) = TbGruppo2.Fields("DB607004").Value
                     H(47) = TbGruppo2.Fields("DB607005").Value
                     H(48) = TbGruppo2.Fields("DB607006").Value
                     If Len(TbGruppo2.Fields("DB607B07").Value) > 0 Then
                        H(49) = TbGruppo2.Fields("DB607B07").Value
                     Else
                        If CDec(TbGruppo2.Fields("DB607A07").Value) > 0 Then
                           H(49) = TbGruppo2.Fields("DB607A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB607008").Value = True Then
                        H(50) = TbGruppo2.Fields("DB607008").Value
                     End If

                     Select Case TbGruppo2.Fields("DB608001").Value
                        Case "F"
                           H(51) = "X"
                        Case "A"
                           H(52) = "X"
                        Case "D"
                           H(53) = "X"
                     End Select
                     H(54) = TbGruppo2.Fields("DB608004").Value
                     H(55) = TbGruppo2.Fields("DB608005").Value
                     H(56) = TbGruppo2.Fields("DB608006").Value
                     If Len(TbGruppo2.Fields("DB608B07").Value) > 0 Then
                        H(57) = TbGruppo2.Fields("DB608B07").Value
                     Else
                        If CDec(TbGruppo2.Fields("DB608A07").Value) > 0 Then
                           H(57) = TbGruppo2.Fields("DB608A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB608008").Value = True Then
                        H(58) = TbGruppo2.Fields("DB608008").Value
                     End If


                     Select Case TbGruppo2.Fields("DB609001").Value
                        Case "F"
                           H(59) = "X"
                        Case "A"
                           H(60) = "X"
                        Case "D"
                           H(61) = "X"
                     End Select
                     H(62) = TbGruppo2.Fields("DB609004").Value
                     H(63) = TbGruppo2.Fields("DB609005").Value
                     H(64) = TbGruppo2.Fields("DB609006").Value
                     If Len(TbGruppo2.Fields("DB609B07").Value) > 0 Then
                        H(65) = TbGruppo2.Fields("DB609B07").Value
                     Else
                        If CDec(TbGruppo2.Fields("DB609A07").Value) > 0 Then
                           H(65) = TbGruppo2.Fields("DB609A07").Value
                        End If
                     End If
                     If TbGruppo2.Fields("DB609008").Value = True Then
                        H(66) = TbGruppo2.Fields("DB609008").Value
                     End If
                     ' H(67) takes DB610001 directly, and then the full H array goes to
                     ' CreaFoglio3 together with Sc.
                     H(67) = TbGruppo2.Fields("DB610001").Value
                     CreaFoglio3(Sc, TbGruppo1.Fields("PROGRESSIVO").Value, TbGruppo1.Fields("MODULO").Value, TbPrincipale.Fields("CF").Value, H)


                     ' Slot 13 is the only one built from two columns, DC001A13 followed by
                     ' DC001B13 as a single string. Every other slot from 1 to 50 maps one-to-one
                     ' to its DC001 suffix.
                     For Indice = 1 To 50
                        If Indice = 13 Then
                           ScFF(Indice) = (TbGruppo2.Fields("DC001A13").Value & TbGruppo2.Fields("DC001B13").Value)
                        Else
                           ScFF(Indice) = TbGruppo2.Fields("DC001" & Format(Indice, "000").ToString).Value
                        End If
                     Next

                     For Indice = 52 To 59
                        ScFF(Indice) = TbGruppo2.Fields("DC001" & Format(Indice, "000").ToString).Value
                     Next

                     For Indice = 71 To 76
                        ScFF(Indice) = TbGruppo2.Fields("DC001" & Format(Indice, "000").ToString).Value
                     Next

                     ' Each of the four codes is trimmed and read position by position: "0" gives
                     ' an empty mark and any other character gives X. For example, "100000000001"
                     ' marks positions 1 and 12 only.
                     ScFF(8) = Trim(ScFF(8))
                     For J = 1 To 12
                        CFQUADRO3(J) = Mid(ScFF(8), J, 1)
                        If CFQUADRO3(J) = "0" Then
                           CFQUADRO3(J) = ""
                        Else
                           CFQUADRO3(J) = "X"
                        End If
                     Next

                     ScFF(36) = Trim(ScFF(36))
                     For J = 1 To 12
                        CFQUADRO4(J) = Mid(ScFF(36), J, 1)
                        If CFQUADRO4(J) = "0" Then
                           CFQUADRO4(J) = ""
                        Else
                           CFQUADRO4(J) = "X"
                        End If
                     Next


                     ScFF(38) = Trim(ScFF(38))
                     For J = 1 To 12
                        CFQUADRO5(J) = Mid(ScFF(38), J, 1)
                        If CFQUADRO5(J) = "0" Then
                           CFQUADRO5(J) = ""
                        Else
                           CFQUADRO5(J) = "X"
                        End If
                     Next


                     ScFF(46) = Trim(ScFF(46))
                     For J = 1 To 12
                        CFQUADRO6(J) = Mid(ScFF(46), J, 1)
                        If CFQUADRO6(J) = "0" Then
                           CFQUADRO6(J) = ""
                        Else
                           CFQUADRO6(J) = "X"
                        End If
                     Next

                     ' G3 for the same module fills ScFF 801 to 813 and 920 from DF001 columns.
                     ' Without a G3 row those slots keep the values set by the reset at the top of
                     ' the module.
                     TbGruppo3 = New Recordset
                     TbGruppo3.Open("SELECT * FROM G3 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & TbPrincipale.Fields("PROGRESSIVO").Value & " AND MODULO=" & TbGruppo1.Fields("MODULO").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

                     If TbGruppo3.EOF = False Then
                        For Indice = 801 To 813
                           ScFF(Indice) = TbGruppo3.Fields("DF001" & Format(Indice, "000").ToString).Value
                        Next
                        ScFF(920) = TbGruppo3.Fields("DF001920").Value
                     End If
                     TbGruppo3.Close()
                     TbGruppo3 = Nothing

                     ' Reached only inside the G2 branch, so CreaFoglio4 runs only for modules
                     ' that have a G2 row.
                     CreaFoglio4(ScFF, TbGruppo1.Fields("PROGRESSIVO").Value, TbGruppo1.Fields("MODULO").Value, TbPrincipale.Fields("CF").Value, CFQUADRO3, CFQUADRO4, CFQUADRO5, CFQUADRO6)
                  End If


                  ' Closed only after the G2 and G3 reads above, because G2 fields are read right
                  ' up to CreaFoglio4.
                  TbGruppo2.Close()
                  TbGruppo2 = Nothing

                  ' The same G3 row is read again, this time only for ANNOTAZIONI. Annot falls
                  ' back to an empty string both when no row exists and when the column is null.
                  TbGruppo2 = New Recordset
                  TbGruppo2.Open("SELECT * FROM G3 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & TbPrincipale.Fields("PROGRESSIVO").Value & " AND MODULO=" & TbGruppo1.Fields("MODULO").Value & "", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                  Annot = ""
                  If TbGruppo2.EOF = False Then
                     If IsDBNull(TbGruppo2.Fields("ANNOTAZIONI").Value) = False Then
                        Annot = TbGruppo2.Fields("ANNOTAZIONI").Value
                     Else
                        Annot = ""
                     End If
                  End If
                  TbGruppo2.Close()
                  TbGruppo2 = Nothing

                  ' Runs for every module, whether or not G2 and G3 rows exist.
                  CreaFoglio5(Annot, TbGruppo1.Fields("PROGRESSIVO").Value, TbGruppo1.Fields("MODULO").Value, TbPrincipale.Fields("CF").Value)


                  TbGruppo1.MoveNext()

               Loop
               TbGruppo1.Close()
               TbGruppo1 = Nothing

               'FINE PROSPETTO @@@@@@@@@@@@@@@


               'RIGHE

               ControllaPersonale = False
               TbGruppo1 = New Recordset
               ' H rows of this recipient in MODULO order, each producing one CreaFoglio6 call.
               TbGruppo1.Open("SELECT * FROM H WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & TbPrincipale.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", Base, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)


               Do While TbGruppo1.EOF = False
                  ' Any H row sets this flag, which later decides whether CreaFoglio7 and
                  ' CreaFoglio8 run for the recipient.
                  ControllaPersonale = True

                  SvuotaCampi(QuadroH, 1, 138)

                  i = 1

                  QuadroH(i) = TbGruppo1.Fields("AU001001").Value

                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001002").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001003").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001004").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001005").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001006").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001007").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001008").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001009").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001010").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001011").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001012").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001013").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001014").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001015").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001016").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001017").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001018").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001019").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001020").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001021").Value

                  i = i + 1

                  ' Only the index matters: each QuadroH slot equals the AU001 field suffix. The
                  ' increments just before a jump have no effect. Gaps such as slots 22 to 28 stay
                  ' empty after the clear at the top of the loop.
                  i = 29
                  QuadroH(i) = TbGruppo1.Fields("AU001029").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001030").Value
                  i = i + 1
                  i = 32
                  QuadroH(i) = TbGruppo1.Fields("AU001032").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001033").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001034").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001035").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001036").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001037").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001038").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001039").Value
                  i = i + 1
                  i = 41
                  QuadroH(i) = TbGruppo1.Fields("AU001041").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001042").Value
                  i = i + 1
                  i = 52
                  QuadroH(i) = TbGruppo1.Fields("AU001052").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001053").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001054").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001055").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001056").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001057").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001058").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001059").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001060").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001061").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001062").Value

                  i = i + 1
                  i = 71
                  QuadroH(i) = TbGruppo1.Fields("AU001071").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001072").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001073").Value
                  i = i + 1


                  ' Slots 74 to 100 and 109 to 130 are never read, so CreaFoglio6 receives them
                  ' empty.
                  i = 101
                  QuadroH(i) = TbGruppo1.Fields("AU001101").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001102").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001103").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001104").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001105").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001106").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001107").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001108").Value

                  i = i + 1

                  i = 131
                  QuadroH(i) = TbGruppo1.Fields("AU001131").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001132").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001133").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001134").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001135").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001136").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001137").Value
                  i = i + 1
                  QuadroH(i) = TbGruppo1.Fields("AU001138").Value
                  i = i + 1


                  CreaFoglio6(QuadroH, TbGruppo1.Fields("PROGRESSIVO").Value, TbGruppo1.Fields("MODULO").Value, TbPrincipale.Fields("CF").Value)

                  TbGruppo1.MoveNext()
               Loop

               TbGruppo1.Close()
               TbGruppo1 = Nothing

               ' CreaFoglio7 and CreaFoglio8 run only for recipients without any H row. They
               ' receive S as filled for this recipient and the recipient's split code.
               If ControllaPersonale = False Then
                  CreaFoglio7(S)
                  CreaFoglio8(CFSPEZZATO)
               End If

               ' Advance to the next recipient; S, CFSPEZZATO and the module arrays are refilled
               ' for it.
               TbPrincipale.MoveNext()
            Loop

            TbPrincipale.Close()
            TbPrincipale = Nothing

         End If
      End If

      ' Reached after either branch and also when the template check failed. The connection is
      ' released here, so a later call depends on ApriDataBase again.
      Base.Close()
      Base = Nothing
      Cursor.Current = Cursors.Default

      Exit Function

L1:

      ' GestioneERRORE receives the error and a location label. Any answer other than "N" resumes
      ' at the statement after the failing one. "N" ends the method, which then returns the value
      ' IniziaStampa holds at that moment.
      If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - InizioStampa", False) <> "N" Then
         Resume Next
      End If
      Cursor.Current = Cursors.Default

   End Function

   ''' <summary>
   ''' Runs a query with WHERE 1=0, which returns no rows but still exposes the table's field list.
   ''' It returns the first field whose name equals the trimmed Campo ignoring case, in the table's
   ''' own spelling; for example " progressivo" yields "PROGRESSIVO" when that column exists. With
   ''' no match the result remains an empty string.
   ''' </summary>
   Private Function CampoDiTabella(ByVal Tabella As String, ByVal Campo As String) As String
      Dim Rs As New Recordset
      Dim F As ADODB.Field
      CampoDiTabella = ""
      Rs.Open("SELECT * FROM " & Tabella & " WHERE 1=0", Base, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
      For Each F In Rs.Fields
         If String.Equals(F.Name, Trim(Campo), StringComparison.OrdinalIgnoreCase) Then
            CampoDiTabella = F.Name
            Exit For
         End If
      Next
      ' The recordset is closed whether or not a match was found, because a match only exits the
      ' loop and does not return early.
      Rs.Close()
      Rs = Nothing
   End Function

End Class
