' Fills a one-page PDF template with field values, saves each filled page as a temporary file, and
' then merges those files into one output PDF. CreaFoglio1 writes each value at fixed coordinates
' on the template and hands the document to SalvaFile. SalvaFile stores it under StrTmp and adds
' its path to FrmL.lstvLista. StampaDefinitivamente sorts that list, opens the first file, appends
' the rest and saves the result. The Pagine counter and the frmProg caption are shared as progress
' state. Pages must be created before StampaDefinitivamente runs, because it closes and disposes
' both FrmL and frmProg.
Option Strict Off
Option Explicit On

Imports PDFCreatorPilotLib
Imports System.IO
Imports System.Windows.Forms


Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' The output goes to folder\NomeFile.pdf only when both NomeFile and
    ''' CartellaDestinazioneSingoliFile are given. Otherwise it is Modello_CU_2017.pdf on the
    ''' desktop, even if NomeFile alone was passed.
    ''' </summary>
    Public Sub StampaDefinitivamente(Optional ByVal NomeFile As String = "", _
    Optional ByVal CartellaDestinazioneSingoliFile As String = "", Optional ByVal StampaSingola As Boolean = False)

        On Error GoTo chiudi
        Dim thisDesktop As String, NrFile As Integer = 1
        Dim NewNomeFile As String = ""
        Dim CartellaFile As String
        Dim PathFile As String

        Pagine = Pagine + 1
        frmProg.Text = "Creazione file PDF in corso, attendere  (2/2).... "

        thisDesktop = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        If Len(NomeFile) = 0 Then
            NomeFile = thisDesktop & "\Modello_CU_2017.pdf"
        Else
            If CartellaDestinazioneSingoliFile = "" Then
                NomeFile = thisDesktop & "\Modello_CU_2017.pdf"
            Else
                NomeFile = CartellaDestinazioneSingoliFile & "\" & NomeFile & ".pdf"
            End If
        End If
        ' PathFile keeps the first path, so each new name is built from the original and not from
        ' the previous copy. If X.pdf and X- Copia(1).pdf both exist, the loop tries X-
        ' Copia(1).pdf and then settles on X- Copia(2).pdf.
        PathFile = NomeFile
        Do While File.Exists(NomeFile)
            NewNomeFile = Path.GetFileName(PathFile)
            NewNomeFile = Replace(NewNomeFile, ".pdf", "")
            CartellaFile = Path.GetDirectoryName(PathFile) & "\"
            NomeFile = CartellaFile & NewNomeFile & "- Copia(" & NrFile & ").pdf"
            NrFile = NrFile + 1
        Loop

        FrmL.OrdinaLista()
        ' An empty list means SalvaFile listed no page, so the Sub returns before any merge object
        ' is created.
        If FrmL.lstvLista.Items.Count = 0 Then
            MsgBox("Nessuna stampa creata", vbInformation, "Controllo:")
            Exit Sub
        End If
        ' Pagine is reset here, so the caption during merging counts appended files.
        Pagine = 0

        'creo il file pdf unico 
        PDFPrincipale = New PDFDocument4Class
        PDFPrincipale.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")
        ' Item 0 is the base document, which is why the loop below starts at 1.
        PDFPrincipale.Open(FrmL.lstvLista.Items(0).Text, "")


        For NrFile = 1 To FrmL.lstvLista.Items.Count - 1
            PDFPrincipale.Append(FrmL.lstvLista.Items(NrFile).Text, "")
            System.Threading.Thread.Sleep(1000)
            Pagine = Pagine + 1
            frmProg.Text = "Creazione file PDF in corso, attendere (2/2).... " & Pagine.ToString
            frmProg.Refresh()
        Next NrFile
        PDFPrincipale.SaveToFile(NomeFile, False)
        FrmL.Close()
        FrmL.Dispose()
        frmProg.Close()
        frmProg.Dispose()
        ' A file that was not saved gets no message that says it was.
        If StampaSingola = False And File.Exists(NomeFile) Then MsgBox("Il file PDF è stato salvato nella cartella " & NomeFile & ".", vbInformation, "Creazione file ultimata")
        Exit Sub
' Any result from GestioneERRORE other than "N" resumes at the statement after the failing one.
' "N" resets the cursor and leaves the Sub.
chiudi:
        If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - StampaDefinitivamente Sintetico", False) <> "N" Then Resume Next
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each page is saved under StrTmp with a name built from the current date and time. The
    ''' one-second pause before returning keeps consecutive pages from getting the same time-based
    ''' name.
    ''' </summary>
    Private Sub SalvaFile(ByVal FileP As PDFDocument4)
        Dim NFile As String = ""
        Dim Riga As New ListViewItem
        Dim Posizione As New ListViewItem.ListViewSubItem

        On Error GoTo chiudi
        ' Assigning Now to a String uses the current culture's date format, and the replacements
        ' strip its separators and spaces.
        NFile = Now
        NFile = Replace(NFile, "/", "")
        NFile = Replace(NFile, "\", "")
        NFile = Replace(NFile, ":", "")
        NFile = Replace(NFile, ".", "")
        NFile = Replace(NFile, ".", "")
        NFile = Replace(NFile, " ", "")

        NFile = Trim(NFile) & "PDF00.pdf"
        NFile = StrTmp & "\" & NFile

        If File.Exists(NFile) = True Then Kill(NFile)

        FileP.SaveToFile(NFile, False)
        ' A page that could not be saved is neither listed nor waited for.
        If File.Exists(NFile) = False Then Exit Sub
        Riga.Text = NFile
        ' The subitem holds the list count before the add, zero-padded to three digits: the first
        ' page gets "000", the fifth "004". A text sort on it therefore keeps creation order.
        Posizione.Text = Format(FrmL.lstvLista.Items.Count, "000")
        Riga.SubItems.Add(Posizione)
        FrmL.lstvLista.Items.Add(Riga)

        Do While File.Exists(NFile) = False
        Loop


        System.Threading.Thread.Sleep(1000)
        Pagine = Pagine + 1
        frmProg.Text = "Stampa in corso, attendere (1/2).... " & Pagine.ToString
        frmProg.Refresh()
        Exit Sub
chiudi:
        If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - SalvaFile Sintetico", False) <> "N" Then Resume Next
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sets DatoS(Da) through DatoS(L), both bounds included. In Prova mode each slot gets its own
    ''' index as text, so Da=3 and L=5 give "3", "4", "5"; otherwise the slots are emptied. An index
    ''' outside the array is swallowed, and slots already written stay changed.
    ''' </summary>
    Private Sub SvuotaCampi(ByVal DatoS() As String, ByVal Da As Short, ByVal L As Short)

        Try
            If Prova = True Then
                Dim NewI As Short
                For NewI = Da To L
                    DatoS(NewI) = NewI.ToString
                Next
            Else
                Dim NewI As Short
                For NewI = Da To L
                    DatoS(NewI) = ""
                Next

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Dato needs at least 38 entries (0 to 37). Each value is drawn in Lucida Console at size 8,
    ''' at fixed x,y positions on template 1.pdf in PathModelli.
    ''' </summary>
    Public Sub CreaFoglio1(ByVal Dato() As String)

        Dim PDF As PDFDocument4 = New PDFDocument4Class
        Dim FontId As Integer

        PDF.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")
        PDF.Open(PathModelli & "\1.pdf", "")
        FontId = PDF.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDF.UseFont(FontId, 8)
        PDF.ShowTextAt(475, 73, Dato(0))
        PDF.ShowTextAt(127, 146, Dato(1))
        PDF.ShowTextAt(270, 146, Dato(2))
        PDF.ShowTextAt(443, 146, Dato(3))

        PDF.ShowTextAt(127, 168, Dato(4))
        PDF.ShowTextAt(321, 168, Dato(5))
        PDF.ShowTextAt(351, 168, Dato(6))
        PDF.ShowTextAt(401, 168, Dato(7))

        PDF.ShowTextAt(127, 195, Dato(8))
        PDF.ShowTextAt(270, 195, Dato(9))
        PDF.ShowTextAt(478, 195, Dato(10))
        PDF.ShowTextAt(526, 195, Dato(11))

        PDF.ShowTextAt(127, 218, Dato(12))
        PDF.ShowTextAt(270, 218, Dato(13))
        PDF.ShowTextAt(443, 218, Dato(14))

        PDF.ShowTextAt(127, 255, Dato(15))
        PDF.ShowTextAt(152, 255, Dato(16))
        PDF.ShowTextAt(172, 255, Dato(17))
        PDF.ShowTextAt(192, 255, Dato(18))
        PDF.ShowTextAt(235, 255, Dato(19))
        PDF.ShowTextAt(365, 255, Dato(20))
        PDF.ShowTextAt(445, 255, Dato(21))
        PDF.ShowTextAt(488, 255, Dato(22))
        PDF.ShowTextAt(532, 255, Dato(23))

        PDF.ShowTextAt(127, 291, Dato(24))
        PDF.ShowTextAt(479, 291, Dato(25))
        PDF.ShowTextAt(530, 291, Dato(26))

        PDF.ShowTextAt(127, 325, Dato(27))
        PDF.ShowTextAt(442, 325, Dato(28))
        PDF.ShowTextAt(478, 325, Dato(29))
        PDF.ShowTextAt(530, 325, Dato(30))

        PDF.ShowTextAt(127, 400, Dato(31))
        PDF.ShowTextAt(268, 400, Dato(32))

        PDF.ShowTextAt(127, 434, Dato(33))
        ' Dato(34) must convert with CBool: Prova forces "1" (True) and an empty value becomes "0"
        ' (False). These writes change the caller's array, since its elements are shared.
        If Prova = True Then Dato(34) = "1"
        If Len(Dato(34)) = 0 Then Dato(34) = "0"
        PDF.ShowTextAt(482, 434, DaBooleanAX(CBool(Dato(34))))
        PDF.ShowTextAt(530, 434, Dato(35))

        PDF.ShowTextAt(132, 471, Dato(36))
        PDF.ShowTextAt(157, 471, Dato(37))
        PDF.ShowTextAt(175, 471, Dato(38))
        ' The last position takes FIRMA instead of an entry from Dato.
        PDF.ShowTextAt(228, 471, FIRMA)


        Call SalvaFile(PDF)

    End Sub

End Class
