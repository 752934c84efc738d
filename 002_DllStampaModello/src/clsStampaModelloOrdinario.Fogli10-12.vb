' Fills three pages of a printed form by writing strings from the caller's array Dato at fixed
' coordinates on PDF templates taken from PathModelli. CreaFoglio10, CreaFoglio11 and FoglioH each
' follow the same steps: open a template, select Lucida Console at size 8, write CF and the one-
' or two-character MODULO in the header, then fill rows by setting Offset as the row's vertical
' coordinate. CreaFoglio10 and CreaFoglio11 hand the document to SalvaFile. CreaFoglio12 gets its
' page from FoglioH, which returns the document without saving it. When Prova is set, some flag
' and range entries of Dato are overwritten with test values before they are printed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB


Partial Public Class clsStampaModelloOrdinario


    ''' <summary>
    ''' Reads only indices 894 to 916 of Dato, so the array must have at least 917 entries or the
    ''' first out-of-range index throws. Changes made to Dato entries here, including the Prova
    ''' overrides and the "0" defaults, are visible to the caller, because ByVal copies only the
    ''' array reference.
    ''' </summary>
    Public Sub CreaFoglio10(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim oPDF As PDFCreatorPilotLib.PDFDocument4 = New PDFCreatorPilotLib.PDFDocument4Class()
        Dim FontId As Integer
        Dim k As Short = 0
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""
        Dim Offset As Integer = 0

        oPDF.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        oPDF.Open(PathModelli & "\10.pdf", "")

        'Apro il Font
        FontId = oPDF.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        ' The font and size set here apply to every later ShowTextAt call on this document. Lucida
        ' Console is monospaced, so strings of the same length take the same width in each box.
        oPDF.UseFont(FontId, 8)

        'Scrivo il CF Azienda
        oPDF.ShowTextAt(128, 27, CF)

        ' A two-character MODULO such as "07" puts "0" at x 544 and "7" at x 560. A one-character
        ' value such as "7" goes only in the right-hand box at 560, so it lines up with the last
        ' digit of a two-character value. An empty MODULO, or one longer than two characters,
        ' prints nothing in the header.
        If Len(MODULO) = 2 Then
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            oPDF.ShowTextAt(544, 27, Modulo1)
            oPDF.ShowTextAt(560, 27, Modulo2)
        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)
            oPDF.ShowTextAt(560, 27, Modulo1)
        End If

        Offset = 87

        oPDF.ShowTextAt(137, Offset, FormattaADestra(Dato(894), 23, 2))
        ' An empty flag becomes "0", so CBool gives False. "1" gives True. Any text that is
        ' neither numeric nor "True" or "False" makes CBool throw InvalidCastException, and the
        ' page is not saved.
        If Prova Then Dato(895) = "1"
        If Len(Dato(895)) = 0 Then Dato(895) = "0"
        oPDF.ShowTextAt(275, Offset, DaBooleanAX(CBool(Dato(895))))
        If Prova Then Dato(896) = "XX-XX"
        ' Splits Dato(896) at its first hyphen. "12-34" gives k = 3: "12" is printed at x 311, and
        ' Mid from position 4 (up to 255 characters), trimmed, prints "34" at x 333. A value of
        ' exactly "-" prints nothing. With no hyphen, k = 0, so the left box is skipped and,
        ' because 0 < Len, the whole string goes in the right box. "12-" gives k = Len, so the
        ' right box is skipped. An empty string makes k = 0 and Len = 0, so nothing is printed.
        If Dato(896) <> "-" Then
            k = InStr(1, Dato(896), "-")
            If k > 0 Then
                oPDF.ShowTextAt(311, Offset, Mid(Dato(896), 1, k - 1))
            End If
            If k < Len(Dato(896)) Then
                oPDF.ShowTextAt(333, Offset, Trim(Mid(Dato(896), k + 1, 255)))
            End If
        End If
        If Prova Then Dato(897) = "XX-XX"
        ' Dato(897) follows the same split rules as Dato(896), using the boxes at x 372 and 399.
        If Dato(897) <> "-" Then
            k = InStr(1, Dato(897), "-")
            If k > 0 Then
                oPDF.ShowTextAt(372, Offset, Mid(Dato(897), 1, k - 1))
            End If
            If k < Len(Dato(897)) Then
                oPDF.ShowTextAt(399, Offset, Trim(Mid(Dato(897), k + 1, 255)))
            End If
        End If
        ' Unlike the five-column rows below, which use width 11, this box and the first box on the
        ' row are given wider second arguments (20 and 23).
        oPDF.ShowTextAt(445, Offset, FormattaADestra(Dato(898), 20, 2))


        ' Two rows at Offset 125 and 161 share the same five x positions. Dato(899) to (903) fill
        ' the first row and Dato(904) to (908) the second, left to right.
        Offset = 125

        oPDF.ShowTextAt(137, Offset, FormattaADestra(Dato(899), 11, 2))
        oPDF.ShowTextAt(223, Offset, FormattaADestra(Dato(900), 11, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(901), 11, 2))
        oPDF.ShowTextAt(397, Offset, FormattaADestra(Dato(902), 11, 2))
        oPDF.ShowTextAt(482, Offset, FormattaADestra(Dato(903), 11, 2))

        Offset = 161

        oPDF.ShowTextAt(137, Offset, FormattaADestra(Dato(904), 11, 2))
        oPDF.ShowTextAt(223, Offset, FormattaADestra(Dato(905), 11, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(906), 11, 2))
        oPDF.ShowTextAt(397, Offset, FormattaADestra(Dato(907), 11, 2))
        oPDF.ShowTextAt(482, Offset, FormattaADestra(Dato(908), 11, 2))

        Offset = 196

        oPDF.ShowTextAt(137, Offset, FormattaADestra(Dato(909), 11, 2))
        oPDF.ShowTextAt(230, Offset, FormattaADestra(Dato(910), 11, 2))
        oPDF.ShowTextAt(338, Offset, FormattaADestra(Dato(911), 11, 2))

        Offset = 243

        oPDF.ShowTextAt(137, Offset, FormattaADestra(Dato(914), 20, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(915), 20, 2))
        oPDF.ShowTextAt(475, Offset, FormattaADestra(Dato(916), 13, 2))
        oPDF.ShowTextAt(137, 280, FormattaADestra(Dato(916), 13, 2))

        ' The document is filled but not saved or closed here. Whatever SalvaFile does with it is
        ' the last step for this page.
        SalvaFile(oPDF)
    End Sub


    ''' <summary>
    ''' Reads Dato(1) to Dato(47) and prints them as given, with no formatting. Dato(0) is not read,
    ''' and the array must have at least 48 entries.
    ''' </summary>
    Public Sub CreaFoglio11(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim oPDF As PDFCreatorPilotLib.PDFDocument4 = New PDFCreatorPilotLib.PDFDocument4Class()
        Dim FontId As Integer
        Dim k As Short = 0
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""
        Dim Offset As Integer = 0

        oPDF.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        oPDF.Open(PathModelli & "\11.pdf", "")

        'Apro il Font
        FontId = oPDF.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        oPDF.UseFont(FontId, 8)

        'Scrivo il CF Azienda
        oPDF.ShowTextAt(128, 27, CF)

        If Len(MODULO) = 2 Then
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            oPDF.ShowTextAt(544, 27, Modulo1)
            oPDF.ShowTextAt(560, 27, Modulo2)
        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)
            oPDF.ShowTextAt(560, 27, Modulo1)
        End If

        ' The first row has 19 boxes, starting at x 154 and spaced about 21 to 23 points apart.
        ' The row at Offset 88 adds a box at x 130 before them, so index n on the first row sits
        ' above index n + 20 on the second. For example, Dato(1) at 154 is above Dato(21).
        Offset = 64

        oPDF.ShowTextAt(154, Offset, Dato(1))
        oPDF.ShowTextAt(176, Offset, Dato(2))
        oPDF.ShowTextAt(199, Offset, Dato(3))
        oPDF.ShowTextAt(221, Offset, Dato(4))
        oPDF.ShowTextAt(243, Offset, Dato(5))
        oPDF.ShowTextAt(263, Offset, Dato(6))
        oPDF.ShowTextAt(285, Offset, Dato(7))
        oPDF.ShowTextAt(307, Offset, Dato(8))
        oPDF.ShowTextAt(327, Offset, Dato(9))
        oPDF.ShowTextAt(349, Offset, Dato(10))
        oPDF.ShowTextAt(373, Offset, Dato(11))
        oPDF.ShowTextAt(394, Offset, Dato(12))
        oPDF.ShowTextAt(415, Offset, Dato(13))
        oPDF.ShowTextAt(438, Offset, Dato(14))
        oPDF.ShowTextAt(458, Offset, Dato(15))
        oPDF.ShowTextAt(481, Offset, Dato(16))
        oPDF.ShowTextAt(501, Offset, Dato(17))
        oPDF.ShowTextAt(523, Offset, Dato(18))
        oPDF.ShowTextAt(544, Offset, Dato(19))

        Offset = 88

        oPDF.ShowTextAt(130, Offset, Dato(20))
        oPDF.ShowTextAt(154, Offset, Dato(21))
        oPDF.ShowTextAt(176, Offset, Dato(22))
        oPDF.ShowTextAt(199, Offset, Dato(23))
        oPDF.ShowTextAt(221, Offset, Dato(24))
        oPDF.ShowTextAt(243, Offset, Dato(25))
        oPDF.ShowTextAt(263, Offset, Dato(26))
        oPDF.ShowTextAt(285, Offset, Dato(27))
        oPDF.ShowTextAt(307, Offset, Dato(28))
        oPDF.ShowTextAt(327, Offset, Dato(29))
        oPDF.ShowTextAt(349, Offset, Dato(30))
        oPDF.ShowTextAt(373, Offset, Dato(31))
        oPDF.ShowTextAt(394, Offset, Dato(32))
        oPDF.ShowTextAt(415, Offset, Dato(33))
        oPDF.ShowTextAt(438, Offset, Dato(34))
        oPDF.ShowTextAt(458, Offset, Dato(35))
        oPDF.ShowTextAt(481, Offset, Dato(36))
        oPDF.ShowTextAt(501, Offset, Dato(37))
        oPDF.ShowTextAt(523, Offset, Dato(38))
        oPDF.ShowTextAt(544, Offset, Dato(39))

        ' The third row holds only Dato(40) to (47). From the fourth box on, its x positions are
        ' one point left of the rows above (198 against 199).
        Offset = 109

        oPDF.ShowTextAt(130, Offset, Dato(40))
        oPDF.ShowTextAt(154, Offset, Dato(41))
        oPDF.ShowTextAt(176, Offset, Dato(42))
        oPDF.ShowTextAt(198, Offset, Dato(43))
        oPDF.ShowTextAt(220, Offset, Dato(44))
        oPDF.ShowTextAt(242, Offset, Dato(45))
        oPDF.ShowTextAt(262, Offset, Dato(46))
        oPDF.ShowTextAt(284, Offset, Dato(47))

        SalvaFile(oPDF)
    End Sub


    ''' <summary>
    ''' PROGRESSIVO is accepted but not passed on. The page comes entirely from FoglioH using
    ''' template 12.pdf, and saving it is left to SalvaFile.
    ''' </summary>
    Public Sub CreaFoglio12(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        SalvaFile(FoglioH(PathModelli & "\12.pdf", Dato, MODULO, CF))
    End Sub

    ''' <summary>
    ''' Sheet 12 written on the template Modello; the short form's sheet 6 has the same layout.
    ''' </summary>
    Friend Shared Function FoglioH(ByVal Modello As String, ByVal Dato() As String, ByVal MODULO As String, ByVal CF As String) As PDFCreatorPilotLib.PDFDocument4
        ' Because FoglioH is Shared, it can be called without an instance, and the Prova,
        ' DaBooleanAX and FormattaADestra it uses are reached without one as well. It returns the
        ' filled but unsaved document, so each caller chooses how to save it.
        Dim oPDF As PDFCreatorPilotLib.PDFDocument4 = New PDFCreatorPilotLib.PDFDocument4Class()
        Dim FontId As Integer
        Dim k As Short = 0
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""
        Dim Offset As Integer = 0

        oPDF.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        oPDF.Open(Modello, "")

        'Apro il Font
        FontId = oPDF.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        oPDF.UseFont(FontId, 8)

        'Scrivo il CF Azienda
        oPDF.ShowTextAt(128, 27, CF)

        If Len(MODULO) = 2 Then
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            oPDF.ShowTextAt(544, 27, Modulo1)
            oPDF.ShowTextAt(560, 27, Modulo2)
        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)
            oPDF.ShowTextAt(560, 27, Modulo1)
        End If

        Offset = 111

        ' This row holds a single unformatted value, Dato(1), at x 131. Most later rows use the
        ' three amount columns at x 168, 312 and 466.
        oPDF.ShowTextAt(131, Offset, Dato(1))

        Offset = 146

        oPDF.ShowTextAt(168, Offset, Dato(2))
        If Prova Then Dato(3) = "1"
        ' As on page 10, an empty flag becomes "0", which CBool reads as False.
        If Len(Dato(3)) = 0 Then Dato(3) = "0"
        oPDF.ShowTextAt(225, Offset, DaBooleanAX(CBool(Dato(3))))
        ' The amount columns on rows from Offset 146 to 327 all pass 18 as the second argument, so
        ' equal-length results line up in the monospaced font.
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(4), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(5), 18, 2))

        Offset = 183

        ' Dato(6) is printed raw at x 131, in the same left position as Dato(1). The amounts on
        ' this row follow it in the usual three columns.
        oPDF.ShowTextAt(131, Offset, Dato(6))
        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(7), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(8), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(9), 18, 2))

        Offset = 219

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(10), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(11), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(12), 18, 2))

        Offset = 255

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(13), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(14), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(15), 18, 2))

        Offset = 292

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(16), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(17), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(18), 18, 2))

        Offset = 327

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(19), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(20), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(21), 18, 2))

        ' The rows at Offset 363 and 398 print Dato(29), (30), (32) and (33) as given, without
        ' FormattaADestra. Indices 22 to 28 and 31 are not read on this page.
        Offset = 363

        oPDF.ShowTextAt(168, Offset, Dato(29))
        oPDF.ShowTextAt(312, Offset, Dato(30))

        Offset = 398

        oPDF.ShowTextAt(168, Offset, Dato(32))
        oPDF.ShowTextAt(312, Offset, Dato(33))

        Offset = 435

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(34), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(35), 18, 2))
        If Prova Then Dato(36) = "1"
        ' Dato(36) has the same rule as Dato(3).
        If Len(Dato(36)) = 0 Then Dato(36) = "0"
        ' This flag is printed at x 464, two points left of the amount column used on the other
        ' rows.
        oPDF.ShowTextAt(464, Offset, DaBooleanAX(CBool(Dato(36))))

        Offset = 471

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(37), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(38), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(39), 18, 2))

        Offset = 508

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(41), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(42), 18, 2))

        Offset = 534

        ' Dato(52) is printed raw in the middle column, while Dato(53) on the same row goes
        ' through FormattaADestra.
        oPDF.ShowTextAt(312, Offset, Dato(52))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(53), 18, 2))

        Offset = 557

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(54), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(55), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(56), 18, 2))

        Offset = 581

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(57), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(58), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(59), 18, 2))

        Offset = 603

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(60), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(61), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(62), 18, 2))

        Offset = 637

        ' Three unformatted values, Dato(71) to (73), are printed at x 140, 291 and 444. The next
        ' two rows reuse the x positions 140 and 291.
        oPDF.ShowTextAt(140, Offset, Dato(71))
        oPDF.ShowTextAt(291, Offset, Dato(72))
        oPDF.ShowTextAt(444, Offset, Dato(73))

        Offset = 685

        ' The rows at Offset 685 and 709 have the same shape: a raw value at x 140, then amounts
        ' formatted with width 13. Dato(101) to (104) fill the first row and Dato(105) to (108)
        ' the second.
        oPDF.ShowTextAt(140, Offset, Dato(101))
        oPDF.ShowTextAt(291, Offset, FormattaADestra(Dato(102), 13, 2))
        oPDF.ShowTextAt(432, Offset, FormattaADestra(Dato(103), 13, 2))
        oPDF.ShowTextAt(442, Offset, FormattaADestra(Dato(103), 13, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(104), 13, 2))

        Offset = 709

        oPDF.ShowTextAt(140, Offset, Dato(105))
        oPDF.ShowTextAt(291, Offset, FormattaADestra(Dato(106), 13, 2))
        oPDF.ShowTextAt(432, Offset, FormattaADestra(Dato(107), 13, 2))
        oPDF.ShowTextAt(442, Offset, FormattaADestra(Dato(107), 13, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(108), 13, 2))

        Offset = 760

        ' The last two rows each have four columns using width 11. They read Dato(131) to (138),
        ' so the array must have at least 139 entries.
        oPDF.ShowTextAt(157, Offset, FormattaADestra(Dato(131), 11, 2))
        oPDF.ShowTextAt(257, Offset, FormattaADestra(Dato(132), 11, 2))
        oPDF.ShowTextAt(396, Offset, FormattaADestra(Dato(133), 11, 2))
        oPDF.ShowTextAt(490, Offset, FormattaADestra(Dato(134), 11, 2))

        Offset = 796

        oPDF.ShowTextAt(157, Offset, FormattaADestra(Dato(135), 11, 2))
        oPDF.ShowTextAt(257, Offset, FormattaADestra(Dato(136), 11, 2))
        oPDF.ShowTextAt(396, Offset, FormattaADestra(Dato(137), 11, 2))
        oPDF.ShowTextAt(490, Offset, FormattaADestra(Dato(138), 11, 2))

        ' The document is still open when returned. It is written to disk only if the caller saves
        ' it, as CreaFoglio12 does through SalvaFile.
        Return oPDF
    End Function


End Class
