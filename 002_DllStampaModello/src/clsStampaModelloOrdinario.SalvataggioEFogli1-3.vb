Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports PDFCreatorPilotLib
Imports ADODB
Partial Public Class clsStampaModelloOrdinario


    Public Sub StampaDefinitivamente(Optional ByVal NomeFile As String = "", Optional ByVal CartellaDestinazioneSingoliFile As String = "", Optional ByVal StampaSingola As Boolean = False)
Dim Desktop As String
Dim Progressivo As Integer
Dim PathNomeFile2 As String
Dim AppoggioNome As String


'***********************
On Error GoTo Errore

Desktop = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
Progressivo = 1

' Pagine is reset to 0 before merging; this increment only applies if the method leaves early.
Pagine = Pagine + 1
frmProg.Text = "Creazione file PDF in corso, attendere  (2/2).... "

' An empty name, or a name without a folder, always falls back to the fixed desktop file name.
If Len(NomeFile) = 0 Then ' Se non trova nemmeno il percorso
    NomeFile = Desktop & "\Modello_CU_2017.pdf"
Else
    '06022020 problema sovrascrittura, aggiungo progressivo
    If CartellaDestinazioneSingoliFile = "" Then
        NomeFile = Desktop & "\Modello_CU_2017.pdf"
    Else
        NomeFile = CartellaDestinazioneSingoliFile & "\" & NomeFile & ".pdf"

    End If
End If
PathNomeFile2 = NomeFile
' Loop on the full target path, but rebuild each candidate from PathNomeFile2, the base name, so
' suffixes never pile up: Modello_CU_2017.pdf is tried, then Modello_CU_2017- Copia(1).pdf, then
' (2), until a free name is found.
Do While File.Exists(NomeFile) ' se il nome file esiste, accodo il progressivo
    AppoggioNome = Path.GetFileName(PathNomeFile2)
    ' Replace drops every ".pdf" in the name, case-sensitively, not only the extension.
    AppoggioNome = Replace(AppoggioNome, ".pdf", "")
    NomeFile = Path.GetDirectoryName(PathNomeFile2) & "\" & AppoggioNome & "- Copia" & "(" & Progressivo & ")" & ".pdf"
    Progressivo = Progressivo + 1
Loop

FrmL.OrdinaLista()
' With no pages nothing is saved, and both forms stay open.
If FrmL.lstvLista.Items.Count = 0 Then MsgBox("Nessuna stampa creata", MsgBoxStyle.Information, "Controllo:") : Exit Sub

'**********************
Pagine = 0
PDFPrincipale = New PDFDocument4
PDFPrincipale.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")

' The first listed file becomes the base document and the rest are appended in list order, so the
' list must be sorted first.
PDFPrincipale.Open(FrmL.lstvLista.Items(0).Text)
For Progressivo = 1 To FrmL.lstvLista.Items.Count - 1
    PDFPrincipale.Append(FrmL.lstvLista.Items(Progressivo).Text)
    Thread.Sleep(1000)
    Pagine = Pagine + 1
    frmProg.Text = "Creazione file PDF in corso, attendere (2/2).... " & Pagine.ToString
    frmProg.Refresh()
Next

PDFPrincipale.SaveToFile(NomeFile, False)
FrmL.Close()
FrmL.Dispose()
frmProg.Close()
frmProg.Dispose()
' Single-file runs skip the confirmation message, and so does a file that was not saved.
If StampaSingola = False And File.Exists(NomeFile) Then
   MsgBox("Il file PDF è stato salvato nella cartella " & NomeFile & ".", MsgBoxStyle.Information, "Creazione file ultimata")
End If

'***********************
Exit Sub
Errore:

' Unless GestioneERRORE answers "N", execution resumes at the statement after the failing one, so
' later steps still run.
If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - StampaDefinitivamente", False) <> "N" Then
    Resume Next
End If

End Sub

Private Sub SalvaFile(ByVal FileP As PDFDocument4)

