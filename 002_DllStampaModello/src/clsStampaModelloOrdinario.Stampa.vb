Option Strict Off
Option Explicit On

Imports ADODB
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.CompilerServices
Imports PDFCreatorPilotLib
Imports System.Math

Partial Public Class clsStampaModelloOrdinario


#Region "Stampa"

    ''' <summary>
    ''' Prints every sheet for one company and cover-page ID, or a placeholder sample when the
    ''' marker file exists. Returns False only when ControllaEsistenzaModelli reports that the
    ''' models are missing. Runtime errors go to Gest.
    ''' </summary>
    Public Function IniziaStampa(ByVal Path As String, ByVal Idc As String, ByVal ConnessioneVista As String, ByVal CodiceAzienda As String, ByVal Progressivo As Long, ByVal CampoDOrdinamento As String, ByVal CampoOrdinamentoDaStampare As String) As Boolean

        ' The result starts True and is overwritten only by the model check below. An error that
        ' Gest resumes leaves it unchanged, so the printing code itself never makes the function
        ' return False.
        IniziaStampa = True

        ' From here on, any runtime error in this function jumps to Gest. That includes errors
        ' raised inside called routines that have no handler of their own, such as
        ' NomeCampoTabella.
        On Error GoTo Gest

        ' Each upper bound covers the highest slot its sheet fills, for example D1 to 167, G2 to
        ' 917 and H to 138. Slot numbers match the field suffixes read below, so a field above the
        ' bound raises an out-of-range error that goes to Gest.
        Dim DC1(23) As String
        ' Slots 0 to 9. The CT block fills only 1 to 8, so slots 0 and 9 are not given data
        ' values.
        Dim C2(9) As String
        ' Slots 0 to 39. The recipient loop writes every one of them, from the fixed text in C3(0)
        ' to the signature-date year in C3(39).
        Dim C3(39) As String
        Dim D1(167) As String
        Dim D2(399) As String
        ' Sheet 6 data starts at slot 411 and runs to 501. Lower slots are not read from any
        ' table.
        Dim D3(501) As String
        ' One slot per E1 box: 1 to 10 for row 602, eight per row for rows 603 to 609, and 67 for
        ' DB610001.
        Dim E1(67) As String
        ' E2 is filled from 511 upward, and its highest slots, 701 to 706, are read just before
        ' sheet 7 is created.
        Dim E2(706) As String
        ' F uses slots 1 to 76, except 51 and 60 to 70. Its four twelve-character month rows are
        ' also split into the CFQUADRO arrays.
        Dim F(76) As String
        ' G1 is filled from 801 to 893 from the G3 table. The last loop there ends exactly at this
        ' bound.
        Dim G1(893) As String
        Dim G2(917) As String
        ' G3 uses slots 1 to 47 only. Its reset before each module starts at 1 instead of 0.
        Dim G3(47) As String
        Dim H(138) As String
        ' The CFQUADRO arrays hold one box per month in slots 1 to 12. Slot 0 is never written.
        Dim CFQUADRO3(12) As String
        Dim CFQUADRO4(12) As String
        Dim CFQUADRO5(12) As String
        Dim CFQUADRO6(12) As String
        ' Slots 1 to 16 take one character each of the RCFRS value, or an X each in sample mode.
        ' Slot 0 is left alone.
        Dim VettoreDC1(16) As String
        ' Every slot from 0 to 16 is set to an empty string below. That is the value sheet 2
        ' receives when no CT row exists.
        Dim VettoreC2(16) As String

        ' These locals start empty and are assigned only when the company row is found, or with X
        ' placeholders in sample mode. Without a company row they stay empty on sheets 1 and 3.
        Dim CFRAPPRESENTANTE As String = ""
        Dim CODICECARICA As String = ""
        Dim COGNOMERAPPRESENTANTE As String = ""
        Dim NOMERAPPRESENTANTE As String = ""
        Dim COMUNEAZ As String = ""
        Dim PROVINCIAAZ As String = ""
        Dim CAPAZ As String = ""
        Dim INDIRIZZOAZ As String = ""
        Dim CODICEATTIVITAAZ As String = ""
        Dim CODICESEDEAZ As String = ""
        ' Starts empty, so without a cover-page row the signature date slots on every sheet 3 stay
        ' blank.
        Dim DATAFIRMA As String = ""

        ' DC1Recordset is reused for the company, cover-page, CT and recipient queries. Each use
        ' closes it and sets it to Nothing before the next query.
        Dim DC1Recordset As New ADODB.Recordset                 ' primo foglio
        ' This variable is reused: first for each recipient's G1 modules, then for that
        ' recipient's H rows. Each use is closed before the next Open.
        Dim AppoggioRecordsetG1 As New ADODB.Recordset
        ' Holds the G2 row of the current module and is then reopened on G3 for the same module.
        Dim AppoggioRecordsetG2 As New ADODB.Recordset


        ' The list view is cleared at the start of every run, before any sheet is created.
        FrmL.lstvLista.Items.Clear()
        ' The PDFPrincipale reference is dropped before the first CreaFoglio call of this run.
        PDFPrincipale = Nothing

        ' Stored before the model check, which receives the same path.
        PathModelli = Path     'variabile pubblica
        ' IDs keeps the caller's value exactly as passed. The local Idc may still be replaced with
        ' "0" below when it is not numeric.
        IDs = Idc

        ' Every query below, and the column lookup in NomeCampoTabella, runs on Base. Base is
        ' closed after both printing branches.
        ApriDataBase(ConnessioneVista)

        ' When the model check fails, nothing is printed and the function returns False; the
        ' database is still closed below.
        IniziaStampa = ControllaEsistenzaModelli(Path)

        If IniziaStampa = True Then

            ' Stays empty unless a value to match on the sort field is supplied.
            Dim FiltroOrdinamentoDaStampare As String

            'ini variabili 
            For appoggio As Integer = 0 To 16
                ' Runs from 0 to 16, matching VettoreC2's declared bound.
                VettoreC2(appoggio) = ""
            Next appoggio

            ' Zero means no single-recipient filter; any other value restricts table D to that
            ' PROGRESSIVO.
            FiltroSingoloProgressivo = ""
            If Progressivo <> 0 Then
                ' Progressivo is a Long concatenated without quotes, so 12 gives " AND
                ' PROGRESSIVO=12 ". The surrounding spaces keep it apart from the clauses appended
                ' after it.
                FiltroSingoloProgressivo = " AND PROGRESSIVO=" & Progressivo & " "
            End If


            ' The wait cursor is set again before the CT and recipient queries. It is restored to
            ' the default after Base is closed, or at the end of Gest when the handler answers
            ' "N".
            Cursor.Current = Cursors.WaitCursor

            frmProg = New frmProgresso

            ' Show opens the progress form without blocking, so this method keeps running while
            ' the form is visible.
            frmProg.Show()

            'Qui stampo per VISUALIZZAZIONE

            If File.Exists(System.Windows.Forms.Application.StartupPath & "\CU2017.sln") = True Then

                ' The marker file beside the executable switches to sample mode. Every field gets
                ' placeholder X marks and no rows are read, but the database opened above is still
                ' closed at the end.
                Prova = True

                ' Sixteen X characters, the same count as the sixteen CFAZ slots filled just
                ' below.
                CFAZINTERO = "XXXXXXXXXXXXXXXX"
                ' Slots 1 to 16 of CFAZ get one X each. Slot 0 is not touched.
                For i As Integer = 1 To 16
                    CFAZ(i) = "X"
                Next

                ' The company name and first name both get placeholders here, whereas normal mode
                ' blanks NOMEAZ for a company that is not a natural person.
                DENOMINAZIONEAZ = "XXXXXXXXXXXXXXX"
                NOMEAZ = "XXXXXXXXXXXXXXX"

                TELAZ = "XXXXXXXXXXXXXXX"
                EMAILAZ = "XXXXXXXXXXXXXXX"

                For i As Integer = 1 To 16
                    VettoreDC1(i) = "X"
                Next

                ' The representative's values are assigned but never copied into DC1 in this
                ' branch, because DC1 is passed to SvuotaCampi just below and is never filled from
                ' these locals.
                CFRAPPRESENTANTE = "XXXXXXXXXXXXXXXX"
                CODICECARICA = "XXXXXX"
                COGNOMERAPPRESENTANTE = "XXXXXXXXXXXXXXX"
                NOMERAPPRESENTANTE = "XXXXXXXXXXXXXXX"
                ' CFINTERMEDIARIO is not a local of this function. The placeholder therefore stays
                ' in its shared value after this run.
                CFINTERMEDIARIO = "XXXXXXXXXXXXXXXX"

                COMUNEAZ = "XXXXXXXXXXXXXXXX"
                PROVINCIAAZ = "XX"
                CAPAZ = "XXXXX"
                INDIRIZZOAZ = "XXXXXXXXXXXXXXXX"
                CODICEATTIVITAAZ = "XXX"
                CODICESEDEAZ = "XXX"

                ' Length counts slot 0, so DC1, declared as DC1(23), passes 24 here. Every array
                ' in this branch is passed with start 0 and its full length.
                SvuotaCampi(DC1, 0, DC1.Length)
                SvuotaCampi(C2, 0, C2.Length)
                SvuotaCampi(C3, 0, C3.Length)
                SvuotaCampi(D1, 0, D1.Length)
                SvuotaCampi(D2, 0, D2.Length)
                SvuotaCampi(D3, 0, D3.Length)
                SvuotaCampi(E1, 0, E1.Length)
                SvuotaCampi(E2, 0, E2.Length)
                SvuotaCampi(F, 0, F.Length)
                SvuotaCampi(G1, 0, G1.Length)
                SvuotaCampi(G2, 0, G2.Length)
                SvuotaCampi(G3, 0, G3.Length)
                SvuotaCampi(H, 0, H.Length)
                SvuotaCampi(CFQUADRO3, 0, CFQUADRO3.Length)
                SvuotaCampi(CFQUADRO4, 0, CFQUADRO4.Length)
                SvuotaCampi(CFQUADRO5, 0, CFQUADRO5.Length)
                SvuotaCampi(CFQUADRO6, 0, CFQUADRO6.Length)

                ' Each sheet from 1 to 12 is created exactly once in sample mode, with the same
                ' argument shapes the database branch uses.
                CreaFoglio1(DC1, CFAZ, VettoreDC1)
                CreaFoglio2(C2, CFAZ)
                ' In the database branch this sheet is created once per recipient. Here it is
                ' created once with the array SvuotaCampi just handled.
                CreaFoglio3(C3)
                ' In sample mode every sheet gets "0" as the progressive and "XX" as the module.
                CreaFoglio4(D1, "0", "XX", CFAZINTERO)
                CreaFoglio5(D2, "0", "XX", CFAZINTERO)
                CreaFoglio6(D3, "0", "XX", CFAZINTERO)
                ' E1 goes with sheet 7 and the four CFQUADRO arrays go with sheet 8, as in the
                ' database branch.
                CreaFoglio7(E2, "0", "XX", CFAZINTERO, E1)
                CreaFoglio8(F, "0", "XX", CFAZINTERO, CFQUADRO3, CFQUADRO4, CFQUADRO5, CFQUADRO6)
                CreaFoglio9(G1, "0", "XX", CFAZINTERO)
                CreaFoglio10(G2, "0", "XX", CFAZINTERO)
                CreaFoglio11(G3, "0", "XX", CFAZINTERO)
                CreaFoglio12(H, "0", "XX", CFAZINTERO)

            Else

                'FISICO CHIUDO

                If IsNumeric(Idc) = False Then Idc = "0"
                ' Single quotes are doubled so these values can sit inside the quoted SQL literals
                ' below. A non-numeric Idc has just been replaced with "0", because ID goes into
                ' the SQL unquoted. The parameters are ByVal, so the caller's strings are
                ' unchanged.
                CodiceAzienda = Replace(CodiceAzienda, "'", "''")
                ' Doubling quotes keeps the stored text intact inside the literal, so O'Neil
                ' becomes O''Neil in the SQL and is matched as O'Neil.
                CampoOrdinamentoDaStampare = Replace(CampoOrdinamentoDaStampare, "'", "''")

                '********************      AZIENDE         *****************************************

                DC1Recordset = New ADODB.Recordset

                ' Only the first matching row is read. If several AB_AZIENDE rows share the code,
                ' the rest are ignored.
                DC1Recordset.Open("SELECT * FROM AB_AZIENDE WHERE CodiceAz='" & CodiceAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                ' These lengths and positions drive the per-character splits of the company and
                ' representative codes below.
                Dim LunghezzaCFAZ As Integer
                Dim LunghezzaRCFRS As Integer
                Dim PosizioneCFAZ As Integer
                Dim PosizioneRCFRS As Integer
                ' Without a company row, the locals keep their empty starting values. Shared
                ' values such as CFAZINTERO, CFAZ and DENOMINAZIONEAZ keep whatever they held
                ' before this call.
                If DC1Recordset.EOF = False Then
                    ' The whole code is kept for DC1(4) on sheet 1 and C3(1) on each sheet 3.
                    CFAZINTERO = DC1Recordset.Fields("CF").Value

                    ' The fiscal code is split into one character per slot, starting at 1, so a
                    ' 16-character code fills CFAZ(1) to CFAZ(16). CFAZ must have at least as many
                    ' slots as the longest code.
                    If Len(DC1Recordset.Fields("CF").Value) > 0 Then
                        ' The length is read once, and the loop then copies exactly that many
                        ' characters.
                        LunghezzaCFAZ = Len(DC1Recordset.Fields("CF").Value)
                        ' Mid is one-based, so position 1 is the first character and lands in
                        ' CFAZ(1), leaving CFAZ(0) unused.
                        For PosizioneCFAZ = 1 To LunghezzaCFAZ

                            CFAZ(PosizioneCFAZ) = Mid(DC1Recordset.Fields("CF").Value, PosizioneCFAZ, 1)
                        Next PosizioneCFAZ
                    End If

                    ' A natural-person company prints surname and first name; otherwise the
                    ' company name is printed with an empty first name.
                    If DC1Recordset.Fields("PERSONA").Value = True Then
                        ' The PERSONA column is compared with True. A natural person supplies both
                        ' COGNOME and NOME from the row.
                        DENOMINAZIONEAZ = DC1Recordset.Fields("COGNOME").Value
                        NOMEAZ = DC1Recordset.Fields("NOME").Value
                    Else
                        ' For a company that is not a natural person, RS fills the name slot and
                        ' NOMEAZ is cleared so no first name is printed.
                        DENOMINAZIONEAZ = DC1Recordset.Fields("RS").Value
                        NOMEAZ = ""
                    End If


                    ' TEL_FAX and EMAIL go to DC1(7) and DC1(8) on sheet 1 and to C3(8) and C3(9)
                    ' on every sheet 3.
                    TELAZ = DC1Recordset.Fields("TEL_FAX").Value
                    EMAILAZ = DC1Recordset.Fields("EMAIL").Value

                    ' The same per-character split for RCFRS into VettoreDC1, which has slots 0 to
                    ' 16.
                    If Len(DC1Recordset.Fields("RCFRS").Value) > 0 Then
                        ' A code of 16 characters fills VettoreDC1(1) to VettoreDC1(16). A 17th
                        ' character has no slot and raises an error that goes to Gest.
                        LunghezzaRCFRS = Len(DC1Recordset.Fields("RCFRS").Value)
                        For PosizioneRCFRS = 1 To LunghezzaRCFRS
                            VettoreDC1(PosizioneRCFRS) = Mid(DC1Recordset.Fields("RCFRS").Value, PosizioneRCFRS, 1)
                        Next PosizioneRCFRS
                    End If

                    ' RCF, RCODICECARICA and the representative's names end up in DC1 slots 9, 10,
                    ' 12 and 13 on sheet 1.
                    CFRAPPRESENTANTE = DC1Recordset.Fields("RCF").Value


                    CODICECARICA = DC1Recordset.Fields("RCODICECARICA").Value

                    COGNOMERAPPRESENTANTE = DC1Recordset.Fields("RCOGNOME").Value
                    NOMERAPPRESENTANTE = DC1Recordset.Fields("RNOME").Value


                    ' INTCF here is the company's intermediary code. It feeds DC1(17) and decides
                    ' whether DC1(18) is filled.
                    CFINTERMEDIARIO = DC1Recordset.Fields("INTCF").Value


                    ' The address fields are not used on sheet 1. They are repeated on every
                    ' recipient's sheet 3 in slots 4 to 7, 10 and 11.
                    COMUNEAZ = DC1Recordset.Fields("COMUNE").Value
                    PROVINCIAAZ = DC1Recordset.Fields("PR").Value
                    CAPAZ = DC1Recordset.Fields("CAP").Value
                    INDIRIZZOAZ = DC1Recordset.Fields("INDIRIZZO").Value
                    CODICEATTIVITAAZ = DC1Recordset.Fields("CODICEATTIVITA").Value
                    CODICESEDEAZ = DC1Recordset.Fields("CODICESEDE").Value

                End If

                ' The recordset is closed before being set to Nothing and replaced, so that only
                ' one query is held in DC1Recordset at a time.
                DC1Recordset.Close()
                DC1Recordset = Nothing

                '**************   ADO FRONTESPIZIO  ************************
                'MI PRENDO I CAMPI DEL FRONTESPIZIO DA STAMPARE SU C1

                DC1Recordset = New ADODB.Recordset

                ' The cover page is selected by both the numeric ID and the quoted company code. A
                ' non-numeric Idc has already become "0" at this point.
                DC1Recordset.Open("SELECT * FROM AB_FRONTESPIZIO WHERE ID=" & Idc & "  AND CodiceAz='" & CodiceAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                ' Without a cover-page row, DC1 reaches sheet 1 exactly as declared. FIRMA and
                ' FIRMAINT then keep the values they held before this call.
                If DC1Recordset.EOF = False Then

                    ' The array is handed to SvuotaCampi before any slot is filled. Slots that no
                    ' assignment below touches, such as DC1(22) and DC1(23), are therefore left in
                    ' the state SvuotaCampi gives them.
                    SvuotaCampi(DC1, 0, DC1.Length)

                    ' Both boxes start empty, so a TIPOINVIO outside "1" and "2" prints neither.
                    DC1(1) = ""
                    DC1(2) = ""

                    ' The two boxes are exclusive: "1" marks DC1(2) and "2" marks DC1(1). Any
                    ' other value leaves both blank.
                    Select Case DC1Recordset.Fields("TIPOINVIO").Value
                        ' The value is compared as the text "1" or "2".
                        Case "1"
                            DC1(1) = ""
                            DC1(2) = "X"
                        Case "2"
                            DC1(1) = "X"
                            DC1(2) = ""
                    End Select

                    ' A zero code leaves DC1(3) unassigned, so zero is never printed.
                    If DC1Recordset.Fields("EVENTIECCEZIONALI").Value <> 0 Then
                        ' With Option Strict Off, the numeric code is converted to text when
                        ' stored in the String slot, so a code of 3 becomes "3".
                        DC1(3) = DC1Recordset.Fields("EVENTIECCEZIONALI").Value
                    End If

                    ' Slots 4 to 13 copy the company and representative values read above. In
                    ' these assignments DC1(11) is the only slot always set to an empty string.
                    DC1(4) = CFAZINTERO
                    DC1(5) = DENOMINAZIONEAZ
                    DC1(6) = NOMEAZ
                    DC1(7) = TELAZ
                    DC1(8) = EMAILAZ
                    DC1(9) = CFRAPPRESENTANTE
                    DC1(10) = CODICECARICA
                    DC1(11) = ""
                    DC1(12) = COGNOMERAPPRESENTANTE
                    DC1(13) = NOMERAPPRESENTANTE
                    ' The sum of the two counts, so NG 3 and NH 2 give "5". A value CInt cannot
                    ' convert raises an error that goes to Gest.
                    DC1(14) = CInt(DC1Recordset.Fields("NG").Value) + CInt(DC1Recordset.Fields("NH").Value)
                    ' This is the column named CT of the cover-page row, not the CT table that is
                    ' queried for sheet 2.
                    DC1(15) = DC1Recordset.Fields("CT").Value

                    ' DC1(16) is always blank, and DC1(17) follows it with the intermediary code
                    ' from the company row.
                    DC1(16) = ""
                    DC1(17) = CFINTERMEDIARIO
                    DC1(18) = ""                'RQ

                    ' The commitment type is printed only when the intermediary code is non-blank;
                    ' otherwise DC1(18) stays empty.
                    If Trim(CFINTERMEDIARIO) <> "" Then
                        DC1(18) = DC1Recordset.Fields("TIPO_IMPEGNO").Value
                    End If

                    ' All three date slots start empty, so only a valid DATAIMPEGNO fills them.
                    DC1(19) = ""            'GG
                    DC1(20) = ""            'MM
                    DC1(21) = ""            'AAAA

                    ' The date is split into day, month and year, with Format "00" padding day and
                    ' month, so 5 March 2017 gives "05", "03" and "2017". A missing or unparsable
                    ' date leaves all three slots empty.
                    If Len(DC1Recordset.Fields("DATAIMPEGNO").Value) > 0 Then
                        If IsDate(DC1Recordset.Fields("DATAIMPEGNO").Value) = True Then
                            ' Each part reconverts the same field value with CDate, so all three
                            ' come from one parsed date.
                            DC1(19) = Format(CDate(DC1Recordset.Fields("DATAIMPEGNO").Value).Day, "00")
                            DC1(20) = Format(CDate(DC1Recordset.Fields("DATAIMPEGNO").Value).Month, "00")
                            ' Year is stored without Format, so it keeps all its digits, for
                            ' example "2017".
                            DC1(21) = CDate(DC1Recordset.Fields("DATAIMPEGNO").Value).Year
                        End If
                    End If

                    ' Kept for every recipient's sheet 3, where it fills C3(37) to C3(39).
                    DATAFIRMA = DC1Recordset.Fields("DATAFIRMA").Value

                    ' A Null signature becomes an empty string.
                    If IsDBNull(DC1Recordset.Fields("FIRMASTINT").Value) = False Then
                        ' FIRMAINT and FIRMA are not declared in this function and are not passed
                        ' to any call here. They carry the signature values to other code through
                        ' shared state.
                        FIRMAINT = DC1Recordset.Fields("FIRMASTINT").Value
                    Else
                        FIRMAINT = ""
                    End If
                    ' FIRMAST gets the same Null check as FIRMASTINT, so either column may be Null
                    ' independently.
                    If IsDBNull(DC1Recordset.Fields("FIRMAST").Value) = False Then
                        FIRMA = DC1Recordset.Fields("FIRMAST").Value
                    Else
                        FIRMA = ""
                    End If

                End If

                ' Closed after sheet 1's data is read. The CT query reuses the same variable next.
                DC1Recordset.Close()
                DC1Recordset = Nothing

                ' Sheet 1 is created whether or not a cover-page row exists.
                CreaFoglio1(DC1, CFAZ, VettoreDC1)


                '*************************************************************************
                Cursor.Current = Cursors.WaitCursor


                ' Sheet 2 is selected with the same ID and company code as the cover page.
                DC1Recordset = New ADODB.Recordset

                DC1Recordset.Open("SELECT * FROM CT WHERE ID=" & Idc & "  AND CodiceAz='" & CodiceAzienda & "'", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                If DC1Recordset.EOF = False Then            'se esiste il foglio due

                    ' C2 is reset only when a CT row exists. Otherwise it reaches sheet 2 as
                    ' declared.
                    SvuotaCampi(C2, 0, C2.Length)

                    ' C2 slots 1 to 8 map one to one to the CT columns read here.
                    C2(1) = DC1Recordset.Fields("CELLULARE").Value
                    C2(2) = DC1Recordset.Fields("EMAIL").Value

                    ' The box is blanked first, so a False or non-True flag prints nothing.
                    C2(3) = ""
                    ' A True flag becomes an "X" mark; False leaves the box empty.
                    If DC1Recordset.Fields("FISCONLINE").Value = True Then
                        C2(3) = "X"
                    End If
                    C2(4) = DC1Recordset.Fields("CODSEDEENTRATEL").Value
                    ' INTCF here comes from the CT table. It is separate from the company's INTCF
                    ' used for DC1(17).
                    C2(5) = DC1Recordset.Fields("INTCF").Value
                    C2(6) = DC1Recordset.Fields("INTCODSEDEENTRATEL").Value
                    C2(7) = DC1Recordset.Fields("INTCELLULARE").Value
                    C2(8) = DC1Recordset.Fields("INTEMAIL").Value

                    ' With a CT row, sheet 2 gets the company code characters in CFAZ. Without
                    ' one, the else branch passes the blank VettoreC2.
                    CreaFoglio2(C2, CFAZ)
                Else
                    ' Without a CT row, sheet 2 receives VettoreC2, which holds only empty
                    ' strings, in place of the company's code characters.
                    CreaFoglio2(C2, VettoreC2)
                End If

                ' Closed whether or not a CT row was found. The recipient query reuses the
                ' variable.
                DC1Recordset.Close()
                DC1Recordset = Nothing

                '****************************************************

                For i As Integer = 1 To 16
                    ' CFSPEZZATO is cleared once here, before the recipient loop. Each recipient
                    ' then overwrites slots from 1 up to the length of its own code.
                    CFSPEZZATO(i) = ""
                Next

                ' The cursor is set to wait again just before the recipient query, which can
                ' return many rows.
                Cursor.Current = Cursors.WaitCursor

                DC1Recordset = New ADODB.Recordset

                ' The sort field is matched against the real columns of D. A known name is used as
                ' stored, and anything else is bracket-quoted. The result goes into both the
                ' filter and ORDER BY.
                CampoDOrdinamento = NomeCampoTabella("D", CampoDOrdinamento)

                ' Reset on every call, so a filter from an earlier call is never reused.
                FiltroOrdinamentoDaStampare = ""
                ' An empty value means no filter. A non-empty value already had its quotes doubled
                ' above.
                If CampoOrdinamentoDaStampare <> "" Then
                    ' For example, a sort field "cognome" that maps to COGNOME, with the value
                    ' ROSSI, gives " AND COGNOME='ROSSI'". The same mapped name then appears after
                    ' ORDER BY.
                    FiltroOrdinamentoDaStampare = " AND " & CampoDOrdinamento & "='" & CampoOrdinamentoDaStampare & "'"
                End If

                ' Recipients are read in the order of the chosen field. ID is concatenated
                ' unquoted, which is why a non-numeric Idc was replaced with "0".
                DC1Recordset.Open("SELECT * FROM D WHERE ID=" & Idc & "  AND CodiceAz='" & CodiceAzienda & "'" & FiltroSingoloProgressivo & FiltroOrdinamentoDaStampare & " ORDER BY " & CampoDOrdinamento, Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                ' Each recipient row produces its sheet 3, then sheets 4 to 11 for each of its G1
                ' modules, then sheet 12 for each of its H rows.
                Do While DC1Recordset.EOF = False

                    ' C3 is passed to SvuotaCampi for each recipient before its slots are filled,
                    ' so each recipient's sheet 3 is built from this fresh state.
                    SvuotaCampi(C3, 0, C3.Length)

                    ' C3(0) is the fixed text "2016", not a value from the data.
                    C3(0) = "2016"
                    ' Slots 1 to 11 repeat the company data read before the loop, identically for
                    ' each recipient.
                    C3(1) = CFAZINTERO
                    C3(2) = DENOMINAZIONEAZ
                    C3(3) = NOMEAZ
                    C3(4) = COMUNEAZ
                    C3(5) = PROVINCIAAZ
                    C3(6) = CAPAZ
                    C3(7) = INDIRIZZOAZ
                    C3(8) = TELAZ
                    C3(9) = EMAILAZ
                    C3(10) = CODICEATTIVITAAZ
                    C3(11) = CODICESEDEAZ
                    ' The recipient's whole code goes to C3(12). The same value is passed as the
                    ' last argument to sheets 4 to 12 for this recipient.
                    C3(12) = DC1Recordset.Fields("CF").Value

                    ' The split into CFSPEZZATO uses the same one-character-per-slot rule as the
                    ' company code, starting at slot 1.
                    If Len(DC1Recordset.Fields("CF").Value) > 0 Then
                        Dim LunghezzaCF As Integer = Len(DC1Recordset.Fields("CF").Value)
                        For PosizioneCF As Integer = 1 To LunghezzaCF
                            CFSPEZZATO(PosizioneCF) = Mid(DC1Recordset.Fields("CF").Value, PosizioneCF, 1)
                        Next
                    End If

                    ' COGNOME, NOME and SESSO are copied as stored, with no formatting.
                    C3(13) = DC1Recordset.Fields("COGNOME").Value
                    C3(14) = DC1Recordset.Fields("NOME").Value
                    C3(15) = DC1Recordset.Fields("SESSO").Value

                    ' The birth-date slots start empty, and only a DATANASCITA that IsDate accepts
                    ' fills them.
                    C3(16) = ""
                    C3(17) = ""
                    C3(18) = ""

                    ' The same day, month and year split as the commitment date: a birth date of 9
                    ' November 1980 gives "09", "11" and "1980".
                    If Len(DC1Recordset.Fields("DATANASCITA").Value) > 0 Then
                        If IsDate(DC1Recordset.Fields("DATANASCITA").Value) = True Then
                            C3(16) = Format(CDate(DC1Recordset.Fields("DATANASCITA").Value).Day, "00")
                            C3(17) = Format(CDate(DC1Recordset.Fields("DATANASCITA").Value).Month, "00")
                            C3(18) = CDate(DC1Recordset.Fields("DATANASCITA").Value).Year
                        End If
                    End If

                    ' Slots 19 to 36 copy recipient columns in a fixed order. Moving one
                    ' assignment shifts what sheet 3 prints in that position.
                    C3(19) = DC1Recordset.Fields("COMUNENASCITA").Value
                    C3(20) = DC1Recordset.Fields("PRNASCITA").Value
                    C3(21) = DC1Recordset.Fields("CATECORIEPARTICOLARI").Value
                    C3(22) = DC1Recordset.Fields("EVENTIECCEZ").Value
                    C3(23) = DC1Recordset.Fields("CASIDIESCLUSIONE").Value
                    ' Slots 24 to 26 hold the 2016 municipality, province and municipality code,
                    ' and slots 27 to 29 hold the same three values for 2017.
                    C3(24) = DC1Recordset.Fields("COMUNE2016").Value
                    C3(25) = DC1Recordset.Fields("PR2016").Value
                    C3(26) = DC1Recordset.Fields("CODICECOMUNE2016").Value
                    C3(27) = DC1Recordset.Fields("COMUNE2017").Value
                    C3(28) = DC1Recordset.Fields("PR2017").Value
                    C3(29) = DC1Recordset.Fields("CODICECOMUNE2017").Value

                    ' A Null merger value leaves C3(30) unassigned.
                    If IsDBNull(DC1Recordset.Fields("FUSIONECOMUNI2017").Value) = False Then
                        ' C3 was passed to SvuotaCampi at the start of this recipient, so when the
                        ' value is Null, C3(30) holds whatever state that call gave it.
                        C3(30) = DC1Recordset.Fields("FUSIONECOMUNI2017").Value
                    End If

                    ' RCF and the E-prefixed columns fill slots 31 to 36, after the merger slot.
                    C3(31) = DC1Recordset.Fields("RCF").Value
                    C3(32) = DC1Recordset.Fields("ECF").Value
                    C3(33) = DC1Recordset.Fields("ELOCALITA").Value
                    C3(34) = DC1Recordset.Fields("EINDIRIZZO").Value
                    C3(35) = DC1Recordset.Fields("ENORESSHUMAKER").Value
                    C3(36) = DC1Recordset.Fields("ECODICESTATO").Value

                    ' The three signature-date slots start empty for each recipient, so only a
                    ' valid DATAFIRMA fills them.
                    C3(37) = ""
                    C3(38) = ""
                    C3(39) = ""

                    ' The signature date from the cover page is repeated on every recipient's
                    ' sheet 3. An empty or unparsable date leaves the three slots empty.
                    If Len(DATAFIRMA) > 0 Then
                        If IsDate(DATAFIRMA) = True Then
                            ' DATAFIRMA is read once from the cover page, so every recipient's
                            ' sheet 3 shows the same day, month and year.
                            C3(37) = Format(CDate(DATAFIRMA).Day, "00")
                            C3(38) = Format(CDate(DATAFIRMA).Month, "00")
                            C3(39) = CDate(DATAFIRMA).Year
                        End If
                    End If

                    ' Sheet 3 for this recipient is created before its module sheets, so it comes
                    ' first in this recipient's output.
                    CreaFoglio3(C3)

                    ' A new recordset is opened for each recipient and closed after that
                    ' recipient's modules.
                    AppoggioRecordsetG1 = New ADODB.Recordset

                    ' Each G1 row is one module of the current recipient, read in MODULO order.
                    ' Every module prints sheets 4 to 6 and 9 to 11, plus sheets 7 and 8 when a
                    ' matching G2 row exists.
                    AppoggioRecordsetG1.Open("SELECT * FROM G1 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & DC1Recordset.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                    ' A recipient with no G1 rows gets no sheets 4 to 11, but its H rows are still
                    ' read afterwards.
                    Do While AppoggioRecordsetG1.EOF = False

                        ' D1 is reset for each module, so values from the previous module do not
                        ' reach this one's sheet 4.
                        SvuotaCampi(D1, 0, D1.Length)

                        For Indice As Integer = 1 To 11
                            ' Field names are built from the slot number, so Indice 7 reads
                            ' "DB001007". Because the slot index always equals the field suffix,
                            ' the gaps between loops are fields this sheet does not read.
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        ' With the zero padding of Format "000", 21 reads DB001021 and 36 reads
                        ' DB001036.
                        For Indice As Integer = 21 To 36
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next

                        ' These four single assignments follow the same rule, slot number equals
                        ' field suffix, so D1(51) reads DB001051.
                        D1(51) = AppoggioRecordsetG1.Fields("DB001051").Value
                        D1(52) = AppoggioRecordsetG1.Fields("DB001052").Value
                        D1(53) = AppoggioRecordsetG1.Fields("DB001053").Value
                        D1(54) = AppoggioRecordsetG1.Fields("DB001054").Value

                        For Indice As Integer = 61 To 64
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 71 To 75
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 81 To 85
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 91 To 94
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next

                        ' Slots 106, 107, 111 and 112 are read one by one. The slots between them
                        ' are not read for this sheet.
                        D1(106) = AppoggioRecordsetG1.Fields("DB001106").Value
                        D1(107) = AppoggioRecordsetG1.Fields("DB001107").Value
                        D1(111) = AppoggioRecordsetG1.Fields("DB001111").Value
                        D1(112) = AppoggioRecordsetG1.Fields("DB001112").Value

                        ' Eight consecutive fields, 121 to 128, followed by three more, 131 to
                        ' 133.
                        For Indice As Integer = 121 To 128
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 131 To 133
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next

                        ' Two runs of three fields, 141 to 143 and 151 to 153, are written out one
                        ' by one.
                        D1(141) = AppoggioRecordsetG1.Fields("DB001141").Value
                        D1(142) = AppoggioRecordsetG1.Fields("DB001142").Value
                        D1(143) = AppoggioRecordsetG1.Fields("DB001143").Value
                        D1(151) = AppoggioRecordsetG1.Fields("DB001151").Value
                        D1(152) = AppoggioRecordsetG1.Fields("DB001152").Value
                        D1(153) = AppoggioRecordsetG1.Fields("DB001153").Value

                        For Indice As Integer = 161 To 164
                            D1(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next

                        ' D1(167) is the highest slot read, which matches D1's declared bound.
                        D1(166) = AppoggioRecordsetG1.Fields("DB001166").Value
                        D1(167) = AppoggioRecordsetG1.Fields("DB001167").Value

                        ' Sheets 4 to 11 receive PROGRESSIVO and MODULO from the G1 row and the
                        ' recipient's fiscal code from D.
                        CreaFoglio4(D1, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value)

                        ' D2 is reset for each module, as D1 was before sheet 4.
                        SvuotaCampi(D2, 0, D2.Length)

                        ' From here on the numbers already have three digits, so Format adds no
                        ' padding: 261 reads DB001261.
                        For Indice As Integer = 261 To 264
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 271 To 275
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 281 To 285
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 291 To 294
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        ' Runs of two fields, 306 to 307 and 311 to 312, follow the same
                        ' slot-equals-suffix rule.
                        For Indice As Integer = 306 To 307
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 311 To 312
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 321 To 328
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 331 To 333
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        ' The longest runs on this sheet: 341 to 352 and 361 to 378.
                        For Indice As Integer = 341 To 352
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 361 To 378
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 391 To 397
                            D2(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next

                        ' D2(399) is the last slot read, which matches D2's declared bound.
                        D2(399) = AppoggioRecordsetG1.Fields("DB001399").Value

                        ' Sheets 4, 5 and 6 are created in that order for every module, each from
                        ' the same G1 row.
                        CreaFoglio5(D2, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value)

                        ' D3 is reset for each module before its slots are filled.
                        SvuotaCampi(D3, 0, D3.Length)

                        ' Sheet 6 starts at slot 411. Slots 428 to 430, 445 to 450, 463 to 464 and
                        ' 479 to 480 are not read.
                        For Indice As Integer = 411 To 427
                            D3(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 431 To 444
                            D3(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 451 To 462
                            D3(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 465 To 478
                            D3(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        For Indice As Integer = 481 To 488
                            D3(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next

                        ' Two columns share one slot and are joined with a dash: A89 "12" and B89
                        ' "7" give "12-7". Two empty strings still give "-".
                        D3(489) = AppoggioRecordsetG1.Fields("DB001A89").Value & "-" & AppoggioRecordsetG1.Fields("DB001B89").Value

                        ' Slots 490 to 492 follow the dash-joined slot 489. Slots 493 to 495 are
                        ' then skipped.
                        For Indice As Integer = 490 To 492
                            D3(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next
                        ' D3(501) is the last slot read, which matches D3's declared bound.
                        For Indice As Integer = 496 To 501
                            D3(Indice) = AppoggioRecordsetG1.Fields("DB001" & Format(Indice, "000").ToString).Value
                        Next

                        ' This is the last sheet built from the G1 row alone. Sheets 7 to 11 also
                        ' depend on the G2 and G3 queries below.
                        CreaFoglio6(D3, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value)

                        ' These arrays are refilled for each module and are reset here first,
                        ' before the G2 and G3 rows are read.
                        SvuotaCampi(E2, 0, E2.Length)
                        ' E1 and the CFQUADRO arrays are included, because the G2 block below sets
                        ' some of their slots only conditionally.
                        SvuotaCampi(E1, 0, E1.Length)
                        SvuotaCampi(F, 0, F.Length)
                        SvuotaCampi(CFQUADRO3, 0, CFQUADRO3.Length)
                        SvuotaCampi(CFQUADRO4, 0, CFQUADRO4.Length)
                        SvuotaCampi(CFQUADRO5, 0, CFQUADRO5.Length)
                        SvuotaCampi(CFQUADRO6, 0, CFQUADRO6.Length)
                        ' G1 here is the local array for sheet 9, not the G1 table. It is filled
                        ' later from the G3 table.
                        SvuotaCampi(G1, 0, G1.Length)
                        SvuotaCampi(G2, 0, G2.Length)
                        ' G3 is the only array here passed with start 1 instead of 0. Its slot 0
                        ' is never written in this function.
                        SvuotaCampi(G3, 1, G3.Length)

                        ' A new recordset is opened for each module.
                        AppoggioRecordsetG2 = New ADODB.Recordset

                        ' G2 and G3 are matched on both the recipient's PROGRESSIVO and the
                        ' current G1 row's MODULO. Both numbers are concatenated unquoted into the
                        ' SQL.
                        AppoggioRecordsetG2.Open("SELECT * FROM G2 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & DC1Recordset.Fields("PROGRESSIVO").Value & " AND MODULO=" & AppoggioRecordsetG1.Fields("MODULO").Value & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                        ' Without a G2 row, neither sheet 7 nor sheet 8 is created for this
                        ' module.
                        If AppoggioRecordsetG2.EOF = False Then

                            ' The E2 runs cover 511 to 522, 531 to 554, 561 to 566, 571 to 591 and
                            ' 601 to 602. Slots in the gaps are not read.
                            For Indice As Integer = 511 To 522
                                E2(Indice) = AppoggioRecordsetG2.Fields("DB001" & Format(Indice, "000").ToString).Value
                            Next
                            For Indice As Integer = 531 To 554
                                E2(Indice) = AppoggioRecordsetG2.Fields("DB001" & Format(Indice, "000").ToString).Value
                            Next
                            For Indice As Integer = 561 To 566
                                E2(Indice) = AppoggioRecordsetG2.Fields("DB001" & Format(Indice, "000").ToString).Value
                            Next
                            For Indice As Integer = 571 To 591
                                E2(Indice) = AppoggioRecordsetG2.Fields("DB001" & Format(Indice, "000").ToString).Value
                            Next
                            ' These two are the last E2 slots read before the E1 rows. The rest,
                            ' 701 to 706, are read after DB610001.
                            For Indice As Integer = 601 To 602
                                E2(Indice) = AppoggioRecordsetG2.Fields("DB001" & Format(Indice, "000").ToString).Value
                            Next

                            ' The value is copied only when the flag is True. The Boolean goes
                            ' into a String slot, so the slot holds the text "True".
                            If AppoggioRecordsetG2.Fields("DB601001").Value = True Then
                                E1(1) = AppoggioRecordsetG2.Fields("DB601001").Value
                            End If
                            ' Row 602 fills E1(2) and E1(3) from its fourth and fifth columns. Its
                            ' first column drives the boxes below.
                            E1(2) = AppoggioRecordsetG2.Fields("DB601004").Value
                            E1(3) = AppoggioRecordsetG2.Fields("DB601005").Value

                            ' Row 602 has only the F and D boxes, E1(4) and E1(5); any other code
                            ' leaves both unassigned.
                            Select Case AppoggioRecordsetG2.Fields("DB602001").Value
                                ' The Select compares the stored text exactly, so a lowercase "f"
                                ' marks neither box.
                                Case "F"
                                    E1(4) = "X"
                                Case "D"
                                    E1(5) = "X"
                            End Select
                            ' Columns 004 to 006 of the row fill three consecutive slots, the same
                            ' pattern used by every later row.
                            E1(6) = AppoggioRecordsetG2.Fields("DB602004").Value
                            E1(7) = AppoggioRecordsetG2.Fields("DB602005").Value
                            E1(8) = AppoggioRecordsetG2.Fields("DB602006").Value
                            ' The text column B07 wins when it is non-empty. Otherwise A07 is used
                            ' only when it converts to a positive decimal, so zero or a negative
                            ' amount leaves the slot unassigned. For example, an empty B07 with
                            ' A07 "120.50" gives "120.50".
                            If Len(AppoggioRecordsetG2.Fields("DB602B07").Value) > 0 Then
                                ' ElseIf is tested only when B07 is empty, so CDec runs on A07
                                ' only in that case.
                                E1(9) = AppoggioRecordsetG2.Fields("DB602B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB602A07").Value) > 0 Then
                                E1(9) = AppoggioRecordsetG2.Fields("DB602A07").Value
                            End If
                            ' Row 602's flag goes to E1(10), the last of its ten slots, and row
                            ' 603 starts at E1(11).
                            If AppoggioRecordsetG2.Fields("DB602008").Value = True Then
                                E1(10) = AppoggioRecordsetG2.Fields("DB602008").Value
                            End If

                            ' Rows 603 to 609 each use eight E1 slots, starting at 11 + 8 × (row −
                            ' 603): the F, A and D boxes, three values, the amount, and the flag.
                            ' For example, row 605 fills slots 27 to 34 and row 609 fills slots 59
                            ' to 66.
                            Select Case AppoggioRecordsetG2.Fields("DB603001").Value
                                ' Row 603 has three boxes, F, A and D, in slots 11, 12 and 13. An
                                ' unmatched code leaves all three untouched.
                                Case "F"
                                    E1(11) = "X"
                                Case "A"
                                    E1(12) = "X"
                                Case "D"
                                    E1(13) = "X"
                            End Select
                            ' Row 603's three values land in E1(14) to E1(16), its amount in
                            ' E1(17) and its flag in E1(18).
                            E1(14) = AppoggioRecordsetG2.Fields("DB603004").Value
                            E1(15) = AppoggioRecordsetG2.Fields("DB603005").Value
                            E1(16) = AppoggioRecordsetG2.Fields("DB603006").Value
                            ' The same B07-over-A07 choice as row 602: a non-empty B07 "ABC" wins
                            ' even when A07 holds 50.
                            If Len(AppoggioRecordsetG2.Fields("DB603B07").Value) > 0 Then
                                E1(17) = AppoggioRecordsetG2.Fields("DB603B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB603A07").Value) > 0 Then
                                E1(17) = AppoggioRecordsetG2.Fields("DB603A07").Value
                            End If
                            ' As with row 602, only a True flag is copied, and the slot then holds
                            ' the text "True".
                            If AppoggioRecordsetG2.Fields("DB603008").Value = True Then
                                E1(18) = AppoggioRecordsetG2.Fields("DB603008").Value
                            End If

                            ' Row 604 starts at 11 + 8 × 1 = 19, so its boxes are 19 to 21 and its
                            ' flag is E1(26).
                            Select Case AppoggioRecordsetG2.Fields("DB604001").Value
                                Case "F"
                                    E1(19) = "X"
                                Case "A"
                                    E1(20) = "X"
                                Case "D"
                                    E1(21) = "X"
                            End Select
                            ' Slots 22 to 24 hold columns 004 to 006 of row 604.
                            E1(22) = AppoggioRecordsetG2.Fields("DB604004").Value
                            E1(23) = AppoggioRecordsetG2.Fields("DB604005").Value
                            E1(24) = AppoggioRecordsetG2.Fields("DB604006").Value
                            If Len(AppoggioRecordsetG2.Fields("DB604B07").Value) > 0 Then
                                E1(25) = AppoggioRecordsetG2.Fields("DB604B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB604A07").Value) > 0 Then
                                E1(25) = AppoggioRecordsetG2.Fields("DB604A07").Value
                            End If
                            If AppoggioRecordsetG2.Fields("DB604008").Value = True Then
                                E1(26) = AppoggioRecordsetG2.Fields("DB604008").Value
                            End If

                            ' Row 605 starts at slot 27, eight after row 604.
                            Select Case AppoggioRecordsetG2.Fields("DB605001").Value
                                Case "F"
                                    E1(27) = "X"
                                Case "A"
                                    E1(28) = "X"
                                Case "D"
                                    E1(29) = "X"
                            End Select
                            E1(30) = AppoggioRecordsetG2.Fields("DB605004").Value
                            E1(31) = AppoggioRecordsetG2.Fields("DB605005").Value
                            E1(32) = AppoggioRecordsetG2.Fields("DB605006").Value
                            If Len(AppoggioRecordsetG2.Fields("DB605B07").Value) > 0 Then
                                E1(33) = AppoggioRecordsetG2.Fields("DB605B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB605A07").Value) > 0 Then
                                E1(33) = AppoggioRecordsetG2.Fields("DB605A07").Value
                            End If
                            If AppoggioRecordsetG2.Fields("DB605008").Value = True Then
                                E1(34) = AppoggioRecordsetG2.Fields("DB605008").Value
                            End If

                            ' Row 606 starts at 11 + 8 × 3 = 35 and ends with its flag in E1(42).
                            Select Case AppoggioRecordsetG2.Fields("DB606001").Value
                                Case "F"
                                    E1(35) = "X"
                                Case "A"
                                    E1(36) = "X"
                                Case "D"
                                    E1(37) = "X"
                            End Select
                            ' Slots 38 to 40 hold columns 004 to 006 of row 606, and the amount
                            ' goes to E1(41).
                            E1(38) = AppoggioRecordsetG2.Fields("DB606004").Value
                            E1(39) = AppoggioRecordsetG2.Fields("DB606005").Value
                            E1(40) = AppoggioRecordsetG2.Fields("DB606006").Value
                            If Len(AppoggioRecordsetG2.Fields("DB606B07").Value) > 0 Then
                                E1(41) = AppoggioRecordsetG2.Fields("DB606B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB606A07").Value) > 0 Then
                                E1(41) = AppoggioRecordsetG2.Fields("DB606A07").Value
                            End If
                            If AppoggioRecordsetG2.Fields("DB606008").Value = True Then
                                E1(42) = AppoggioRecordsetG2.Fields("DB606008").Value
                            End If

                            ' Row 607 starts at 11 + 8 × 4 = 43 and ends at E1(50).
                            Select Case AppoggioRecordsetG2.Fields("DB607001").Value
                                Case "F"
                                    E1(43) = "X"
                                Case "A"
                                    E1(44) = "X"
                                Case "D"
                                    E1(45) = "X"
                            End Select
                            E1(46) = AppoggioRecordsetG2.Fields("DB607004").Value
                            E1(47) = AppoggioRecordsetG2.Fields("DB607005").Value
                            E1(48) = AppoggioRecordsetG2.Fields("DB607006").Value
                            If Len(AppoggioRecordsetG2.Fields("DB607B07").Value) > 0 Then
                                E1(49) = AppoggioRecordsetG2.Fields("DB607B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB607A07").Value) > 0 Then
                                E1(49) = AppoggioRecordsetG2.Fields("DB607A07").Value
                            End If
                            If AppoggioRecordsetG2.Fields("DB607008").Value = True Then
                                E1(50) = AppoggioRecordsetG2.Fields("DB607008").Value
                            End If

                            ' Row 608 starts at 11 + 8 × 5 = 51 and ends at E1(58).
                            Select Case AppoggioRecordsetG2.Fields("DB608001").Value
                                Case "F"
                                    E1(51) = "X"
                                Case "A"
                                    E1(52) = "X"
                                Case "D"
                                    E1(53) = "X"
                            End Select
                            E1(54) = AppoggioRecordsetG2.Fields("DB608004").Value
                            E1(55) = AppoggioRecordsetG2.Fields("DB608005").Value
                            E1(56) = AppoggioRecordsetG2.Fields("DB608006").Value
                            If Len(AppoggioRecordsetG2.Fields("DB608B07").Value) > 0 Then
                                E1(57) = AppoggioRecordsetG2.Fields("DB608B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB608A07").Value) > 0 Then
                                E1(57) = AppoggioRecordsetG2.Fields("DB608A07").Value
                            End If
                            If AppoggioRecordsetG2.Fields("DB608008").Value = True Then
                                E1(58) = AppoggioRecordsetG2.Fields("DB608008").Value
                            End If

                            ' Row 609 is the last eight-slot row, starting at slot 59.
                            Select Case AppoggioRecordsetG2.Fields("DB609001").Value
                                Case "F"
                                    E1(59) = "X"
                                Case "A"
                                    E1(60) = "X"
                                Case "D"
                                    E1(61) = "X"
                            End Select
                            E1(62) = AppoggioRecordsetG2.Fields("DB609004").Value
                            E1(63) = AppoggioRecordsetG2.Fields("DB609005").Value
                            E1(64) = AppoggioRecordsetG2.Fields("DB609006").Value
                            If Len(AppoggioRecordsetG2.Fields("DB609B07").Value) > 0 Then
                                E1(65) = AppoggioRecordsetG2.Fields("DB609B07").Value
                            ElseIf CDec(AppoggioRecordsetG2.Fields("DB609A07").Value) > 0 Then
                                E1(65) = AppoggioRecordsetG2.Fields("DB609A07").Value
                            End If
                            If AppoggioRecordsetG2.Fields("DB609008").Value = True Then
                                E1(66) = AppoggioRecordsetG2.Fields("DB609008").Value
                            End If

                            ' E1(67), the last slot, comes from DB610001 and follows the
                            ' eight-slot rows.
                            E1(67) = AppoggioRecordsetG2.Fields("DB610001").Value

                            ' E2(706) is the last E2 slot read, which matches its declared bound.
                            For Indice As Integer = 701 To 706
                                E2(Indice) = AppoggioRecordsetG2.Fields("DB001" & Format(Indice, "000").ToString).Value
                            Next

                            ' Sheet 7 gets E2 with the module keys and the recipient's code, plus
                            ' E1 as the last argument.
                            CreaFoglio7(E2, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value, E1)

                            ' F slots 51 and 60 to 70 are not read from G2.
                            For Indice As Integer = 1 To 50
                                ' Every slot from 1 to 50 except 13 reads its DC001 field
                                ' directly, so slot 5 reads DC001005.
                                If Indice = 13 Then
                                    ' Slot 13 joins DC001A13 and DC001B13 with no separator,
                                    ' unlike the dash-joined pairs on other sheets: "AB" and "12"
                                    ' give "AB12".
                                    F(Indice) = AppoggioRecordsetG2.Fields("DC001A13").Value & AppoggioRecordsetG2.Fields("DC001B13").Value
                                Else
                                    ' Slot 8 is read here as plain text and split into month boxes
                                    ' after the loops.
                                    F(Indice) = AppoggioRecordsetG2.Fields("DC001" & Format(Indice, "000").ToString).Value
                                End If
                            Next
                            ' Slots 52 to 59 and 71 to 76 use the same slot-equals-suffix rule.
                            For Indice As Integer = 52 To 59
                                F(Indice) = AppoggioRecordsetG2.Fields("DC001" & Format(Indice, "000").ToString).Value
                            Next
                            For Indice As Integer = 71 To 76
                                F(Indice) = AppoggioRecordsetG2.Fields("DC001" & Format(Indice, "000").ToString).Value
                            Next

                            ' F(8), F(36), F(38) and F(46) are read as twelve-character rows of
                            ' month flags. A "0" leaves the box blank and any other character
                            ' marks it, so "100000000001" marks boxes 1 and 12. Positions past the
                            ' end of a shorter value give "" from Mid, which is not "0", so those
                            ' positions are marked too.
                            F(8) = Trim(F(8))
                            ' Each of the twelve positions maps to one CFQUADRO3 box. The raw F(8)
                            ' text also goes to sheet 8 in F.
                            For i As Integer = 1 To 12
                                ' Trim has already removed leading spaces, so " 100000000001" is
                                ' read from its first digit and its boxes are not shifted.
                                CFQUADRO3(i) = Mid(F(8), i, 1)
                                ' Only the character "0" clears a box. "1", "2" or any other
                                ' character marks it.
                                If CFQUADRO3(i) = "0" Then
                                    CFQUADRO3(i) = ""
                                Else
                                    CFQUADRO3(i) = "X"
                                End If
                            Next

                            ' The same month-flag rule as CFQUADRO3, applied to F(36).
                            F(36) = Trim(F(36))
                            For i As Integer = 1 To 12
                                CFQUADRO4(i) = Mid(F(36), i, 1)
                                If CFQUADRO4(i) = "0" Then
                                    CFQUADRO4(i) = ""
                                Else
                                    CFQUADRO4(i) = "X"
                                End If
                            Next

                            ' The same month-flag rule as CFQUADRO3, applied to F(38).
                            F(38) = Trim(F(38))
                            For i As Integer = 1 To 12
                                CFQUADRO5(i) = Mid(F(38), i, 1)
                                If CFQUADRO5(i) = "0" Then
                                    CFQUADRO5(i) = ""
                                Else
                                    CFQUADRO5(i) = "X"
                                End If
                            Next

                            ' The same month-flag rule as CFQUADRO3, applied to F(46).
                            F(46) = Trim(F(46))
                            For i As Integer = 1 To 12
                                CFQUADRO6(i) = Mid(F(46), i, 1)
                                If CFQUADRO6(i) = "0" Then
                                    CFQUADRO6(i) = ""
                                Else
                                    CFQUADRO6(i) = "X"
                                End If
                            Next

                            ' Sheet 8 gets F and all four month-box arrays, and is created right
                            ' after sheet 7 for the same module.
                            CreaFoglio8(F, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value, CFQUADRO3, CFQUADRO4, CFQUADRO5, CFQUADRO6)

                        End If

                        ' The same variable is reused for the G3 query, so it is closed and
                        ' recreated first.
                        AppoggioRecordsetG2.Close()
                        ' The G2 row is not needed once sheets 7 and 8 are created.
                        AppoggioRecordsetG2 = Nothing

                        ' The new recordset reads G3 with the same ID, company code, PROGRESSIVO
                        ' and MODULO as the G2 query.
                        AppoggioRecordsetG2 = New ADODB.Recordset

                        AppoggioRecordsetG2.Open("SELECT * FROM G3 WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & DC1Recordset.Fields("PROGRESSIVO").Value & " AND MODULO=" & AppoggioRecordsetG1.Fields("MODULO").Value & "", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                        ' Without a G3 row, the G1, G2 and G3 arrays reach sheets 9 to 11 as they
                        ' were left by the reset at the start of this module.
                        If AppoggioRecordsetG2.EOF = False Then

                            ' Campo is shared by the G2 and G3 blocks below and is reset before
                            ' each of them.
                            Dim Campo As Integer

                            ' G3 fields use the DF001 prefix, unlike the DB001 columns of tables
                            ' G1 and G2, so 801 reads DF001801.
                            For Indice As Integer = 801 To 819
                                G1(Indice) = AppoggioRecordsetG2.Fields("DF001" & Format(Indice, "000").ToString).Value
                            Next

                            ' The paired A/B columns are joined with a dash into the slot that
                            ' carries the pair's number, so G1(820) holds DF001A20 and DF001B20.
                            G1(820) = AppoggioRecordsetG2.Fields("DF001A20").Value & "-" & AppoggioRecordsetG2.Fields("DF001B20").Value
                            ' As with G1(820), slot 821 takes A21 and B21, and slot 822 takes A22
                            ' and B22.
                            G1(821) = AppoggioRecordsetG2.Fields("DF001A21").Value & "-" & AppoggioRecordsetG2.Fields("DF001B21").Value
                            G1(822) = AppoggioRecordsetG2.Fields("DF001A22").Value & "-" & AppoggioRecordsetG2.Fields("DF001B22").Value

                            ' Numbering resumes at 823 after the three paired slots, still
                            ' matching the DF001 suffix.
                            For Indice As Integer = 823 To 834
                                G1(Indice) = AppoggioRecordsetG2.Fields("DF001" & Format(Indice, "000").ToString).Value
                            Next

                            ' Three more pairs, 35 to 37, land in G1(835) to G1(837).
                            G1(835) = AppoggioRecordsetG2.Fields("DF001A35").Value & "-" & AppoggioRecordsetG2.Fields("DF001B35").Value
                            G1(836) = AppoggioRecordsetG2.Fields("DF001A36").Value & "-" & AppoggioRecordsetG2.Fields("DF001B36").Value
                            G1(837) = AppoggioRecordsetG2.Fields("DF001A37").Value & "-" & AppoggioRecordsetG2.Fields("DF001B37").Value

                            ' Slots 838 to 853 read their fields directly, and the three single
                            ' assignments after them continue to 856.
                            For Indice As Integer = 838 To 853
                                G1(Indice) = AppoggioRecordsetG2.Fields("DF001" & Format(Indice, "000").ToString).Value
                            Next

                            G1(854) = AppoggioRecordsetG2.Fields("DF001854").Value
                            G1(855) = AppoggioRecordsetG2.Fields("DF001855").Value
                            G1(856) = AppoggioRecordsetG2.Fields("DF001856").Value
                            ' The pairs 57 to 59 fill G1(857) to G1(859). Two empty columns give
                            ' "-".
                            G1(857) = AppoggioRecordsetG2.Fields("DF001A57").Value & "-" & AppoggioRecordsetG2.Fields("DF001B57").Value
                            G1(858) = AppoggioRecordsetG2.Fields("DF001A58").Value & "-" & AppoggioRecordsetG2.Fields("DF001B58").Value
                            G1(859) = AppoggioRecordsetG2.Fields("DF001A59").Value & "-" & AppoggioRecordsetG2.Fields("DF001B59").Value

                            ' Direct reads from 860 to 874 surround the single pair in G1(875).
                            For Indice As Integer = 860 To 874
                                G1(Indice) = AppoggioRecordsetG2.Fields("DF001" & Format(Indice, "000").ToString).Value
                            Next

                            ' G1(875) joins DF001A75 and DF001B75, for example "3" and "4" give
                            ' "3-4".
                            G1(875) = AppoggioRecordsetG2.Fields("DF001A75").Value & "-" & AppoggioRecordsetG2.Fields("DF001B75").Value

                            For Indice As Integer = 876 To 882
                                G1(Indice) = AppoggioRecordsetG2.Fields("DF001" & Format(Indice, "000").ToString).Value
                            Next

                            G1(883) = AppoggioRecordsetG2.Fields("DF001A83").Value & "-" & AppoggioRecordsetG2.Fields("DF001B83").Value

                            ' G1(893) is the last slot read, which matches G1's declared bound.
                            For Indice As Integer = 884 To 893
                                G1(Indice) = AppoggioRecordsetG2.Fields("DF001" & Format(Indice, "000").ToString).Value
                            Next

                            ' Campo moves through G2 one slot per statement starting at 894, so up
                            ' to 911 the slot number matches the DF001 suffix. Slots 896 and 897
                            ' take the A/B pairs joined with a dash. Adding or removing a
                            ' statement shifts every later slot.
                            Campo = 894
                            ' Campo is 894 here, so this reads into G2(894) and the next statement
                            ' into G2(895).
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001894").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001895").Value
                            Campo += 1
                            ' Campo is 896 here, so the A96/B96 pair lands in G2(896).
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001A96").Value & "-" & AppoggioRecordsetG2.Fields("DF001B96").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001A97").Value & "-" & AppoggioRecordsetG2.Fields("DF001B97").Value
                            Campo += 1
                            ' After the two pairs, Campo is 898 and matches the DF001898 suffix
                            ' again.
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001898").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001899").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001900").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001901").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001902").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001903").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001904").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001905").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001906").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001907").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001908").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001909").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001910").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001911").Value
                            ' This last increment leaves Campo at 912. That value is never used,
                            ' because Campo is set to 914 next.
                            Campo += 1
                            ' Slots 912 and 913 are skipped. The next four slots, 914 to 917, take
                            ' DF001914, DF001915, DF001916 and then DF001920. So G2(917) holds
                            ' DF001920, and the G2 upper bound of 917 depends on this sequence.
                            Campo = 914
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001914").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001915").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001916").Value
                            Campo += 1
                            G2(Campo) = AppoggioRecordsetG2.Fields("DF001920").Value
                            ' The final increment leaves Campo at 918, beyond G2's bound, but it
                            ' is not used as an index before being set to 1.
                            Campo += 1

                            ' Campo is reused from the G2 block and restarted at 1. G3 slots 1 to
                            ' 47 take DN001001 to DN001047 in order, which matches the G3 upper
                            ' bound of 47.
                            Campo = 1
                            ' Each DN001 field number equals the slot it fills, so DN001001 goes
                            ' to G3(1).
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001001").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001002").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001003").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001004").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001005").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001006").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001007").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001008").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001009").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001010").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001011").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001012").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001013").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001014").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001015").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001016").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001017").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001018").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001019").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001020").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001021").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001022").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001023").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001024").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001025").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001026").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001027").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001028").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001029").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001030").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001031").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001032").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001033").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001034").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001035").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001036").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001037").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001038").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001039").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001040").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001041").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001042").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001043").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001044").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001045").Value
                            Campo += 1
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001046").Value
                            Campo += 1
                            ' The 47th read fills G3(47), the last slot the array has.
                            G3(Campo) = AppoggioRecordsetG2.Fields("DN001047").Value
                            ' Campo becomes 48 here, which is not used as an index before the next
                            ' module redeclares nothing and resets it.
                            Campo += 1

                        End If

                        ' Closed whether or not a G3 row existed. A new recordset is created for
                        ' the next module.
                        AppoggioRecordsetG2.Close()
                        AppoggioRecordsetG2 = Nothing

                        ' Sheets 9 to 11 are printed for every module, whether or not a G3 row
                        ' exists.
                        CreaFoglio9(G1, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value)
                        ' Sheets 9, 10 and 11 follow the same argument order: data array,
                        ' PROGRESSIVO and MODULO from the G1 row, then the recipient's code.
                        CreaFoglio10(G2, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value)
                        CreaFoglio11(G3, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value)

                        ' Moves to this recipient's next module. The inner loop ends when its G1
                        ' rows run out.
                        AppoggioRecordsetG1.MoveNext()
                    Loop

                    ' The G1 rows for this recipient are released before the same variable is
                    ' opened on table H.
                    AppoggioRecordsetG1.Close()
                    AppoggioRecordsetG1 = Nothing

                    AppoggioRecordsetG1 = New ADODB.Recordset

                    ' H rows are read after all of a recipient's G1 modules, so each recipient's
                    ' sheet 12 pages follow that recipient's sheets 4 to 11. The G1 variable is
                    ' reused for this query.
                    AppoggioRecordsetG1.Open("SELECT * FROM H WHERE ID=" & Idc & " AND CodiceAz='" & CodiceAzienda & "' AND PROGRESSIVO=" & DC1Recordset.Fields("PROGRESSIVO").Value & " ORDER BY MODULO", Base, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

                    ' Each H row produces one sheet 12. A recipient with no H rows gets none.
                    Do While AppoggioRecordsetG1.EOF = False

                        ' H is reset for each H row, starting at slot 1, since H(0) is never
                        ' written.
                        SvuotaCampi(H, 1, H.Length)

                        ' Campo is declared with an initializer inside the loop, so it restarts at
                        ' 1 for every H row.
                        Dim Campo As Integer = 1
                        ' Slots 1 to 21 take AU001001 to AU001021 in order.
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001001").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001002").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001003").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001004").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001005").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001006").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001007").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001008").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001009").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001010").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001011").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001012").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001013").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001014").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001015").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001016").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001017").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001018").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001019").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001020").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001021").Value
                        ' This increment leaves Campo at 22, which is never used because it is set
                        ' to 29 next.
                        Campo += 1
                        ' Each reset of Campo jumps over indexes this sheet does not read: 22 to
                        ' 28, 31, 40, 43 to 51, 63 to 70, 74 to 100 and 109 to 130. Slot numbers
                        ' always equal the AU001 field suffix.
                        Campo = 29
                        ' H(29) and H(30) read their matching AU001 fields, and then Campo jumps
                        ' to 32.
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001029").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001030").Value
                        Campo += 1
                        ' Setting Campo to 32 skips slot 31.
                        Campo = 32
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001032").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001033").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001034").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001035").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001036").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001037").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001038").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001039").Value
                        Campo += 1
                        ' Setting Campo to 41 skips slot 40 after the run from 32 to 39.
                        Campo = 41
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001041").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001042").Value
                        Campo += 1
                        ' The jump to 52 skips slots 43 to 51.
                        Campo = 52
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001052").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001053").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001054").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001055").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001056").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001057").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001058").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001059").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001060").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001061").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001062").Value
                        Campo += 1
                        ' The jump to 71 skips slots 63 to 70.
                        Campo = 71
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001071").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001072").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001073").Value
                        Campo += 1
                        ' The jump to 101 skips slots 74 to 100.
                        Campo = 101
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001101").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001102").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001103").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001104").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001105").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001106").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001107").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001108").Value
                        Campo += 1
                        ' The jump to 131 skips slots 109 to 130, and the last run fills 131 to
                        ' 138.
                        Campo = 131
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001131").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001132").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001133").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001134").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001135").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001136").Value
                        Campo += 1
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001137").Value
                        Campo += 1
                        ' H(138) is the last slot written, which matches H's declared bound.
                        H(Campo) = AppoggioRecordsetG1.Fields("AU001138").Value
                        ' Campo ends at 139 and is redeclared at 1 for the next H row.
                        Campo += 1

                        ' Sheet 12 takes PROGRESSIVO and MODULO from the H row itself, not from a
                        ' G1 row.
                        CreaFoglio12(H, AppoggioRecordsetG1.Fields("PROGRESSIVO").Value, AppoggioRecordsetG1.Fields("MODULO").Value, DC1Recordset.Fields("CF").Value)

                        ' Moves to the next H row of the same recipient, in MODULO order.
                        AppoggioRecordsetG1.MoveNext()
                    Loop

                    ' Closed after this recipient's H rows, so the next recipient opens a new one.
                    AppoggioRecordsetG1.Close()
                    AppoggioRecordsetG1 = Nothing

                    ' Moves to the next recipient in the chosen sort order.
                    DC1Recordset.MoveNext()
                Loop

                ' The recipient recordset is released only after every recipient has been printed.
                DC1Recordset.Close()
                DC1Recordset = Nothing

            End If
        End If

        ' Closed in sample mode, in normal mode, and after a failed model check.
        Base.Close()
        ' Base is set to Nothing after closing, so a later call starts from ApriDataBase again.
        Base = Nothing

        ' This restores the cursor changed to a wait cursor earlier in the run.
        Cursor.Current = Cursors.Default

        ' Exit Function keeps normal completion from falling into the Gest block below.
        Exit Function

' If the handler answers "N", the function stops here. Any other answer resumes at the statement
' after the one that failed, so that assignment or call is skipped and printing continues.
Gest:
        ' Every error in this function is reported with the same label, "DLLStampaModello -
        ' Compare", whichever query or sheet raised it.
        If basGestioneErrore.GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - Compare", False) <> "N" Then
            ' A failed read inside a loop skips only that slot. For example, if DB001007 is
            ' missing from a G1 row, D1(7) is not assigned and the loop goes on to slot 8.
            Resume Next
        End If

        ' Reached only when the handler answers "N". The function then returns with whatever
        ' IniziaStampa held when the error occurred.
        Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' Maps a field name supplied by the caller to a column of Tabella for use in SQL. A
    ''' case-insensitive match returns the column name as stored, so "cognome" returns "COGNOME"
    ''' when that column exists.
    ''' </summary>
    Private Function NomeCampoTabella(ByVal Tabella As String, ByVal NomeCampo As String) As String
        ' There is no error handler here, so a failing Open raises into IniziaStampa's handler.
        ' Resume Next there skips the assignment, and CampoDOrdinamento keeps the caller's raw
        ' value.
        Dim Struttura As New ADODB.Recordset
        ' This is the fallback when no column matches: the trimmed name in brackets with any "]"
        ' doubled, so "a]b" becomes "[a]]b]".
        Dim Risultato As String = "[" & Replace(Trim(NomeCampo), "]", "]]") & "]"

        ' WHERE 1=0 returns no rows but still exposes the column list.
        Struttura.Open("SELECT * FROM " & Tabella & " WHERE 1=0", Base, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        ' Columns are checked in the order the recordset lists them, and the first name that
        ' matches wins.
        For Each Campo As ADODB.Field In Struttura.Fields
            ' An ordinal, case-insensitive comparison, so spelling must match apart from letter
            ' case.
            If String.Equals(Campo.Name, Trim(NomeCampo), StringComparison.OrdinalIgnoreCase) Then
                ' The stored spelling replaces the bracketed fallback, so " Cognome " with spaces
                ' becomes COGNOME after Trim and the comparison.
                Risultato = Campo.Name
                ' Stops at the first match. Later columns are not compared.
                Exit For
            End If
        Next
        ' The schema-only recordset is released before returning.
        Struttura.Close()
        Struttura = Nothing

        ' The result is either an exact column name of Tabella or the bracketed fallback, and both
        ' are concatenated into the caller's SQL.
        Return Risultato
    End Function

#End Region
End Class
