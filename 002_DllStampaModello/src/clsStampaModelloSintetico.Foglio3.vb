' Fills in one page of a PDF model by opening the template 3.pdf from the models folder, writing
' strings at fixed page coordinates, and handing the finished document to SalvaFile. The values
' come from two arrays. Dato is read at fixed indices from 451 to 706. DatoG is read at indices 1
' to 67 and laid out as a grid of rows. Before anything is drawn, some cells are cleaned: a value
' of "0" is blanked, and flag cells become "X" or empty. Every coordinate assumes the layout of
' that particular template.
Imports PDFCreatorPilotLib


Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' Dato needs at least 707 elements and DatoG at least 68, or the fixed indices throw
    ''' IndexOutOfRangeException. Arrays passed ByVal still share their elements, so the blanking
    ''' and "X" conversions below also change the caller's arrays.
    ''' </summary>
    Public Sub CreaFoglio3(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String, ByVal DatoG() As String)

        Dim pdfDocument As PDFDocument4 = New PDFDocument4Class
        Dim FontId As Integer
        Dim y As Short
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""

        pdfDocument.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")

        ' The file name is appended with its own backslash, so PathModelli is expected to have no
        ' trailing separator.
        pdfDocument.Open(PathModelli & "\3.pdf")

        ' The font is registered once at size 8, and every ShowTextAt call that follows draws with
        ' it. Lucida Console is monospaced, so each character takes the same width.
        FontId = pdfDocument.AddFont("Lucida Console")
        pdfDocument.UseFont(FontId, 8)

        'CF------------------------------------------------------------
        pdfDocument.ShowTextAt(128, 27, CF)
        'MODULO--------------------------------------------------
        If Len(MODULO) = 2 Then
            ' A two-character MODULO is split into two boxes at x 544 and 560. A single character
            ' goes in the right-hand box, so "7" lands where the "2" of "12" would. Any other
            ' length, empty or three or more characters, draws nothing.
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            pdfDocument.ShowTextAt(544, 27, Modulo1)
            pdfDocument.ShowTextAt(560, 27, Modulo2)
        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)
            pdfDocument.ShowTextAt(560, 27, Modulo1)
        End If

        pdfDocument.ShowTextAt(135, 90, FormattaADestra(Dato(451), 8, 2))
        pdfDocument.ShowTextAt(206, 90, FormattaADestra(Dato(452), 8, 2))
        pdfDocument.ShowTextAt(290, 90, FormattaADestra(Dato(453), 8, 2))
        pdfDocument.ShowTextAt(360, 90, FormattaADestra(Dato(454), 8, 2))
        pdfDocument.ShowTextAt(441, 90, FormattaADestra(Dato(455), 8, 2))
        pdfDocument.ShowTextAt(512, 90, FormattaADestra(Dato(456), 8, 2))


        pdfDocument.ShowTextAt(135, 126, FormattaADestra(Dato(457), 8, 2))
        pdfDocument.ShowTextAt(206, 126, FormattaADestra(Dato(458), 8, 2))
        pdfDocument.ShowTextAt(270, 126, FormattaADestra(Dato(459), 8, 2))

        ' Only the exact string "0" is cleared, so a zero count prints as an empty field. A value
        ' such as "0.00" would still be printed.
        If Dato(466) = "0" Then
            Dato(466) = ""
        End If
        pdfDocument.ShowTextAt(415, 126, Dato(466))

        pdfDocument.ShowTextAt(443, 126, FormattaADestra(Dato(467), 4, 2))

        If Dato(468) = "0" Then
            Dato(468) = ""
        End If
        pdfDocument.ShowTextAt(497, 126, Dato(468))

        pdfDocument.ShowTextAt(525, 126, FormattaADestra(Dato(469), 4, 2))

        pdfDocument.ShowTextAt(135, 173, FormattaADestra(Dato(473), 11, 2))
        pdfDocument.ShowTextAt(237, 173, FormattaADestra(Dato(475), 11, 2))

        ' When Prova is set, both fields are forced to "1" whatever the data holds, so they always
        ' print. Dato(476) then goes through DaBooleanAX, while Dato(477) is drawn as the raw "1".
        If Prova Then
            Dato(476) = "1"
        End If
        If Prova Then
            Dato(477) = "1"
        End If
        pdfDocument.ShowTextAt(422, 173, DaBooleanAX(Dato(476)))
        pdfDocument.ShowTextAt(466, 173, Dato(477))


        pdfDocument.ShowTextAt(512, 173, FormattaADestra(Dato(478), 8, 2))

        pdfDocument.ShowTextAt(135, 210, FormattaADestra(Dato(481), 16, 2))
        pdfDocument.ShowTextAt(254, 210, FormattaADestra(Dato(482), 16, 2))
        pdfDocument.ShowTextAt(376, 210, FormattaADestra(Dato(483), 16, 2))

        pdfDocument.ShowTextAt(135, 244, FormattaADestra(Dato(496), 16, 2))
        pdfDocument.ShowTextAt(254, 244, FormattaADestra(Dato(497), 16, 2))
        pdfDocument.ShowTextAt(353, 244, FormattaADestra(Dato(498), 16, 2))
        pdfDocument.ShowTextAt(460, 244, FormattaADestra(Dato(499), 16, 2))

        pdfDocument.ShowTextAt(135, 268, FormattaADestra(Dato(500), 16, 2))
        pdfDocument.ShowTextAt(245, 268, FormattaADestra(Dato(501), 16, 2))

        pdfDocument.ShowTextAt(143, 316, FormattaADestra(Dato(511), 11, 2))
        pdfDocument.ShowTextAt(256, 316, FormattaADestra(Dato(512), 11, 2))
        pdfDocument.ShowTextAt(374, 316, FormattaADestra(Dato(513), 11, 2))
        pdfDocument.ShowTextAt(488, 316, FormattaADestra(Dato(514), 11, 2))

        pdfDocument.ShowTextAt(135, 366, FormattaADestra(Dato(531), 11, 2))
        pdfDocument.ShowTextAt(224, 366, FormattaADestra(Dato(532), 11, 2))
        pdfDocument.ShowTextAt(311, 366, FormattaADestra(Dato(533), 11, 2))
        pdfDocument.ShowTextAt(402, 366, FormattaADestra(Dato(534), 11, 2))
        pdfDocument.ShowTextAt(488, 366, FormattaADestra(Dato(535), 11, 2))

        ' Dato(536) is drawn as given, with no FormattaADestra call, unlike the other fields on
        ' this row.
        pdfDocument.ShowTextAt(135, 390, Dato(536))
        pdfDocument.ShowTextAt(402, 390, FormattaADestra(Dato(538), 11, 2))
        pdfDocument.ShowTextAt(489, 390, FormattaADestra(Dato(539), 11, 2))

        pdfDocument.ShowTextAt(135, 414, FormattaADestra(Dato(540), 11, 2))
        pdfDocument.ShowTextAt(224, 414, FormattaADestra(Dato(541), 11, 2))
        pdfDocument.ShowTextAt(311, 414, FormattaADestra(Dato(542), 11, 2))
        pdfDocument.ShowTextAt(402, 414, FormattaADestra(Dato(543), 11, 2))

        pdfDocument.ShowTextAt(135, 438, FormattaADestra(Dato(544), 11, 2))
        pdfDocument.ShowTextAt(224, 438, FormattaADestra(Dato(545), 11, 2))
        pdfDocument.ShowTextAt(311, 438, FormattaADestra(Dato(546), 11, 2))

        pdfDocument.ShowTextAt(135, 470, FormattaADestra(Dato(561), 11, 2))
        pdfDocument.ShowTextAt(249, 470, FormattaADestra(Dato(562), 11, 2))
        pdfDocument.ShowTextAt(361, 470, FormattaADestra(Dato(563), 11, 2))
        pdfDocument.ShowTextAt(472, 470, FormattaADestra(Dato(564), 11, 2))


        'Costi di riferimento-----------------------------------------
        pdfDocument.ShowTextAt(135, 508, FormattaADestra(Dato(571), 6, 2))
        pdfDocument.ShowTextAt(188, 508, FormattaADestra(Dato(572), 6, 2))
        pdfDocument.ShowTextAt(266, 508, FormattaADestra(Dato(573), 6, 2))
        pdfDocument.ShowTextAt(346, 508, FormattaADestra(Dato(574), 6, 2))
        pdfDocument.ShowTextAt(426, 508, FormattaADestra(Dato(575), 6, 2))
        pdfDocument.ShowTextAt(508, 508, FormattaADestra(Dato(576), 6, 2))

        pdfDocument.ShowTextAt(135, 532, FormattaADestra(Dato(577), 6, 2))
        pdfDocument.ShowTextAt(188, 532, FormattaADestra(Dato(578), 6, 2))
        pdfDocument.ShowTextAt(266, 532, FormattaADestra(Dato(579), 6, 2))
        pdfDocument.ShowTextAt(346, 532, FormattaADestra(Dato(580), 6, 2))
        pdfDocument.ShowTextAt(426, 532, FormattaADestra(Dato(581), 6, 2))
        pdfDocument.ShowTextAt(508, 532, FormattaADestra(Dato(582), 6, 2))

        pdfDocument.ShowTextAt(135, 568, FormattaADestra(Dato(583), 6, 2))
        pdfDocument.ShowTextAt(240, 568, FormattaADestra(Dato(584), 6, 2))


        ' Cleans DatoG before drawing, according to which grid column each index falls in. The
        ' first Case covers the cells drawn at x 435, 473 and 500 (for example 7, 8 and 9 on the
        ' 617 row) plus index 3 on the first row, and turns "0" into blank. The second Case covers
        ' the cells drawn at x 545 plus index 1, and turns them into check marks. Indices not
        ' listed pass through unchanged.
        For y = 1 To 67
            Select Case y
                Case 3, 7 To 9, 15 To 17, 23 To 25, 31 To 33, 39 To 41, 47 To 49, 55 To 57, 63 To 65
                    If DatoG(y) = "0" Then
                        DatoG(y) = ""
                    End If
                Case 1, 10, 18, 26, 34, 42, 50, 58, 66
                    ' The literal "0" is converted to a number for the comparison, so this is
                    ' really a test that the length is greater than zero. Empty cells are skipped.
                    If Len(DatoG(y)) > "0" Then
                        If DatoG(y) <> "X" Then
                            ' The string is converted to Boolean. "1" or "True" becomes "X", while
                            ' "0" or "False" becomes blank, and a value that is already "X" is
                            ' left as it is. Any other text cannot be converted, and the
                            ' conversion throws InvalidCastException.
                            If DatoG(y) Then
                                DatoG(y) = "X"
                            Else
                                DatoG(y) = ""
                            End If
                        End If
                    End If
            End Select
        Next y

        Dim AR As Short

        ' AR holds the y coordinate of the current grid row. Rows step down by 12 points (605,
        ' 617, … 665), except that 665 moves to 678, a 13-point gap, and then 690 and 702 follow.
        ' The first row has only three cells (DatoG 1 to 3). The 617 row has seven cells (4 to
        ' 10). Each later row has eight cells, so the row starting at index n ends at n+7 (11–18
        ' through 59–66).
        AR = 605
        pdfDocument.ShowTextAt(139, AR, DatoG(1))
        pdfDocument.ShowTextAt(242, AR, DatoG(2))
        pdfDocument.ShowTextAt(435, AR, DatoG(3))

        AR = 617
        pdfDocument.ShowTextAt(139, AR, DatoG(4))
        pdfDocument.ShowTextAt(213, AR, DatoG(5))
        pdfDocument.ShowTextAt(242, AR, DatoG(6))
        pdfDocument.ShowTextAt(435, AR, DatoG(7))
        pdfDocument.ShowTextAt(473, AR, DatoG(8))
        ' The column at x 500 is the only grid column passed through FormattaADestra, with the
        ' arguments 1, 3. The cells at 435 and 473 are drawn as they are, after the zero blanking
        ' above.
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(9), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(10))

        AR = 629
        pdfDocument.ShowTextAt(139, AR, DatoG(11))
        pdfDocument.ShowTextAt(175, AR, DatoG(12))
        pdfDocument.ShowTextAt(213, AR, DatoG(13))
        pdfDocument.ShowTextAt(242, AR, DatoG(14))
        pdfDocument.ShowTextAt(435, AR, DatoG(15))
        pdfDocument.ShowTextAt(473, AR, DatoG(16))
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(17), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(18))

        AR = 641
        pdfDocument.ShowTextAt(139, AR, DatoG(19))
        pdfDocument.ShowTextAt(175, AR, DatoG(20))
        pdfDocument.ShowTextAt(213, AR, DatoG(21))
        pdfDocument.ShowTextAt(242, AR, DatoG(22))
        pdfDocument.ShowTextAt(435, AR, DatoG(23))
        pdfDocument.ShowTextAt(473, AR, DatoG(24))
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(25), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(26))

        AR = 653
        pdfDocument.ShowTextAt(139, AR, DatoG(27))
        pdfDocument.ShowTextAt(175, AR, DatoG(28))
        pdfDocument.ShowTextAt(213, AR, DatoG(29))
        pdfDocument.ShowTextAt(242, AR, DatoG(30))
        pdfDocument.ShowTextAt(435, AR, DatoG(31))
        pdfDocument.ShowTextAt(473, AR, DatoG(32))
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(33), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(34))

        AR = 665
        pdfDocument.ShowTextAt(139, AR, DatoG(35))
        pdfDocument.ShowTextAt(175, AR, DatoG(36))
        pdfDocument.ShowTextAt(213, AR, DatoG(37))
        pdfDocument.ShowTextAt(242, AR, DatoG(38))
        pdfDocument.ShowTextAt(435, AR, DatoG(39))
        pdfDocument.ShowTextAt(473, AR, DatoG(40))
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(41), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(42))

        AR = 678
        pdfDocument.ShowTextAt(139, AR, DatoG(43))
        pdfDocument.ShowTextAt(175, AR, DatoG(44))
        pdfDocument.ShowTextAt(213, AR, DatoG(45))
        pdfDocument.ShowTextAt(242, AR, DatoG(46))
        pdfDocument.ShowTextAt(435, AR, DatoG(47))
        pdfDocument.ShowTextAt(473, AR, DatoG(48))
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(49), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(50))

        AR = 690
        pdfDocument.ShowTextAt(139, AR, DatoG(51))
        pdfDocument.ShowTextAt(175, AR, DatoG(52))
        pdfDocument.ShowTextAt(213, AR, DatoG(53))
        pdfDocument.ShowTextAt(242, AR, DatoG(54))
        pdfDocument.ShowTextAt(435, AR, DatoG(55))
        pdfDocument.ShowTextAt(473, AR, DatoG(56))
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(57), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(58))

        AR = 702
        pdfDocument.ShowTextAt(139, AR, DatoG(59))
        pdfDocument.ShowTextAt(175, AR, DatoG(60))
        pdfDocument.ShowTextAt(213, AR, DatoG(61))
        pdfDocument.ShowTextAt(242, AR, DatoG(62))
        pdfDocument.ShowTextAt(435, AR, DatoG(63))
        pdfDocument.ShowTextAt(473, AR, DatoG(64))
        pdfDocument.ShowTextAt(500, AR, FormattaADestra(DatoG(65), 1, 3))
        pdfDocument.ShowTextAt(545, AR, DatoG(66))

        ' Index 67 lies outside the loop's cases, so it gets the same zero blanking here and is
        ' drawn on its own below the grid.
        If DatoG(67) = "0" Then
            DatoG(67) = ""
        End If
        pdfDocument.ShowTextAt(388, 713, DatoG(67))

        '----------------ACQUISTO SERVIZI ASSISTENZA INFERMIERISTICA
        pdfDocument.ShowTextAt(135, 748, Dato(701))
        pdfDocument.ShowTextAt(228, 748, Dato(702))
        pdfDocument.ShowTextAt(300, 748, Dato(703))
        pdfDocument.ShowTextAt(358, 748, FormattaADestra(Dato(704), 11, 2))

        '------------------------TIPO DI RETTA-------------------------
        pdfDocument.ShowTextAt(135, 772, Dato(705))
        '--------------------REDDITO ISEE CONTRIBUENTE-----------------
        pdfDocument.ShowTextAt(358, 772, Dato(706))

        ' SalvaFile receives the filled document. No call in this method closes or saves it, so
        ' that work happens there.
        SalvaFile(pdfDocument)

    End Sub

End Class