Dim NomeFileSalvataggio As String = ""
Dim Riga As New ListViewItem()
Dim Posizione As New ListViewItem.ListViewSubItem
'***********************
On Error GoTo Errore

'revisione_REVISIONE_1_2.18.12.14
NomeFileSalvataggio = Now
' The name keeps only the characters of Now left after removing date and time separators and
' spaces, plus "PDF00.pdf", so it depends on the current culture's date format.
NomeFileSalvataggio = Replace(NomeFileSalvataggio, "/", "")
NomeFileSalvataggio = Replace(NomeFileSalvataggio, "\", "")
NomeFileSalvataggio = Replace(NomeFileSalvataggio, ":", "")
NomeFileSalvataggio = Replace(NomeFileSalvataggio, ".", "")
NomeFileSalvataggio = Replace(NomeFileSalvataggio, ".", "")
NomeFileSalvataggio = Replace(NomeFileSalvataggio, " ", "")
NomeFileSalvataggio = Trim(NomeFileSalvataggio) & "PDF00.pdf"
NomeFileSalvataggio = StrTmp & "\" & NomeFileSalvataggio
If File.Exists(NomeFileSalvataggio) Then
   Kill(NomeFileSalvataggio)
End If
FileP.SaveToFile(NomeFileSalvataggio, False)
' A page that could not be saved is neither listed nor waited for.
If Not File.Exists(NomeFileSalvataggio) Then Exit Sub
Riga = New ListViewItem()
Riga.Text = NomeFileSalvataggio

Posizione = New ListViewItem.ListViewSubItem
' Sub-item holds the page's position, padded to three digits: the first page gets 000, the twelfth
' 011.
Posizione.Text = Format(FrmL.lstvLista.Items.Count, "000")
Riga.SubItems.Add(Posizione)
FrmL.lstvLista.Items.Add(Riga)

Do While Not File.Exists(NomeFileSalvataggio)
Loop
' The temporary name has one-second resolution, so this pause keeps the next page from getting the
' same name and deleting this file.
Thread.Sleep(1000)
Pagine = Pagine + 1
frmProg.Text = "Stampa in corso, attendere (1/2).... " & Pagine.ToString
frmProg.Refresh()

'***********************
Exit Sub
Errore:

If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - SalvaFile", False) <> "N" Then
    Resume Next
End If

End Sub

''' <summary>
''' Fills DatoS(Da) through DatoS(L) inclusive: with its own index in Prova mode, so every field
''' shows where it prints, otherwise with empty strings. Errors are swallowed, so an out-of-range L
''' leaves the entries before it already changed.
''' </summary>
Private Sub SvuotaCampi(ByVal DatoS() As String, ByVal Da As Short, ByVal L As Short)
  
Try
If Prova = True Then
    For jj As Short = Da To L
        DatoS(jj) = jj.ToString()
    Next
Else
    For jj As Short = Da To L
        DatoS(jj) = ""
    Next
End If
  

Catch ex As Exception

End Try

End Sub

Public Sub CreaFoglio1(ByVal Dato() As String, ByVal CFAZSPEZZATO() As String, ByVal RCFSPEZZATO() As String)
Dim PDFFoglio As New PDFDocument4
Dim N As Short
Dim nc As Integer
' Without a surname no page is created or saved.
If Len(Dato(4)) = 0 Then Exit Sub
' Se non si inserisce l'anno continua

'*********************
With PDFFoglio
    .SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
    .Open(PathModelli & "\1.pdf")
    
    ' A monospaced font keeps characters aligned with the template boxes at the fixed positions
    ' below.
    Dim FontNum As Integer = .AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
    .UseFont(FontNum, 8)
    nc = 337
    ' Elements 1 to 16 go into boxes 14 points apart, x from 337 to 547; element 0 is not printed.
    For N = 1 To 16
        .ShowTextAt(nc, 111, CFAZSPEZZATO(N))
        nc = nc + 14
    Next
    .ShowTextAt(180, 143, Dato(1))
    .ShowTextAt(355, 143, Dato(2)) ' DICH-PRESEN-MODELLO
    .ShowTextAt(485, 143, Dato(3)) ' FORNITURA-CORRETTIVO-INTEGRATIVO-COMUNICAZIONE FUTURA
    .ShowTextAt(121, 180, Dato(4)) ' 1.1 COGNOME 
    .ShowTextAt(121, 216, Dato(5)) ' 1.2 NOME
    .ShowTextAt(360, 216, Dato(6)) ' 1.3 Sesso M=1 F=2
    .ShowTextAt(121, 254, Dato(7)) ' 1.4 Data di nascita
    .ShowTextAt(249, 254, Dato(8)) ' 1.5 Comune (o stato estero) di nascita
    .ShowTextAt(121, 290, Dato(9)) ' 1.6 Codice fiscale
    
    ' *******CODICE FISCALE DEL DICHIARANTE O DEL RAPPRESENTANTE *******
    .ShowTextAt(339, 290, Dato(10)) ' 2.1 Codice fiscale
    
     
    '**************************************
    nc = 409 ' REVISIONE_REVISIONE_1_2.1.10.14
    '************************************
    
    For N = 1 To 11 'REVISIONE_REVISIONE_1_2.1.10.14
        ' Elements 1 to 11 are placed 14 points apart, x from 409 to 549.
        .ShowTextAt(nc, 290, RCFSPEZZATO(N))
        nc = nc + 14
    Next
    .ShowTextAt(121, 324, Dato(12)) ' 2.2 Carica dichiarante
    .ShowTextAt(358, 324, Dato(13)) ' 2.3 Codice fiscale societa'
    .ShowTextAt(135, 361, Dato(14)) ' 3.1 Numero moduli
    ' ********************************
    ' In questo caso abbiamo creato
    ' delle caselle di spunta nella
    ' compilazione anagrafica
    ' ********************************
    If Prova = True Then Dato(15) = "1" ' se prova attiva le caselle
    ' This runs after the Prova override, so an empty module count always leaves the box
    ' unchecked.
    If Len(Dato(14)) = 0 Then Dato(15) = "0" ' se non c'é numero moduli, no la spunta
    .ShowTextAt(260, 361, DaBooleanAX(Dato(15))) ' Firma contribuente
    .ShowTextAt(377, 361, FIRMA) ' Firma
    '                            ' 3.2 sottoscrizione per presa visione (massimo 3 firme)
    .ShowTextAt(222, 394, Dato(17)) ' 4.1 
    .ShowTextAt(550, 419, Dato(18)) ' 5.1 Codice fiscale
    .ShowTextAt(178, 445, Dato(19)) ' 5.2 CAF dipendente o autorizzato
    .ShowTextAt(200, 445, Dato(20)) ' 5.3 Numero CAF
    .ShowTextAt(230, 445, Dato(21)) ' 5.4 Data dell'impegno
    .ShowTextAt(377, 445, FIRMAINT) ' 5.5 Firma
End With
SalvaFile(PDFFoglio)
End Sub

Public Sub CreaFoglio2(ByVal Dato() As String, ByVal CFAZSPEZZATO() As String)

Dim PDFFoglio As New PDFDocument4
Dim N As Short
Dim nc As Integer
With PDFFoglio
    .SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
    .Open(PathModelli & "\2.pdf")
    
    Dim FontNum As Integer = .AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
    .UseFont(FontNum, 8)
    nc = 120
    For N = 1 To 16
        .ShowTextAt(nc, 158, CFAZSPEZZATO(N))
        nc = nc + 14
    Next
    .ShowTextAt(120, 193, Dato(1)) ' 1.1 Codice Fiscale
    .ShowTextAt(280, 193, Dato(2)) ' 1.2 CODICE FISCALE SOCIETA'
    .ShowTextAt(255, 266, Dato(3)) ' 2.1 numero di comunicazioni relative allo stesso socio
    .ShowTextAt(480, 266, Dato(4)) ' 2.2 Numero progressivo delle comunicazioni
    .ShowTextAt(294, 325, Dato(5)) ' 3.1 Numero moduli
    .ShowTextAt(488, 325, Dato(6)) ' 3.2 Firma del dichiarante 
    .ShowTextAt(120, 360, Dato(7)) ' 4.1 codice fiscale del professionista abilitato
    .ShowTextAt(281, 360, Dato(8)) ' 4.2 CONiscrizione all'Albo
    .ShowTextAt(363, 432, Dato(9)) ' 4.3 Luogo e data
End With
SalvaFile(PDFFoglio)
End Sub

Public Sub CreaFoglio3(ByVal Dato() As String)
Dim PDFFoglio As New PDFDocument4
With PDFFoglio
    .SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
    .Open(PathModelli & "\3.pdf")
    
    Dim FontNum As Integer = .AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
    .UseFont(FontNum, 8)
    .ShowTextAt(475, 73, Dato(0)) ' ANNO
    .ShowTextAt(127, 146, Dato(1)) ' Codice fiscale Sociali
    .ShowTextAt(270, 146, Dato(2)) ' Numeriri Identificativo
    .ShowTextAt(443, 146, Dato(3)) ' Numero comunicazioni presentate
    .ShowTextAt(127, 168, Dato(4)) ' Codice fiscale Socio
    .ShowTextAt(321, 168, Dato(5))
    .ShowTextAt(351, 168, Dato(6)) ' Nome/Denominazione
    .ShowTextAt(401, 168, Dato(7)) ' Forma Diriitto socio
    .ShowTextAt(127, 195, Dato(8)) ' 1.1 Codice fiscale
    .ShowTextAt(270, 195, Dato(9)) ' 1.4 Percentuale di possesso
    .ShowTextAt(478, 195, Dato(10)) ' 1.5 Giorni di possesso
    .ShowTextAt(526, 195, Dato(11)) ' 1.6 forma di possesso diritti
    .ShowTextAt(127, 218, Dato(12)) ' 1.1 Codice Fiscale
    .ShowTextAt(270, 218, Dato(13)) ' 1.4 Percentuale possesso
    .ShowTextAt(443, 218, Dato(14)) ' 1.5 giorni di possesso
    .ShowTextAt(127, 255, Dato(15))
    .ShowTextAt(152, 255, Dato(16))
    .ShowTextAt(172, 255, Dato(17))
    .ShowTextAt(192, 255, Dato(18))
    .ShowTextAt(235, 255, Dato(19))
    .ShowTextAt(365, 255, Dato(20))
    .ShowTextAt(445, 255, Dato(21))
    .ShowTextAt(488, 255, Dato(22))
    .ShowTextAt(532, 255, Dato(23))
    .ShowTextAt(127, 291, Dato(24))
    .ShowTextAt(479, 291, Dato(25))
    .ShowTextAt(530, 291, Dato(26))
    .ShowTextAt(127, 325, Dato(27))
    .ShowTextAt(442, 325, Dato(28))
    .ShowTextAt(478, 325, Dato(29))
    .ShowTextAt(530, 325, Dato(30))
    .ShowTextAt(127, 362, Dato(31))
    .ShowTextAt(127, 400, Dato(32))
    .ShowTextAt(268, 400, Dato(33))
    .ShowTextAt(127, 434, Dato(34))
    If Prova = True Then Dato(35) = "1" ' Se Prova = True Allora attiva le caselle di spunta
    ' An empty value prints as unchecked, the same as "0".
    If Len(Dato(35)) = 0 Then Dato(35) = "0" ' Se non é stata fatta alcuna spunta per la procedura di correzione della dichiarazione
    .ShowTextAt(482, 434, DaBooleanAX(Dato(35)))
    
    .ShowTextAt(530, 434, Dato(36))
    .ShowTextAt(132, 471, Dato(37))
    .ShowTextAt(157, 471, Dato(38))
    .ShowTextAt(175, 471, Dato(39))
    .ShowTextAt(228, 471, FIRMA)
End With
    SalvaFile(PDFFoglio)

End Sub

    
End Class
