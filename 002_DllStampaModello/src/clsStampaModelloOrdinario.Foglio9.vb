' Fills in sheet 9 of a PDF form for one module. It opens the "9.pdf" template from PathModelli,
' writes the tax code and module number in the header, then prints entries 801 to 893 of Dato at
' fixed x positions, row by row down the page, with riga holding the y value of the current row.
' Amounts go through FormattaADestra, yes/no flags through DaBooleanAX, dates are split into day,
' month and year, and paired values are split at a dash. When Prova is true, many entries are
' overwritten with sample values before printing, and the finished document is handed to
' SalvaFile.
Option Strict Off
Option Explicit On
Imports ADODB

Partial Public Class clsStampaModelloOrdinario


    ''Foglio-9


    Public Sub CreaFoglio9(ByVal Dato() As String, PROGRESSIVO As String, MODULO As String, CF As String)


        ' A new PDF object is created on each call, so nothing carries over from an earlier sheet
        ' or an earlier call.
        Dim APDFDocument2 As New PDFCreatorPilotLib.PDFDocument4
        Dim lFontHandle As Integer
        ' n holds the position of the dash returned by InStr, which is 1-based, or 0 when there is
        ' no dash; it is reused by every dash-split block below.
        Dim n As Short
        Dim MODNUM1 As String
        Dim MODNUM2 As String
        Dim riga As Integer

        MODNUM1 = ""
        MODNUM2 = ""
        riga = 0

        ' Set license data
        APDFDocument2.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")

        ' Open input document
        APDFDocument2.Open(PathModelli & "\9.pdf")

        ' Create Lucida Console font with size 8
        lFontHandle = APDFDocument2.AddFont("Lucida Console")
        ' Every later ShowTextAt uses this font and size; a fixed-width font gives each character
        ' the same width, so strings of equal length fill equal space in the boxes.
        APDFDocument2.UseFont(lFontHandle, 8)

        APDFDocument2.ShowTextAt(128, 27, CF)


        ' A two-character MODULO such as "12" prints "1" at x 544 and "2" at x 560; a single
        ' character such as "7" goes only at x 560, so the last digit always lands in the
        ' right-hand box; empty or longer values print nothing.
        If Len(MODULO) = 2 Then
            MODNUM1 = Mid(MODULO, 1, 1)
            MODNUM2 = Mid(MODULO, 2, 1)
            APDFDocument2.ShowTextAt(544, 27, MODNUM1)
            APDFDocument2.ShowTextAt(560, 27, MODNUM2)

        Else
            If Len(MODULO) = 1 Then
                MODNUM1 = Mid(MODULO, 1, 1)
                APDFDocument2.ShowTextAt(560, 27, MODNUM1)

            End If

        End If


        ' Each amount is passed to FormattaADestra with 11 and 2 before printing; most amounts on
        ' the sheet use this pair, and the row at 378 uses 13 instead.
        riga = 87
        APDFDocument2.ShowTextAt(137, riga, FormattaADestra(Dato(801), 11, 2))
        APDFDocument2.ShowTextAt(223, riga, FormattaADestra(Dato(802), 11, 2))
        APDFDocument2.ShowTextAt(309, riga, FormattaADestra(Dato(803), 11, 2))
        APDFDocument2.ShowTextAt(396, riga, FormattaADestra(Dato(804), 11, 2))
        APDFDocument2.ShowTextAt(482, riga, FormattaADestra(Dato(805), 11, 2))

        riga = 112
        APDFDocument2.ShowTextAt(137, riga, FormattaADestra(Dato(806), 11, 2))
        APDFDocument2.ShowTextAt(223, riga, FormattaADestra(Dato(807), 11, 2))
        APDFDocument2.ShowTextAt(309, riga, FormattaADestra(Dato(808), 11, 2))
        APDFDocument2.ShowTextAt(396, riga, FormattaADestra(Dato(809), 11, 2))
        APDFDocument2.ShowTextAt(482, riga, FormattaADestra(Dato(810), 11, 2))

        riga = 136
        APDFDocument2.ShowTextAt(137, riga, FormattaADestra(Dato(811), 11, 2))
        APDFDocument2.ShowTextAt(223, riga, FormattaADestra(Dato(812), 11, 2))
        APDFDocument2.ShowTextAt(309, riga, FormattaADestra(Dato(813), 11, 2))

        riga = 181
        ' In test mode the current date and time replace the stored value, so the date boxes
        ' always have something to show.
        If Prova Then Dato(814) = Now
        ' The IsDate check keeps CDate from raising on text that is not a date, and an empty or
        ' non-date value leaves the three boxes blank. For day 5 of month 3, "05" and "03" are
        ' printed with a leading zero, and the year is printed as a plain number.
        If Len(Dato(814)) > 0 Then
            If IsDate(Dato(814)) Then
                APDFDocument2.ShowTextAt(135, riga, Format(CDate(Dato(814)).Day, "00"))
                APDFDocument2.ShowTextAt(157, riga, Format(CDate(Dato(814)).Month, "00"))
                APDFDocument2.ShowTextAt(176, riga, CDate(Dato(814)).Year)
            End If
        End If

        ' Same handling as the previous date, shifted right to x 218, 241 and 263.
        If Prova Then Dato(815) = Now
        If Len(Dato(815)) > 0 Then
            If IsDate(Dato(815)) Then
                APDFDocument2.ShowTextAt(218, riga, Format(CDate(Dato(815)).Day, "00"))
                APDFDocument2.ShowTextAt(241, riga, Format(CDate(Dato(815)).Month, "00"))
                APDFDocument2.ShowTextAt(263, riga, CDate(Dato(815)).Year)
            End If
        End If

        APDFDocument2.ShowTextAt(308, riga, FormattaADestra(Dato(816), 11, 2))
        ' A value of "0" is blanked so that zero codes show as an empty box; the array is shared
        ' with the caller, so the caller also sees the blanked entry.
        If Dato(817) = "0" Then Dato(817) = ""
        APDFDocument2.ShowTextAt(393, riga, Dato(817))
        If Prova Then Dato(818) = "1"
        ' An empty flag becomes "0" because CBool raises on an empty string; "0" converts to False
        ' and "1" to True, and DaBooleanAX turns the result into the printed mark.
        If Len(Dato(818)) = 0 Then Dato(818) = "0"
        APDFDocument2.ShowTextAt(438, riga, DaBooleanAX(CBool(Dato(818))))
        APDFDocument2.ShowTextAt(469, riga, Dato(819))

        riga = 234
        If Prova Then Dato(820) = "XX-XX"
        ' The dash-split pattern prints the part before the first dash in one box and the part
        ' after it in the next, so "12-3" gives n = 3, "12" at x 131 and "3" at x 153. A lone "-"
        ' prints nothing.
        If Dato(820) <> "-" Then
            n = InStr(1, Dato(820), "-")
            If n > 0 Then
                If Mid(Dato(820), 1, n - 1) = "0" Then
                    Dato(820) = ""
                End If
                APDFDocument2.ShowTextAt(131, riga, Mid(Dato(820), 1, n - 1))
            End If
            ' This branch also runs when there is no dash: n is 0, so Mid from position 1 puts the
            ' whole value, such as "7", in the right-hand box. An empty value gives n = 0 and Len
            ' = 0, so nothing is printed.
            If n < Len(Dato(820)) Then
                ' A right-hand part of "0" clears the entry, so the box is left blank; for "5-0"
                ' the left box shows "5" and the right box stays empty. Mid with 255 takes the
                ' rest of the string.
                If Trim(Mid(Dato(820), n + 1, 255)) = "0" Then
                    Dato(820) = ""
                End If
                APDFDocument2.ShowTextAt(153, riga, Trim(Mid(Dato(820), n + 1, 255)))
            End If
        End If

        ' Same split for entry 821, with boxes at x 176 and 204.
        If Prova Then Dato(821) = "XX-XX"
        If Dato(821) <> "-" Then
            n = InStr(1, Dato(821), "-")
            If n > 0 Then
                If Mid(Dato(821), 1, n - 1) = "0" Then
                    Dato(821) = ""
                End If
                APDFDocument2.ShowTextAt(176, riga, Mid(Dato(821), 1, n - 1))
            End If
            If n < Len(Dato(821)) Then
                If Trim(Mid(Dato(821), n + 1, 255)) = "0" Then
                    Dato(821) = ""
                End If
                APDFDocument2.ShowTextAt(204, riga, Trim(Mid(Dato(821), n + 1, 255)))
            End If
        End If

        ' Same split for entry 822, with boxes at x 227 and 254.
        If Prova Then Dato(822) = "XX-XX"
        If Dato(822) <> "-" Then
            n = InStr(1, Dato(822), "-")
            If n > 0 Then
                If Mid(Dato(822), 1, n - 1) = "0" Then
                    Dato(822) = ""
                End If
                APDFDocument2.ShowTextAt(227, riga, Mid(Dato(822), 1, n - 1))
            End If
            If n < Len(Dato(822)) Then
                If Trim(Mid(Dato(822), n + 1, 255)) = "0" Then
                    Dato(822) = ""
                End If
                APDFDocument2.ShowTextAt(254, riga, Trim(Mid(Dato(822), n + 1, 255)))
            End If
        End If

        APDFDocument2.ShowTextAt(281, riga, Dato(823))

        APDFDocument2.ShowTextAt(332, riga, FormattaADestra(Dato(824), 11, 2))
        APDFDocument2.ShowTextAt(418, riga, Dato(825))
        If Dato(826) = "0" Then Dato(826) = ""
        APDFDocument2.ShowTextAt(439, riga, Dato(826))
        If Dato(827) = "0" Then Dato(827) = ""
        APDFDocument2.ShowTextAt(458, riga, Dato(827))
        APDFDocument2.ShowTextAt(488, riga, FormattaADestra(Dato(828), 11, 2))

        ' This row mixes amounts with plain values that are printed exactly as stored.
        riga = 283
        APDFDocument2.ShowTextAt(135, riga, Dato(829))

        APDFDocument2.ShowTextAt(170, riga, FormattaADestra(Dato(830), 11, 2))
        APDFDocument2.ShowTextAt(264, riga, Dato(831))

        APDFDocument2.ShowTextAt(294, riga, FormattaADestra(Dato(832), 11, 2))
        APDFDocument2.ShowTextAt(387, riga, Dato(833))
        APDFDocument2.ShowTextAt(431, riga, Dato(834))

        ' Row 341 repeats the dash-split pattern for entries 835 to 837, using pairs of boxes that
        ' start at x 135, 176 and 238.
        riga = 341
        If Prova Then Dato(835) = "XX-XX"
        If Dato(835) <> "-" Then
            n = InStr(1, Dato(835), "-")
            If n > 0 Then
                If Mid(Dato(835), 1, n - 1) = "0" Then
                    Dato(835) = ""
                End If
                APDFDocument2.ShowTextAt(135, riga, Mid(Dato(835), 1, n - 1))
            End If
            If n < Len(Dato(835)) Then
                If Trim(Mid(Dato(835), n + 1, 255)) = "0" Then
                    Dato(835) = ""
                End If
                APDFDocument2.ShowTextAt(157, riga, Trim(Mid(Dato(835), n + 1, 255)))
            End If
        End If

        If Prova Then Dato(836) = "XX-XX"
        If Dato(836) <> "-" Then
            n = InStr(1, Dato(836), "-")
            If n > 0 Then
                If Mid(Dato(836), 1, n - 1) = "0" Then
                    Dato(836) = ""
                End If
                APDFDocument2.ShowTextAt(176, riga, Mid(Dato(836), 1, n - 1))
            End If
            If n < Len(Dato(836)) Then
                If Trim(Mid(Dato(836), n + 1, 255)) = "0" Then
                    Dato(836) = ""
                End If
                APDFDocument2.ShowTextAt(212, riga, Trim(Mid(Dato(836), n + 1, 255)))
            End If
        End If

        If Prova Then Dato(837) = "XX-XX"
        If Dato(837) <> "-" Then
            n = InStr(1, Dato(837), "-")
            If n > 0 Then
                If Mid(Dato(837), 1, n - 1) = "0" Then
                    Dato(837) = ""
                End If
                APDFDocument2.ShowTextAt(238, riga, Mid(Dato(837), 1, n - 1))
            End If
            If n < Len(Dato(837)) Then
                If Trim(Mid(Dato(837), n + 1, 255)) = "0" Then
                    Dato(837) = ""
                End If
                APDFDocument2.ShowTextAt(261, riga, Trim(Mid(Dato(837), n + 1, 255)))
            End If
        End If

        APDFDocument2.ShowTextAt(289, riga, Dato(838))
        APDFDocument2.ShowTextAt(336, riga, FormattaADestra(Dato(839), 11, 2))

        APDFDocument2.ShowTextAt(423, riga, FormattaADestra(Dato(840), 11, 2))
        APDFDocument2.ShowTextAt(500, riga, Dato(841))
        ' Entries 842 and 843 get the same zero-to-blank rule as the other code boxes.
        If Dato(842) = "0" Then Dato(842) = ""
        APDFDocument2.ShowTextAt(523, riga, Dato(842))
        If Dato(843) = "0" Then Dato(843) = ""
        APDFDocument2.ShowTextAt(543, riga, Dato(843))

        riga = 378
        ' Amounts on this row are formatted with 13 instead of 11, which fits the wider boxes at
        ' 135, 286 and 433.
        APDFDocument2.ShowTextAt(135, riga, FormattaADestra(Dato(844), 13, 2))
        APDFDocument2.ShowTextAt(243, riga, Dato(845))
        APDFDocument2.ShowTextAt(286, riga, FormattaADestra(Dato(846), 13, 2))
        If Dato(847) = "0" Then Dato(847) = ""
        APDFDocument2.ShowTextAt(387, riga, Dato(847))
        APDFDocument2.ShowTextAt(433, riga, FormattaADestra(Dato(848), 13, 2))

        riga = 427
        APDFDocument2.ShowTextAt(135, riga, FormattaADestra(Dato(849), 11, 2))
        APDFDocument2.ShowTextAt(217, riga, Dato(850))
        APDFDocument2.ShowTextAt(251, riga, FormattaADestra(Dato(851), 11, 2))
        APDFDocument2.ShowTextAt(339, riga, Dato(852))
        APDFDocument2.ShowTextAt(384, riga, Dato(853))

        riga = 473
        ' Both flags on this row get the test value first, then the empty-to-"0" default, so CBool
        ' never receives an empty string.
        If Prova Then Dato(854) = "1"
        If Prova Then Dato(855) = "1"
        If Len(Dato(854)) = 0 Then Dato(854) = "0"
        If Len(Dato(855)) = 0 Then Dato(855) = "0"
        APDFDocument2.ShowTextAt(134, riga, DaBooleanAX(CBool(Dato(854))))
        APDFDocument2.ShowTextAt(186, riga, DaBooleanAX(CBool(Dato(855))))
        APDFDocument2.ShowTextAt(237, riga, Dato(856))

        ' Row 509 repeats the dash split three more times; the right-hand boxes at x 157, 231 and
        ' 310 sit close to their left-hand boxes.
        riga = 509
        If Prova Then Dato(857) = "XX-XX"
        If Dato(857) <> "-" Then
            n = InStr(1, Dato(857), "-")
            If n > 0 Then
                If Mid(Dato(857), 1, n - 1) = "0" Then
                    Dato(857) = ""
                End If
                APDFDocument2.ShowTextAt(135, riga, Mid(Dato(857), 1, n - 1))
            End If
            If n < Len(Dato(857)) Then
                If Trim(Mid(Dato(857), n + 1, 255)) = "0" Then
                    Dato(857) = ""
                End If
                APDFDocument2.ShowTextAt(157, riga, Trim(Mid(Dato(857), n + 1, 255)))
            End If
        End If

        If Prova Then Dato(858) = "XX-XX"
        If Dato(858) <> "-" Then
            n = InStr(1, Dato(858), "-")
            If n > 0 Then
                If Mid(Dato(858), 1, n - 1) = "0" Then
                    Dato(858) = ""
                End If
                APDFDocument2.ShowTextAt(211, riga, Mid(Dato(858), 1, n - 1))
            End If
            If n < Len(Dato(858)) Then
                If Trim(Mid(Dato(858), n + 1, 255)) = "0" Then
                    Dato(858) = ""
                End If
                APDFDocument2.ShowTextAt(231, riga, Trim(Mid(Dato(858), n + 1, 255)))
            End If
        End If

        If Prova Then Dato(859) = "XX-XX"
        If Dato(859) <> "-" Then
            n = InStr(1, Dato(859), "-")
            If n > 0 Then
                If Mid(Dato(859), 1, n - 1) = "0" Then
                    Dato(859) = ""
                End If
                APDFDocument2.ShowTextAt(291, riga, Mid(Dato(859), 1, n - 1))
            End If
            If n < Len(Dato(859)) Then
                If Trim(Mid(Dato(859), n + 1, 255)) = "0" Then
                    Dato(859) = ""
                End If
                APDFDocument2.ShowTextAt(310, riga, Trim(Mid(Dato(859), n + 1, 255)))
            End If
        End If

        If Dato(860) = "0" Then Dato(860) = ""
        APDFDocument2.ShowTextAt(342, riga, Dato(860))
        APDFDocument2.ShowTextAt(416, riga, FormattaADestra(Dato(861), 11, 2))
        APDFDocument2.ShowTextAt(496, riga, FormattaADestra(Dato(862), 11, 2))

        ' Entries 863 to 865 are short values printed exactly as stored at x positions only 15 to
        ' 21 units apart.
        riga = 545
        APDFDocument2.ShowTextAt(133, riga, Dato(863))
        APDFDocument2.ShowTextAt(154, riga, Dato(864))
        APDFDocument2.ShowTextAt(169, riga, Dato(865))
        APDFDocument2.ShowTextAt(215, riga, FormattaADestra(Dato(866), 11, 2))
        APDFDocument2.ShowTextAt(415, riga, Dato(867))
        APDFDocument2.ShowTextAt(476, riga, FormattaADestra(Dato(868), 11, 2))

        riga = 595
        APDFDocument2.ShowTextAt(135, riga, FormattaADestra(Dato(869), 11, 2))
        APDFDocument2.ShowTextAt(225, riga, Dato(870))
        APDFDocument2.ShowTextAt(254, riga, FormattaADestra(Dato(871), 11, 2))
        APDFDocument2.ShowTextAt(342, riga, Dato(872))
        APDFDocument2.ShowTextAt(418, riga, Dato(873))

        riga = 651
        APDFDocument2.ShowTextAt(132, riga, Dato(874))
        ' Entry 875 shares row 651 with entry 874, which is printed exactly as stored just to its
        ' left.
        If Prova Then Dato(875) = "XX-XX"
        If Dato(875) <> "-" Then
            n = InStr(1, Dato(875), "-")
            If n > 0 Then
                If Mid(Dato(875), 1, n - 1) = "0" Then
                    Dato(875) = ""
                End If
                APDFDocument2.ShowTextAt(193, riga, Mid(Dato(875), 1, n - 1))
            End If
            If n < Len(Dato(875)) Then
                If Trim(Mid(Dato(875), n + 1, 255)) = "0" Then
                    Dato(875) = ""
                End If
                APDFDocument2.ShowTextAt(217, riga, Trim(Mid(Dato(875), n + 1, 255)))
            End If
        End If

        APDFDocument2.ShowTextAt(296, riga, FormattaADestra(Dato(876), 11, 2))
        APDFDocument2.ShowTextAt(421, riga, Dato(877))
        APDFDocument2.ShowTextAt(482, riga, FormattaADestra(Dato(878), 11, 2))

        riga = 678
        APDFDocument2.ShowTextAt(135, riga, Dato(879))
        APDFDocument2.ShowTextAt(203, riga, Dato(880))
        ' Only entry 881 on this row is blanked when it is "0"; entries 879 and 880 are printed
        ' exactly as stored.
        If Dato(881) = "0" Then Dato(881) = ""
        APDFDocument2.ShowTextAt(421, riga, Dato(881))
        APDFDocument2.ShowTextAt(482, riga, FormattaADestra(Dato(882), 11, 2))

        riga = 736
        ' The last dash-split field uses boxes at x 133 and 155; the amount printed next at x 170
        ' starts just after them.
        If Prova Then Dato(883) = "XX-XX"
        If Dato(883) <> "-" Then
            n = InStr(1, Dato(883), "-")
            If n > 0 Then
                If Mid(Dato(883), 1, n - 1) = "0" Then
                    Dato(883) = ""
                End If
                APDFDocument2.ShowTextAt(133, riga, Mid(Dato(883), 1, n - 1))
            End If
            If n < Len(Dato(883)) Then
                If Trim(Mid(Dato(883), n + 1, 255)) = "0" Then
                    Dato(883) = ""
                End If
                APDFDocument2.ShowTextAt(155, riga, Trim(Mid(Dato(883), n + 1, 255)))
            End If
        End If

        APDFDocument2.ShowTextAt(170, riga, FormattaADestra(Dato(884), 11, 2))
        APDFDocument2.ShowTextAt(282, riga, Dato(885))
        APDFDocument2.ShowTextAt(312, riga, FormattaADestra(Dato(886), 11, 2))
        APDFDocument2.ShowTextAt(409, riga, Dato(887))
        APDFDocument2.ShowTextAt(453, riga, FormattaADestra(Dato(888), 11, 2))
        If Prova Then Dato(889) = "1"
        If Len(Dato(889)) = 0 Then Dato(889) = "0"
        ' The flag at the end of row 736 follows the same default-then-convert steps as the other
        ' flags.
        APDFDocument2.ShowTextAt(544, riga, DaBooleanAX(CBool(Dato(889))))

        riga = 783
        ' Entry 891 is blanked before entry 890 is printed; the two entries are independent, so
        ' this order does not change the result.
        If Dato(891) = "0" Then Dato(891) = ""
        APDFDocument2.ShowTextAt(135, riga, FormattaADestra(Dato(890), 11, 2))
        APDFDocument2.ShowTextAt(240, riga, Dato(891))
        APDFDocument2.ShowTextAt(389, riga, FormattaADestra(Dato(892), 11, 2))
        APDFDocument2.ShowTextAt(483, riga, FormattaADestra(Dato(893), 11, 2))


        ' SalvaFile receives the filled document, so every ShowTextAt above must come before this
        ' call for its text to appear in the saved sheet.
        SalvaFile(APDFDocument2)


    End Sub

End Class
