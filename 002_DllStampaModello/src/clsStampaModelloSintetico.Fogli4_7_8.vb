' Fills three PDF form templates by writing strings at fixed page coordinates. Each Crea method
' builds its own PDFDocument4, opens a numbered template from the PathModelli folder, selects
' Lucida Console at size 8, draws its values and hands the document to SalvaFile. Values arrive in
' string arrays read from index 1 upward, and each fixed index maps to one box on the page.
' CreaFoglio4 also rewrites some entries in place before drawing them. The Prova flag forces
' checkbox and date entries to filled values so every such box prints. The methods share no state
' besides PathModelli, Prova and SalvaFile, and can be called in any order.
Option Strict Off
Option Explicit On

Imports PDFCreatorPilotLib
Imports ADODB
Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' Dato must reach index 920 and each DatoG array index 12, or an IndexOutOfRangeException is
    ''' raised. The array reference is passed by value, so the in-place rewrites below are visible
    ''' to the caller afterwards.
    ''' </summary>
    Public Sub CreaFoglio4(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String, ByVal DatoG1() As String, ByVal DatoG2() As String, ByVal DatoG3() As String, ByVal DatoG4() As String)
        'FOGLIO4
        Dim k As Short
        Dim PDFDOC As New PDFDocument4
        Dim IFont As Integer
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""


        'Apro il template
        PDFDOC.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")

        ' The license data is set before the template is opened, and the font is added and
        ' selected before any text is drawn.
        PDFDOC.Open(PathModelli & "\4.pdf", "")

        IFont = PDFDOC.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDFDOC.UseFont(IFont, 8)
        PDFDOC.ShowTextAt(128, 27, CF)
        ' The module number fills two boxes aligned to the right. For "12", "1" goes at x 544 and
        ' "2" at x 560. A single character goes only at x 560. Empty or longer values print
        ' nothing.
        If Len(MODULO) = 2 Then
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            PDFDOC.ShowTextAt(544, 27, Modulo1)
            PDFDOC.ShowTextAt(560, 27, Modulo2)
        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)
            PDFDOC.ShowTextAt(560, 27, Modulo1)
        End If

        PDFDOC.ShowTextAt(126, 76, Dato(1)) 'cod mec
        If Prova Then Dato(2) = "1"
        If Prova Then Dato(3) = "1"

        ' CBool("") throws, so empty flags become "0". That prints as False, while "1" prints as
        ' True. Any other non-numeric text besides "True" or "False" would still make CBool throw.
        If Len(Dato(2)) = 0 Then Dato(2) = "0"
        If Len(Dato(3)) = 0 Then Dato(3) = "0"

        PDFDOC.ShowTextAt(228, 76, DaBooleanAX(CBool(Dato(2)))) 'casella 1.2 soci
        PDFDOC.ShowTextAt(270, 76, DaBooleanAX(CBool(Dato(3)))) 'casella 1.3 adesione casaa 
        PDFDOC.ShowTextAt(303, 76, FormattaADestra(Dato(4), 13, 2)) '2.1 Quota associativa
        PDFDOC.ShowTextAt(404, 76, FormattaADestra(Dato(5), 13, 2)) '2.2 Spese di adesione
        PDFDOC.ShowTextAt(490, 76, FormattaADestra(Dato(6), 13, 2)) '2.3 Donazioni

        If Prova Then Dato(7) = "1"

        If Len(Dato(7)) = 0 Then Dato(7) = "0"
        PDFDOC.ShowTextAt(373, 112, DaBooleanAX(CBool(Dato(7)))) '2.4 congruppo

        ' Twelve single-character boxes spaced 14 points apart. k=1 draws at x 394 and k=12 at x
        ' 548.
        For k = 1 To 12
            PDFDOC.ShowTextAt((393 + 14 * k) - 13, 112, DatoG1(k))
        Next

        'quadro B
        '3.1
        'ALIQUOTE
        PDFDOC.ShowTextAt(126, 161, Dato(9)) 'cod fiscal azien1
        PDFDOC.ShowTextAt(248, 161, Dato(10)) 'percaz1
        PDFDOC.ShowTextAt(342, 161, Dato(11)) 'data1
        ' Zero values ("0", or "00" for the month) are blanked so those boxes stay empty instead
        ' of showing a zero.
        If Dato(12) = "0" Then Dato(12) = ""
        PDFDOC.ShowTextAt(405, 161, Dato(12)) 'trim1Ver
        If Dato(13) = "00" Then Dato(13) = ""
        PDFDOC.ShowTextAt(430, 161, Dato(13)) 'mes1Ver 
        If Dato(14) = "0" Then Dato(14) = ""
        PDFDOC.ShowTextAt(462, 161, Dato(14)) 'Num1Ver
        If Dato(15) = "0" Then Dato(15) = ""
        PDFDOC.ShowTextAt(470, 161, Dato(15)) 'NumMen1Ver
        If Dato(16) = "0" Then Dato(16) = ""
        PDFDOC.ShowTextAt(484, 161, Dato(16)) 'trim1VerD
        PDFDOC.ShowTextAt(521, 161, Dato(17)) 'anno1ver

        PDFDOC.ShowTextAt(126, 197, FormattaADestra(Dato(18), 11, 2)) 'cod fiscal azien2
        PDFDOC.ShowTextAt(223, 197, FormattaADestra(Dato(19), 11, 2)) 'percaz2
        PDFDOC.ShowTextAt(313, 197, FormattaADestra(Dato(20), 11, 2)) 'data2
        PDFDOC.ShowTextAt(402, 197, FormattaADestra(Dato(21), 11, 2)) 'Num2Ver
        PDFDOC.ShowTextAt(493, 197, FormattaADestra(Dato(22), 11, 2)) 'Num2VerD
        PDFDOC.ShowTextAt(126, 232, FormattaADestra(Dato(23), 11, 2)) 'cod fiscal azien3
        PDFDOC.ShowTextAt(223, 232, FormattaADestra(Dato(24), 11, 2)) 'percaz3
        PDFDOC.ShowTextAt(313, 232, FormattaADestra(Dato(25), 11, 2)) 'data3
        PDFDOC.ShowTextAt(402, 232, FormattaADestra(Dato(26), 11, 2)) 'Num3Ver
        PDFDOC.ShowTextAt(493, 232, FormattaADestra(Dato(27), 11, 2)) 'Num3VerD

        PDFDOC.ShowTextAt(126, 269, FormattaADestra(Dato(28), 11, 2)) 'cod fiscal azien4
        PDFDOC.ShowTextAt(223, 269, FormattaADestra(Dato(29), 11, 2)) 'percaz4
        PDFDOC.ShowTextAt(313, 269, FormattaADestra(Dato(30), 11, 2)) 'data4
        PDFDOC.ShowTextAt(402, 269, FormattaADestra(Dato(31), 11, 2)) 'Num4Ver
        PDFDOC.ShowTextAt(493, 269, FormattaADestra(Dato(32), 11, 2)) 'Num4VerD
        PDFDOC.ShowTextAt(126, 304, FormattaADestra(Dato(33), 11, 2)) 'cod fiscal azien5
        PDFDOC.ShowTextAt(223, 304, FormattaADestra(Dato(34), 11, 2)) 'percaz5
        If Prova Then Dato(35) = "1"
        If Len(Dato(35)) = 0 Then Dato(35) = "0" 
        PDFDOC.ShowTextAt(308, 304, DaBooleanAX(CBool(Dato(35)))) 'checkbox totfis rigo6
        ' The offset works out to 315 + 14k, so k=1 draws at x 329 and k=12 at x 483.
        For k = 1 To 12
            PDFDOC.ShowTextAt(((314 + 14 * k) + 14) - 13, 304, DatoG2(k))
        Next

        'quadro C
        'B
        PDFDOC.ShowTextAt(126, 340, Dato(37)) 'NumDaT
        ' The x position is 234 + 14k, from 248 at k=1 to 402 at k=12.
        For k = 1 To 12
            PDFDOC.ShowTextAt((247 + 14 * k) - 13, 340, DatoG3(k)) 'spese e piu' colonne
        Next
        PDFDOC.ShowTextAt(442, 340, Dato(39)) 'totspese
        PDFDOC.ShowTextAt(126, 374, FormattaADestra(Dato(40), 11, 2)) 'numaspabusivi
        'C
        PDFDOC.ShowTextAt(126, 413, FormattaADestra(Dato(41), 11, 2)) '1
        PDFDOC.ShowTextAt(248, 413, FormattaADestra(Dato(42), 11, 2)) '2
        PDFDOC.ShowTextAt(364, 413, FormattaADestra(Dato(43), 11, 2)) '3
        PDFDOC.ShowTextAt(478, 413, FormattaADestra(Dato(44), 11, 2)) '4
        'D
        If Prova Then Dato(45) = "1"
        If Len(Dato(45)) = 0 Then Dato(45) = "0"
        PDFDOC.ShowTextAt(129, 448, DaBooleanAX(CBool(Dato(45)))) 'icquadroD
        ' The x position is 136 + 14k, from 150 at k=1 to 304 at k=12, on the same row as the flag
        ' drawn at x 129.
        For k = 1 To 12
            PDFDOC.ShowTextAt((150 + 14 * k) - 14, 448, DatoG4(k))
        Next
        PDFDOC.ShowTextAt(340, 448, Dato(47)) 'totaledoiva
        PDFDOC.ShowTextAt(378, 448, Dato(48)) 'numb

        'quadro D
        '8.7
        PDFDOC.ShowTextAt(126, 485, Dato(49)) 'altre pr numconduttaD
        PDFDOC.ShowTextAt(248, 485, Dato(50)) 'altre pr numguidaD

        '8.8
        PDFDOC.ShowTextAt(126, 509, Dato(52)) 'altre pr codiceE
        PDFDOC.ShowTextAt(232, 509, Dato(53)) 'altre pr specieaziE
        PDFDOC.ShowTextAt(292, 509, FormattaADestra(Dato(54), 11, 2)) 'altre pr quotaaziE
        PDFDOC.ShowTextAt(391, 509, FormattaADestra(Dato(55), 11, 2)) 'altre pr proventiE
        PDFDOC.ShowTextAt(126, 532, FormattaADestra(Dato(56), 11, 2)) 'altre pr numastrF
        PDFDOC.ShowTextAt(232, 532, FormattaADestra(Dato(57), 11, 2)) 'altre pr premiF
        If Prova Then Dato(58) = "1"
        If Len(Dato(58)) = 0 Then Dato(58) = "0"
        PDFDOC.ShowTextAt(340, 532, DaBooleanAX(CBool(Dato(58)))) 'cbF
        PDFDOC.ShowTextAt(392, 532, FormattaADestra(Dato(59), 11, 2)) 'premioassF

        'quadro E
        '9.1
        PDFDOC.ShowTextAt(126, 580, Dato(71)) 'cognome DX
        '9.2
        If Dato(72) = "X" Then Dato(72) = "XXXXXXXXXXX"
        ' Each box takes one character. Mid returns "" past the end of the string, so a shorter
        ' value fills the leftmost boxes and leaves the rest blank.
        If Len(Dato(72)) > 0 Then 'se diverso da vuoto
            PDFDOC.ShowTextAt(164, 580, Mid(Dato(72), 1, 1))
            PDFDOC.ShowTextAt(175, 580, Mid(Dato(72), 2, 1))
            PDFDOC.ShowTextAt(193, 580, Mid(Dato(72), 3, 1))
            PDFDOC.ShowTextAt(209, 580, Mid(Dato(72), 4, 1))
            PDFDOC.ShowTextAt(222, 580, Mid(Dato(72), 5, 1))
            PDFDOC.ShowTextAt(237, 580, Mid(Dato(72), 6, 1))
            PDFDOC.ShowTextAt(251, 580, Mid(Dato(72), 7, 1))
            PDFDOC.ShowTextAt(265, 580, Mid(Dato(72), 8, 1))
            PDFDOC.ShowTextAt(278, 580, Mid(Dato(72), 9, 1))
            PDFDOC.ShowTextAt(294, 580, Mid(Dato(72), 10, 1))
            PDFDOC.ShowTextAt(307, 580, Mid(Dato(72), 11, 1))
        End If

        ' Slashes are stripped first, so "12/25" becomes "1225" and passes the length-4 test
        ' below. The Prova override comes after the strip so that its "X" is matched as is.
        Dato(73) = Replace(Dato(73), "/", "")
        Dato(74) = Replace(Dato(74), "/", "")

        If Prova Then Dato(73) = "X"
        If Prova Then Dato(74) = "X"

        '9.3 PA
        If Dato(73) = "X" Then
            PDFDOC.ShowTextAt(341, 580, "XX")
            PDFDOC.ShowTextAt(361, 580, "XX")
        ElseIf Len(Dato(73)) = 4 Then
            PDFDOC.ShowTextAt(341, 580, Mid(Dato(73), 1, 2))
            PDFDOC.ShowTextAt(361, 580, Mid(Dato(73), 3, 2))
        End If
        '9.4 PP
        If Dato(74) = "X" Then
            PDFDOC.ShowTextAt(412, 580, "XX")
            PDFDOC.ShowTextAt(432, 580, "XX")
        ElseIf Len(Dato(74)) = 4 Then
            PDFDOC.ShowTextAt(412, 580, Mid(Dato(74), 1, 2))
            PDFDOC.ShowTextAt(432, 580, Mid(Dato(74), 3, 2))
        End If

        PDFDOC.ShowTextAt(480, 580, Dato(75)) 'numaggdengag
        If Prova Then Dato(76) = "1"
        If Len(Dato(76)) = 0 Then Dato(76) = "0"
        PDFDOC.ShowTextAt(548, 580, DaBooleanAX(CBool(Dato(76)))) '9.5 correnti


        'relativo a sportCtrl 
        PDFDOC.ShowTextAt(126, 640, FormattaADestra(Dato(801), 11, 2))
        PDFDOC.ShowTextAt(214, 640, FormattaADestra(Dato(802), 11, 2))
        PDFDOC.ShowTextAt(300, 640, FormattaADestra(Dato(803), 11, 2))
        PDFDOC.ShowTextAt(386, 640, FormattaADestra(Dato(804), 11, 2))
        PDFDOC.ShowTextAt(482, 640, FormattaADestra(Dato(805), 11, 2))


        PDFDOC.ShowTextAt(126, 666, FormattaADestra(Dato(806), 11, 2))
        PDFDOC.ShowTextAt(214, 666, FormattaADestra(Dato(807), 11, 2))
        PDFDOC.ShowTextAt(300, 666, FormattaADestra(Dato(808), 11, 2))
        PDFDOC.ShowTextAt(386, 666, FormattaADestra(Dato(809), 11, 2))
        PDFDOC.ShowTextAt(482, 666, FormattaADestra(Dato(810), 11, 2))

        PDFDOC.ShowTextAt(126, 688, FormattaADestra(Dato(811), 11, 2))
        PDFDOC.ShowTextAt(214, 688, FormattaADestra(Dato(812), 11, 2))
        PDFDOC.ShowTextAt(300, 688, FormattaADestra(Dato(813), 11, 2))
        ' The fourth box of this row reads index 920, not 814.
        PDFDOC.ShowTextAt(386, 688, FormattaADestra(Dato(920), 11, 2))


        ' SalvaFile receives the filled document. Nothing is saved if any earlier step throws.
        SalvaFile(PDFDOC)

    End Sub

    ''' <summary>
    ''' Only Dato(1) and Dato(12) through Dato(20) are read, so Dato must reach at least index 20.
    ''' </summary>
    Public Sub CreaFoglio7(ByVal Dato() As String)

        Dim PDFDoc As New PDFDocument4
        Dim IFont As Integer = 0

        ' An empty first entry skips the sheet entirely. No template is opened and nothing is
        ' passed to SalvaFile.
        If Len(Dato(1)) = 0 Then Exit Sub

        PDFDoc.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")

        PDFDoc.Open(PathModelli & "\7.pdf", "")
        IFont = PDFDoc.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDFDoc.UseFont(IFont, 8)

        ' The value at index 12 goes in the second box, and the holder's tax code, town and
        ' province share the row at y 280.
        PDFDoc.ShowTextAt(108, 158, Dato(1)) 'cod mec
        PDFDoc.ShowTextAt(108, 230, Dato(12)) 'progressivo


        PDFDoc.ShowTextAt(108, 280, Dato(13)) 'codice fisc tit
        PDFDoc.ShowTextAt(320, 280, Dato(14)) 'comune t
        PDFDoc.ShowTextAt(542, 280, Dato(15)) 'provlT

        PDFDoc.ShowTextAt(108, 330, Dato(16)) 'codice fisc partico
        PDFDoc.ShowTextAt(151, 330, Dato(17)) 'cognome parentico
        PDFDoc.ShowTextAt(180, 330, Dato(18)) 'nome parentico
        PDFDoc.ShowTextAt(223, 330, Dato(19)) 'data nascita parent
        ' Index 20 is drawn at the right end of the same row as indexes 16 to 19.
        PDFDoc.ShowTextAt(519, 330, Dato(20)) 'codice fisc partico

        SalvaFile(PDFDoc)

    End Sub

    ''' <summary>
    ''' CFSPEZZATO holds one character per element at indexes 1 to 16, so the array must reach index
    ''' 16.
    ''' </summary>
    Public Sub CreaFoglio8(ByVal CFSPEZZATO() As String)

        Dim PDFDoc As New PDFDocument4
        Dim IFont As Integer = 0
        Dim k As Integer, Z As Short

        PDFDoc.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        PDFDoc.Open(PathModelli & "\8.pdf", "")

        IFont = PDFDoc.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDFDoc.UseFont(IFont, 8)

        'codice fis lungo 16
        Z = 92
        ' Each character gets its own box. Z starts at 92 and advances 14 points per character, so
        ' the sixteenth lands at x 302.
        For k = 1 To 16
            PDFDoc.ShowTextAt(Z, 31, CFSPEZZATO(k))
            Z = Z + 14
        Next k

        ' This sheet is saved the same way as the other two, through SalvaFile.
        SalvaFile(PDFDoc)

    End Sub

End Class
