' Fills one page of a form by opening a PDF template and drawing values from the Dato array at
' fixed x/y positions on top of it. CF and MODULO go on the header row at y 27, then entries 411
' to 501 are placed row by row, with y growing down the page. Several entries are rewritten in the
' array before drawing: a "0" becomes blank, and when Prova is set fixed sample values replace the
' real ones. Amounts pass through FormattaADestra with a width and 2, while codes and flags are
' drawn as they are. The filled document is then handed to SalvaFile.
Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloOrdinario
    ''' <summary>
    ''' Dato is indexed up to 501, so the caller must pass at least 502 entries. Elements rewritten
    ''' here, such as "0" turned into "", change the caller's array too, because ByVal copies only
    ''' the array reference.
    ''' </summary>
    Sub CreaFoglio6(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim PDF6 As PDFDocument4
        Dim curFont As Integer
        Dim Col As Short
        Dim Modulo1 As String
        Dim Modulo2 As String
        Modulo1 = ""
        Modulo2 = ""
        PDF6 = New PDFDocument4

        PDF6.SetLicenseData("LICENSE_USER", "LICENSE_KEY")

        ' The page is built on the template 6.pdf from the PathModelli folder, so every coordinate
        ' below depends on that template's layout.
        PDF6.Open(PathModelli & "\6.pdf", "")

        ' Lucida Console is monospaced, so each character takes the same width from the fixed
        ' starting points used below.
        curFont = PDF6.AddFont("Lucida Console", False, False, False, False, fontCharset.DEFAULT_CHARSET)
        PDF6.UseFont(curFont, 8)

        PDF6.ShowTextAt(128, 27, CF)


        ' MODULO fills two one-character boxes. A single character goes in the right box (x 560),
        ' so "7" prints there alone, while "12" prints "1" at 544 and "2" at 560. An empty value
        ' or one longer than two characters prints nothing.
        If Len(MODULO) = 2 Then
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            PDF6.ShowTextAt(544, 27, Modulo1)
            PDF6.ShowTextAt(560, 27, Modulo2)
        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)
            PDF6.ShowTextAt(560, 27, Modulo1)
        End If


        '*****************************************************************
        If Dato(411) = "0" Then Dato(411) = ""
        ' Blanking "0" before drawing leaves the box empty instead of showing a zero. The same
        ' step is repeated for other code fields below.
        PDF6.ShowTextAt(131, 75, Dato(411))
        PDF6.ShowTextAt(173, 75, FormattaADestra(Dato(412), 11, 2))
        PDF6.ShowTextAt(281, 75, FormattaADestra(Dato(413), 11, 2))
        PDF6.ShowTextAt(390, 75, FormattaADestra(Dato(414), 11, 2))
        If Prova Then
            Dato(415) = Now
        End If
        ' The date prints only if it is non-empty and parses. Day and month are zero-padded but
        ' the year is not, so 5 March prints "05" and "03".
        If Len(Dato(415)) > 0 Then
            If IsDate(Dato(415)) Then
                PDF6.ShowTextAt(494, 75, Format(CDate(Dato(415)).Day, "00"))
                PDF6.ShowTextAt(515, 75, Format(CDate(Dato(415)).Month, "00"))
                PDF6.ShowTextAt(533, 75, CDate(Dato(415)).Year)
            End If
        End If
        PDF6.ShowTextAt(137, 124, FormattaADestra(Dato(416), 11, 2))
        PDF6.ShowTextAt(239, 124, FormattaADestra(Dato(417), 11, 2))
        PDF6.ShowTextAt(342, 124, FormattaADestra(Dato(418), 11, 2))
        PDF6.ShowTextAt(446, 124, FormattaADestra(Dato(419), 11, 2))
        If Dato(420) = "0" Then Dato(420) = ""
        PDF6.ShowTextAt(546, 124, Dato(420))
        PDF6.ShowTextAt(137, 161, FormattaADestra(Dato(421), 11, 2))
        PDF6.ShowTextAt(239, 161, FormattaADestra(Dato(422), 11, 2))
        PDF6.ShowTextAt(342, 161, FormattaADestra(Dato(423), 11, 2))
        PDF6.ShowTextAt(446, 161, Dato(424))

        PDF6.ShowTextAt(137, 195, Dato(425))
        PDF6.ShowTextAt(274, 195, Dato(426))
        PDF6.ShowTextAt(411, 195, Dato(427))

        PDF6.ShowTextAt(137, 232, FormattaADestra(Dato(431), 11, 2))
        If Dato(432) = "0" Then Dato(432) = ""
        PDF6.ShowTextAt(239, 232, Dato(432))
        PDF6.ShowTextAt(274, 232, FormattaADestra(Dato(433), 11, 2))
        If Dato(434) = "0" Then Dato(434) = ""
        PDF6.ShowTextAt(354, 232, Dato(434))
        PDF6.ShowTextAt(392, 232, FormattaADestra(Dato(435), 11, 2))
        If Dato(436) = "0" Then Dato(436) = ""
        PDF6.ShowTextAt(469, 232, Dato(436))
        PDF6.ShowTextAt(503, 232, FormattaADestra(Dato(437), 11, 2))
        PDF6.ShowTextAt(137, 268, FormattaADestra(Dato(438), 11, 2))
        PDF6.ShowTextAt(239, 268, FormattaADestra(Dato(439), 11, 2))
        PDF6.ShowTextAt(337, 268, FormattaADestra(Dato(440), 13, 2))
        PDF6.ShowTextAt(438, 268, FormattaADestra(Dato(441), 13, 2))
        PDF6.ShowTextAt(137, 303, FormattaADestra(Dato(442), 11, 2))
        PDF6.ShowTextAt(240, 303, Dato(443))
        If Prova Then
            Dato(444) = "1"
        End If
        ' An empty flag is set to "0" before DaBooleanAX, so the call never gets an empty string.
        If Len(Dato(444)) = 0 Then Dato(444) = "0"
        PDF6.ShowTextAt(340, 303, DaBooleanAX(Dato(444)))

        ' The width argument changes from row to row: 6 here, 4 and 9 on the y 412 row, and 13 on
        ' the wider rows at y 484, 568 and 591.
        PDF6.ShowTextAt(137, 339, FormattaADestra(Dato(451), 6, 2))
        PDF6.ShowTextAt(201, 339, FormattaADestra(Dato(452), 6, 2))
        PDF6.ShowTextAt(295, 339, FormattaADestra(Dato(453), 6, 2))
        PDF6.ShowTextAt(361, 339, FormattaADestra(Dato(454), 6, 2))
        PDF6.ShowTextAt(454, 339, FormattaADestra(Dato(455), 6, 2))
        PDF6.ShowTextAt(520, 339, FormattaADestra(Dato(456), 6, 2))

        PDF6.ShowTextAt(137, 376, FormattaADestra(Dato(457), 6, 2))
        PDF6.ShowTextAt(201, 376, FormattaADestra(Dato(458), 6, 2))
        PDF6.ShowTextAt(266, 376, FormattaADestra(Dato(459), 6, 2))
        If Dato(460) = "0" Then Dato(460) = ""
        PDF6.ShowTextAt(352, 376, Dato(460))
        PDF6.ShowTextAt(431, 376, FormattaADestra(Dato(461), 6, 2))
        PDF6.ShowTextAt(512, 376, FormattaADestra(Dato(462), 6, 2))

        If Dato(465) = "0" Then Dato(465) = ""
        PDF6.ShowTextAt(137, 412, Dato(465))
        If Dato(466) = "0" Then Dato(466) = ""
        PDF6.ShowTextAt(201, 412, Dato(466))
        PDF6.ShowTextAt(227, 412, FormattaADestra(Dato(467), 4, 2))
        If Dato(468) = "0" Then Dato(468) = ""
        PDF6.ShowTextAt(281, 412, Dato(468))
        PDF6.ShowTextAt(309, 412, FormattaADestra(Dato(469), 4, 2))
        PDF6.ShowTextAt(397, 412, Dato(470))
        PDF6.ShowTextAt(441, 412, FormattaADestra(Dato(471), 9, 2))
        PDF6.ShowTextAt(508, 412, FormattaADestra(Dato(472), 11, 2))


        PDF6.ShowTextAt(137, 448, FormattaADestra(Dato(473), 11, 2))
        PDF6.ShowTextAt(230, 448, FormattaADestra(Dato(474), 11, 2))
        PDF6.ShowTextAt(325, 448, FormattaADestra(Dato(475), 11, 2))
        If Prova Then
            Dato(476) = "1"
        End If
        If Prova Then
            Dato(477) = "1"
        End If
        If Len(Dato(475)) = 0 Then Dato(476) = "0"
        PDF6.ShowTextAt(431, 448, DaBooleanAX(Dato(476)))
        PDF6.ShowTextAt(475, 448, Dato(477))
        PDF6.ShowTextAt(509, 448, FormattaADestra(Dato(478), 10, 2))

        PDF6.ShowTextAt(137, 484, FormattaADestra(Dato(481), 13, 2))
        PDF6.ShowTextAt(253, 484, FormattaADestra(Dato(482), 13, 2))
        PDF6.ShowTextAt(375, 484, FormattaADestra(Dato(483), 13, 2))
        If Dato(484) = "0" Then Dato(484) = ""
        PDF6.ShowTextAt(136, 507, Dato(484))
        PDF6.ShowTextAt(176, 507, FormattaADestra(Dato(485), 11, 2))
        PDF6.ShowTextAt(270, 507, Dato(486))
        PDF6.ShowTextAt(307, 507, FormattaADestra(Dato(487), 11, 2))
        PDF6.ShowTextAt(398, 507, FormattaADestra(Dato(488), 11, 2))

        ' Dato(489) holds two parts joined by a hyphen. A bare "-" is skipped, and a value with no
        ' hyphen prints nothing because Col stays 0.
        If Prova Then Dato(489) = "XX-XX"
        If Dato(489) <> "-" Then

            Col = InStr(1, Dato(489), "-")
            If Col > 0 Then
                ' The value is split at the first hyphen, so "3-12" prints "3" at x 498 and "12"
                ' at x 521. If the left part is "0", the whole value is cleared first, so "0-5"
                ' prints both boxes empty.
                If Mid(Dato(489), 1, Col - 1) = "0" Then Dato(489) = ""
                PDF6.ShowTextAt(498, 512, Mid(Dato(489), 1, Col - 1))
                PDF6.ShowTextAt(521, 512, Trim(Mid(Dato(489), Col + 1, 255)))
            End If
        End If

        If Dato(490) = "0" Then Dato(490) = ""
        PDF6.ShowTextAt(129, 533, Dato(490))
        PDF6.ShowTextAt(173, 533, FormattaADestra(Dato(491), 11, 2))
        PDF6.ShowTextAt(270, 533, Dato(492))
        PDF6.ShowTextAt(137, 568, FormattaADestra(Dato(496), 13, 2))
        PDF6.ShowTextAt(250, 568, FormattaADestra(Dato(497), 13, 2))
        PDF6.ShowTextAt(369, 568, FormattaADestra(Dato(498), 13, 2))
        PDF6.ShowTextAt(475, 568, FormattaADestra(Dato(499), 13, 2))
        PDF6.ShowTextAt(137, 591, FormattaADestra(Dato(500), 13, 2))
        PDF6.ShowTextAt(250, 591, FormattaADestra(Dato(501), 13, 2))

        ' Drawing has to be finished before the document is handed on, because nothing is added to
        ' PDF6 after this call.
        SalvaFile(PDF6)
    End Sub

End Class
