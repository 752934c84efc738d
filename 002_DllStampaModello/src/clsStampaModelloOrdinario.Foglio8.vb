Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports PDFCreatorPilotLib
Imports System.Windows.Forms
Imports ADODB

Partial Public Class clsStampaModelloOrdinario

    ''' <summary>
    ''' Dato must hold indexes up to 76 and each DatoG array up to 12. Index 0 is never read.
    ''' Changes made to Dato elements here are visible to the caller, because the array is passed by
    ''' reference.
    ''' </summary>
    Public Sub CreaFoglio8(
Dato() As String,
PROGRESSIVO As String,
MODULO As String,
CF As String,
DatoG1() As String,
DatoG2() As String,
DatoG3() As String,
DatoG4() As String)

        ' Doc is local to this call: it is created, opened on the template, filled and handed to
        ' SalvaFile, so no text from an earlier sheet carries over.
        Dim Doc As PDFCreatorPilotLib.PDFDocument4
        Dim MyFontId As Integer, i As Short

        Dim Modulo1 As String, Modulo2 As String

        Modulo1 = ""
        Modulo2 = ""

        Doc = New PDFDocument4
        Doc.SetLicenseData("<LICENSE_NAME>", "<LICENSE_KEY>")

        ' Open loads the blank 8.pdf from PathModelli and must come before AddFont and every
        ' ShowTextAt, since all text is drawn onto that template page.
        Doc.Open(PathModelli & "\8.pdf", "")
        MyFontId = Doc.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        ' Size 8 is set once and stays in force for every ShowTextAt below, so a size change here
        ' would affect every field on the sheet.
        Doc.UseFont(MyFontId, 8)

        Doc.ShowTextAt(128, 27, CF)
        ' A two-character module is split across two boxes. A single character goes in the
        ' right-hand box. Any other length prints nothing.
        If Len(MODULO) = 2 Then
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)

            Doc.ShowTextAt(544, 27, Modulo1)
            Doc.ShowTextAt(560, 27, Modulo2)

        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)

            Doc.ShowTextAt(560, 27, Modulo1)
        End If

        'DATI PRIMA PAGINA
        Doc.ShowTextAt(126, 76, Dato(1))

        ' Test mode forces every check box on. An empty value becomes "0" so DaBooleanAX never
        ' receives an empty string.
        If Prova Then Dato(2) = "1"
        ' Test mode is applied before the empty check, so the forced "1" is never replaced. Any
        ' non-empty caller value passes to DaBooleanAX unchanged.
        If Prova Then Dato(3) = "1"
        If Len(Dato(2)) = 0 Then Dato(2) = "0"
        If Len(Dato(3)) = 0 Then Dato(3) = "0"
        Doc.ShowTextAt(228, 76, DaBooleanAX(Dato(2)))
        Doc.ShowTextAt(270, 76, DaBooleanAX(Dato(3)))

        ' These three amounts use width 13 in FormattaADestra, wider than the 11 used by the
        ' amount rows further down.
        Doc.ShowTextAt(303, 76, FormattaADestra(Dato(4), 13, 2))
        Doc.ShowTextAt(404, 76, FormattaADestra(Dato(5), 13, 2))
        Doc.ShowTextAt(490, 76, FormattaADestra(Dato(6), 13, 2))

        If Prova Then Dato(7) = "1"
        If Len(Dato(7)) = 0 Then Dato(7) = "0"
        Doc.ShowTextAt(373, 112, DaBooleanAX(Dato(7)))

        ' AppoggioY is passed as the x argument of ShowTextAt, so each loop below walks a row of
        ' boxes left to right at a fixed y.
        Dim AppoggioY As Short
        AppoggioY = 394
        ' Twelve boxes 14 points apart, from 394 to 548 (394 + 11 × 14).
        For i = 1 To 12
            ' Index 0 of DatoG1 is skipped. An array with fewer than 13 elements throws
            ' IndexOutOfRangeException here.
            Doc.ShowTextAt(AppoggioY, 112, DatoG1(i))
            AppoggioY = AppoggioY + 14
        Next

        Dim AppoggioY2 As Short
        ' AppoggioY2 holds the y of the current row. It is reassigned for the rows at 161, 197,
        ' 269 and 580, while the rows at 232 and 304 use literal values.
        AppoggioY2 = 161

        ' Dato(8) is not read. This row starts at index 9.
        Doc.ShowTextAt(126, AppoggioY2, Dato(9))
        Doc.ShowTextAt(248, AppoggioY2, Dato(10))

        Doc.ShowTextAt(342, AppoggioY2, Dato(11))
        ' Zero placeholders ("0", or "00" for Dato(13)) are blanked so the box stays empty.
        If Dato(12) = "0" Then Dato(12) = ""
        Doc.ShowTextAt(405, AppoggioY2, Dato(12))
        ' Only "00" is blanked for Dato(13), so a single "0" in this box still prints, unlike the
        ' neighbouring boxes.
        If Dato(13) = "00" Then Dato(13) = ""
        Doc.ShowTextAt(430, AppoggioY2, Dato(13))
        If Dato(14) = "0" Then Dato(14) = ""
        ' Dato(14), Dato(15) and Dato(16) start only 8 and 14 points apart, so longer values can
        ' overlap the next box.
        Doc.ShowTextAt(462, AppoggioY2, Dato(14))
        If Dato(15) = "0" Then Dato(15) = ""
        Doc.ShowTextAt(470, AppoggioY2, Dato(15))
        If Dato(16) = "0" Then Dato(16) = ""
        Doc.ShowTextAt(484, AppoggioY2, Dato(16))

        Doc.ShowTextAt(521, AppoggioY2, Dato(17))

        AppoggioY2 = 197
        ' The amount rows at y 197, 232 and 269 share the x columns 126, 223, 313, 402 and 493, so
        ' their boxes line up vertically.
        Doc.ShowTextAt(126, AppoggioY2, FormattaADestra(Dato(18), 11, 2))
        Doc.ShowTextAt(223, AppoggioY2, FormattaADestra(Dato(19), 11, 2))
        Doc.ShowTextAt(313, AppoggioY2, FormattaADestra(Dato(20), 11, 2))
        Doc.ShowTextAt(402, AppoggioY2, FormattaADestra(Dato(21), 11, 2))
        Doc.ShowTextAt(493, AppoggioY2, FormattaADestra(Dato(22), 11, 2))

        Doc.ShowTextAt(126, 232, FormattaADestra(Dato(23), 11, 2))
        Doc.ShowTextAt(223, 232, FormattaADestra(Dato(24), 11, 2))
        Doc.ShowTextAt(313, 232, FormattaADestra(Dato(25), 11, 2))
        Doc.ShowTextAt(402, 232, FormattaADestra(Dato(26), 11, 2))
        Doc.ShowTextAt(493, 232, FormattaADestra(Dato(27), 11, 2))

        AppoggioY2 = 269
        Doc.ShowTextAt(126, AppoggioY2, FormattaADestra(Dato(28), 11, 2))
        Doc.ShowTextAt(223, AppoggioY2, FormattaADestra(Dato(29), 11, 2))
        Doc.ShowTextAt(313, AppoggioY2, FormattaADestra(Dato(30), 11, 2))
        Doc.ShowTextAt(402, AppoggioY2, FormattaADestra(Dato(31), 11, 2))
        Doc.ShowTextAt(493, AppoggioY2, FormattaADestra(Dato(32), 11, 2))

        Doc.ShowTextAt(126, 304, FormattaADestra(Dato(33), 11, 2))
        Doc.ShowTextAt(223, 304, FormattaADestra(Dato(34), 11, 2))

        If Prova Then Dato(35) = "1"
        If Len(Dato(35)) = 0 Then Dato(35) = "0"
        Doc.ShowTextAt(308, 304, DaBooleanAX(Dato(35)))

        ' The x counter is reset to 329 for the DatoG2 row, which runs from 329 to 483 at y 304,
        ' just right of the Dato(35) check box at 308.
        AppoggioY = 329
        For i = 1 To 12
            Doc.ShowTextAt(AppoggioY, 304, DatoG2(i))
            AppoggioY = AppoggioY + 14
        Next

        ' Dato(36) is not read.
        Doc.ShowTextAt(126, 340, Dato(37))

        ' DatoG3 fills x 248 to 402 at y 340, between Dato(37) at 126 and Dato(39) at 442.
        ' Dato(38) is not read.
        AppoggioY = 248
        For i = 1 To 12
            Doc.ShowTextAt(AppoggioY, 340, DatoG3(i))
            AppoggioY = AppoggioY + 14
        Next

        Doc.ShowTextAt(442, 340, Dato(39))

        Doc.ShowTextAt(126, 374, FormattaADestra(Dato(40), 11, 2))
        Doc.ShowTextAt(126, 413, FormattaADestra(Dato(41), 11, 2))
        Doc.ShowTextAt(248, 413, FormattaADestra(Dato(42), 11, 2))
        Doc.ShowTextAt(364, 413, FormattaADestra(Dato(43), 11, 2))
        Doc.ShowTextAt(478, 413, FormattaADestra(Dato(44), 11, 2))
        If Prova Then Dato(45) = "1"
        If Len(Dato(45)) = 0 Then Dato(45) = "0"
        Doc.ShowTextAt(129, 448, DaBooleanAX(Dato(45)))

        ' DatoG4 fills x 150 to 304 at y 448, after the Dato(45) check box at 129 and before
        ' Dato(47) at 340. Dato(46) is not read.
        AppoggioY = 150
        For i = 1 To 12
            Doc.ShowTextAt(AppoggioY, 448, DatoG4(i))
            AppoggioY = AppoggioY + 14
        Next

        Doc.ShowTextAt(340, 448, Dato(47))
        Doc.ShowTextAt(378, 448, Dato(48))

        Doc.ShowTextAt(126, 485, Dato(49))
        Doc.ShowTextAt(248, 485, Dato(50))

        ' Dato(51) is not read. The row goes straight from Dato(50) to Dato(52).
        Doc.ShowTextAt(126, 509, Dato(52))

        Doc.ShowTextAt(232, 509, Dato(53))
        Doc.ShowTextAt(292, 509, FormattaADestra(Dato(54), 11, 2))
        Doc.ShowTextAt(391, 509, FormattaADestra(Dato(55), 11, 2))


        Doc.ShowTextAt(126, 532, FormattaADestra(Dato(56), 11, 2))
        Doc.ShowTextAt(232, 532, FormattaADestra(Dato(57), 11, 2))
        If Prova Then Dato(58) = "1"
        If Len(Dato(58)) = 0 Then Dato(58) = "0"
        Doc.ShowTextAt(340, 532, DaBooleanAX(Dato(58)))
        Doc.ShowTextAt(392, 532, FormattaADestra(Dato(59), 11, 2))

        'RIQUADRO TOTALE
        AppoggioY2 = 580

        ' Indexes 60 to 70 are not read. The total box starts at Dato(71).
        Doc.ShowTextAt(126, AppoggioY2, Dato(71))
        ' A single "X" is widened to eleven so every digit box is marked. Otherwise each character
        ' goes to its own box. Mid returns "" past the end, so a short value leaves the trailing
        ' boxes empty.
        If Dato(72) = "X" Then Dato(72) = "XXXXXXXXXXX"
        ' The box positions step by uneven amounts, from 11 to 18 points, and characters past the
        ' eleventh are dropped. Example: "12345" fills the boxes from 164 to 222 and leaves the
        ' six boxes from 237 on empty.
        If Len(Dato(72)) > 0 Then
            Doc.ShowTextAt(164, AppoggioY2, Mid(Dato(72), 1, 1))
            Doc.ShowTextAt(175, AppoggioY2, Mid(Dato(72), 2, 1))
            Doc.ShowTextAt(193, AppoggioY2, Mid(Dato(72), 3, 1))
            Doc.ShowTextAt(209, AppoggioY2, Mid(Dato(72), 4, 1))
            Doc.ShowTextAt(222, AppoggioY2, Mid(Dato(72), 5, 1))
            Doc.ShowTextAt(237, AppoggioY2, Mid(Dato(72), 6, 1))
            Doc.ShowTextAt(251, AppoggioY2, Mid(Dato(72), 7, 1))
            Doc.ShowTextAt(265, AppoggioY2, Mid(Dato(72), 8, 1))
            Doc.ShowTextAt(278, AppoggioY2, Mid(Dato(72), 9, 1))
            Doc.ShowTextAt(294, AppoggioY2, Mid(Dato(72), 10, 1))
            Doc.ShowTextAt(307, AppoggioY2, Mid(Dato(72), 11, 1))
        End If

        'DATI 
        Dato(73) = Replace(Dato(73), "/", "")
        ' Removing slashes turns "12/34" into "1234", which the four-character test below splits
        ' into "12" and "34". "1/34" becomes "134", has length 3 and prints nothing.
        Dato(74) = Replace(Dato(74), "/", "")

        ' Test mode is applied after slash removal, so both date pairs always print "XX".
        If Prova Then
            Dato(73) = "X"
            Dato(74) = "X"
        End If

        ' The "X" test comes before the length test, because "X" has length one and would
        ' otherwise print nothing.
        If Dato(73) = "X" Then
            Doc.ShowTextAt(341, AppoggioY2, "XX")
            Doc.ShowTextAt(361, AppoggioY2, "XX")
        ElseIf Len(Dato(73)) = 4 Then
            Doc.ShowTextAt(341, AppoggioY2, Mid(Dato(73), 1, 2))
            Doc.ShowTextAt(361, AppoggioY2, Mid(Dato(73), 3, 2))
        End If

        If Dato(74) = "X" Then
            Doc.ShowTextAt(412, AppoggioY2, "XX")
            Doc.ShowTextAt(432, AppoggioY2, "XX")
        ElseIf Len(Dato(74)) = 4 Then
            Doc.ShowTextAt(412, AppoggioY2, Mid(Dato(74), 1, 2))
            Doc.ShowTextAt(432, AppoggioY2, Mid(Dato(74), 3, 2))
        End If
        Doc.ShowTextAt(480, AppoggioY2, Dato(75))

        If Prova Then Dato(76) = "1"
        If Len(Dato(76)) = 0 Then Dato(76) = "0"
        ' DaBooleanAX receives "0" or "1" in test mode, or whatever non-empty value the caller
        ' supplied.
        Doc.ShowTextAt(548, AppoggioY2, DaBooleanAX(Dato(76)))
        ' Saving comes last, so every value is placed on the page before it is written.
        SalvaFile(Doc)
    End Sub

End Class
