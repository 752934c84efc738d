' Fills page 7 of a PDF form by opening the "7.pdf" template under PathModelli and writing text at
' fixed coordinates in a monospaced font. The tax code and the one- or two-digit module number go
' at the top, then amounts and codes from Dato (indices 511 to 706), then a 67-cell grid from
' DatoG. Amounts go through FormattaADestra, certain fields that hold exactly "0" are blanked, and
' flags are printed through DaBooleanAX. The finished document is handed to SalvaFile as the last
' step. Option Strict Off is needed because the grid loop tests a String directly as a Boolean.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.io


Partial Public Class clsStampaModelloOrdinario


    ''' <summary>
    ''' Dato must reach index 706 and DatoG index 67, or an IndexOutOfRangeException is raised
    ''' part-way through drawing. The arrays are passed by reference value, so the blanking and "X"
    ''' conversions below are written into the caller's arrays and stay visible after the call
    ''' returns.
    ''' </summary>
    Public Sub CreaFoglio7(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String, ByVal DatoG() As String) ' CASELLE PROGRESSIVO E CODICE MODULO - NON FILTRATA

        Dim DatiTXT As New PDFCreatorPilotLib.PDFDocument4
        Dim FontId As Integer
        Dim j As Short
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""

        DatiTXT.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        ' Every coordinate below is tied to the layout of this template, so moving a box on the
        ' template means changing the matching numbers here.
        DatiTXT.Open(PathModelli & "\7.pdf", "")

        ' A fixed-width font gives every character the same width, so strings of equal length take
        ' equal space; the font must be selected before the first ShowTextAt.
        FontId = DatiTXT.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)

        DatiTXT.UseFont(FontId, 8)


        DatiTXT.ShowTextAt(128, 27, CF)

        ' The module digits fill two separate boxes: "12" puts "1" at x 544 and "2" at x 560,
        ' while a single digit such as "3" goes only in the right box at 560. An empty value or
        ' one longer than two characters prints nothing.
        If Len(MODULO) = 2 Then
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            DatiTXT.ShowTextAt(544, 27, Modulo1)
            DatiTXT.ShowTextAt(560, 27, Modulo2)
        ElseIf Len(MODULO) = 1 Then
            Modulo1 = Mid(MODULO, 1, 1)
            DatiTXT.ShowTextAt(560, 27, Modulo1)
        End If

        ' *****************************ERRORE IVA 704******************************

        DatiTXT.ShowTextAt(134, 88, (FormattaADestra(Dato(511), 13, 2)))
        DatiTXT.ShowTextAt(253, 88, (FormattaADestra(Dato(512), 13, 2)))
        DatiTXT.ShowTextAt(369, 88, (FormattaADestra(Dato(513), 13, 2)))
        DatiTXT.ShowTextAt(483, 88, (FormattaADestra(Dato(514), 13, 2)))

        ' Unlike its neighbours, this value is printed exactly as received, with no
        ' FormattaADestra formatting.
        DatiTXT.ShowTextAt(134, 124, Dato(515))
        DatiTXT.ShowTextAt(253, 124, (FormattaADestra(Dato(516), 13, 2)))
        DatiTXT.ShowTextAt(369, 124, (FormattaADestra(Dato(517), 13, 2)))
        DatiTXT.ShowTextAt(483, 124, (FormattaADestra(Dato(518), 13, 2)))

        DatiTXT.ShowTextAt(134, 148, (FormattaADestra(Dato(519), 13, 2)))
        DatiTXT.ShowTextAt(253, 148, (FormattaADestra(Dato(520), 13, 2)))
        DatiTXT.ShowTextAt(364, 148, Dato(521))
        DatiTXT.ShowTextAt(422, 148, (FormattaADestra(Dato(522), 13, 2)))

        DatiTXT.ShowTextAt(134, 196, (FormattaADestra(Dato(531), 13, 2)))
        DatiTXT.ShowTextAt(225, 196, (FormattaADestra(Dato(532), 13, 2)))
        DatiTXT.ShowTextAt(313, 196, (FormattaADestra(Dato(533), 13, 2)))
        DatiTXT.ShowTextAt(400, 196, (FormattaADestra(Dato(534), 13, 2)))
        DatiTXT.ShowTextAt(489, 196, (FormattaADestra(Dato(535), 13, 2)))

        DatiTXT.ShowTextAt(134, 220, Dato(536))
        ' Only the exact string "0" is blanked, so a value such as "00" or " 0" would still print;
        ' the same rule repeats for the other code fields below.
        If Dato(537) = "0" Then Dato(537) = ""
        DatiTXT.ShowTextAt(361, 220, Dato(537))
        DatiTXT.ShowTextAt(400, 220, (FormattaADestra(Dato(538), 13, 2)))
        DatiTXT.ShowTextAt(489, 220, (FormattaADestra(Dato(539), 13, 2)))

        DatiTXT.ShowTextAt(134, 242, (FormattaADestra(Dato(540), 13, 2)))
        DatiTXT.ShowTextAt(225, 242, (FormattaADestra(Dato(541), 13, 2)))
        DatiTXT.ShowTextAt(313, 242, (FormattaADestra(Dato(542), 13, 2)))
        DatiTXT.ShowTextAt(400, 242, (FormattaADestra(Dato(543), 13, 2)))

        DatiTXT.ShowTextAt(134, 268, (FormattaADestra(Dato(544), 13, 2)))
        DatiTXT.ShowTextAt(225, 268, (FormattaADestra(Dato(545), 13, 2)))
        DatiTXT.ShowTextAt(313, 268, (FormattaADestra(Dato(546), 13, 2)))

        DatiTXT.ShowTextAt(134, 292, (FormattaADestra(Dato(547), 13, 2)))
        DatiTXT.ShowTextAt(225, 292, (FormattaADestra(Dato(548), 13, 2)))
        DatiTXT.ShowTextAt(313, 292, (FormattaADestra(Dato(549), 13, 2)))
        DatiTXT.ShowTextAt(400, 292, (FormattaADestra(Dato(550), 13, 2)))

        If Dato(551) = "0" Then Dato(551) = ""
        DatiTXT.ShowTextAt(134, 330, Dato(551))
        ' This row uses a width of 11 instead of 13, presumably to match narrower boxes on the
        ' template.
        DatiTXT.ShowTextAt(164, 330, (FormattaADestra(Dato(552), 11, 2)))
        '7CASELLA - TOTALE TOTALE IN UTILE VIENE ESPOSTO SULLA 765 e non si stampa sul 7 se non si tratta di credito

        If Dato(553) = "0" Then Dato(553) = ""
        DatiTXT.ShowTextAt(243, 330, Dato(553))
        DatiTXT.ShowTextAt(272, 330, (FormattaADestra(Dato(554), 11, 2)))

        ' This row uses a width of 15 and the next row uses 13 and 8, so the width argument
        ' changes from box to box.
        DatiTXT.ShowTextAt(134, 364, (FormattaADestra(Dato(561), 15, 2)))
        DatiTXT.ShowTextAt(245, 364, (FormattaADestra(Dato(562), 15, 2)))
        DatiTXT.ShowTextAt(360, 364, (FormattaADestra(Dato(563), 15, 2)))
        DatiTXT.ShowTextAt(460, 364, (FormattaADestra(Dato(564), 15, 2)))

        DatiTXT.ShowTextAt(134, 388, (FormattaADestra(Dato(565), 13, 2)))
        DatiTXT.ShowTextAt(245, 388, (FormattaADestra(Dato(566), 8, 2)))

        If Dato(571) = "0" Then Dato(571) = ""
        DatiTXT.ShowTextAt(134, 424, Dato(571))
        DatiTXT.ShowTextAt(184, 424, (FormattaADestra(Dato(572), 11, 2)))
        DatiTXT.ShowTextAt(266, 424, (FormattaADestra(Dato(573), 11, 2)))
        DatiTXT.ShowTextAt(346, 424, (FormattaADestra(Dato(574), 11, 2)))
        DatiTXT.ShowTextAt(426, 424, (FormattaADestra(Dato(575), 11, 2)))
        DatiTXT.ShowTextAt(501, 424, (FormattaADestra(Dato(576), 11, 2)))

        If Dato(577) = "0" Then Dato(577) = ""
        DatiTXT.ShowTextAt(134, 446, Dato(577))
        DatiTXT.ShowTextAt(184, 446, (FormattaADestra(Dato(578), 11, 2)))
        DatiTXT.ShowTextAt(266, 446, (FormattaADestra(Dato(579), 11, 2)))
        DatiTXT.ShowTextAt(346, 446, (FormattaADestra(Dato(580), 11, 2)))
        DatiTXT.ShowTextAt(426, 446, (FormattaADestra(Dato(581), 11, 2)))
        DatiTXT.ShowTextAt(501, 446, (FormattaADestra(Dato(582), 11, 2)))


        DatiTXT.ShowTextAt(134, 496, (FormattaADestra(Dato(583), 11, 2)))
        DatiTXT.ShowTextAt(234, 496, (FormattaADestra(Dato(584), 11, 2)))
        DatiTXT.ShowTextAt(338, 496, Dato(585))
        DatiTXT.ShowTextAt(534, 496, Dato(586))

        DatiTXT.ShowTextAt(134, 532, (FormattaADestra(Dato(587), 11, 2)))
        DatiTXT.ShowTextAt(230, 532, (FormattaADestra(Dato(588), 11, 2)))
        DatiTXT.ShowTextAt(322, 532, (FormattaADestra(Dato(589), 11, 2)))
        DatiTXT.ShowTextAt(416, 532, (FormattaADestra(Dato(590), 11, 2)))
        DatiTXT.ShowTextAt(510, 532, (FormattaADestra(Dato(591), 11, 2)))

        DatiTXT.ShowTextAt(134, 556, Dato(601))
        ' *****************Errore 602
        If Prova = True Then Dato(602) = "1"


        ' CBool("") raises InvalidCastException, so an empty flag is replaced with "0" first;
        ' CBool then reads "0" as False and "1" as True, and any non-numeric text other than
        ' "True" or "False" still raises an exception.
        If Len(Dato(602)) = 0 Then Dato(602) = "0"
        DatiTXT.ShowTextAt(382, 556, (DaBooleanAX(CBool(Dato(602)))))

        ' *************************************************************

        For j = 1 To 67

            ' This loop normalises the grid before any of it is drawn. The first case blanks code
            ' cells that hold exactly "0". The second case turns flag cells into "X" or blank: "1"
            ' becomes "X", "0" becomes "", and "X" and "" are left unchanged. Indices in neither
            ' list are printed as received.
            Select Case j

                Case 3, 7, 8, 9, 15, 16, 17, 23, 24, 25, 31, 32, 33, 39, 40, 41, 47, 48, 49, 55, 56, 57, 63, 64, 65
                    If DatoG(j) = "0" Then DatoG(j) = ""

                Case 1, 10, 18, 26, 34, 42, 50, 58, 66
                    If Len(DatoG(j)) > 0 Then
                        If DatoG(j) <> "X" Then
                            ' This line relies on an implicit String-to-Boolean conversion, which
                            ' compiles only because Option Strict is Off; text such as "abc"
                            ' raises InvalidCastException here.
                            If DatoG(j) Then
                                DatoG(j) = "X"
                            Else
                                DatoG(j) = ""
                            End If
                        End If
                    End If
            End Select
        Next j


        ' Each grid row has its own y value. The row at 590 has three cells (1 to 3), the row at
        ' 602 has seven cells (4 to 10, with no cell at x 176), and each row from 615 to 686 holds
        ' eight cells (11 to 66). Cell 67 stands alone at y 698.
        DatiTXT.ShowTextAt(140, 590, DatoG(1))
        DatiTXT.ShowTextAt(242, 590, DatoG(2))
        DatiTXT.ShowTextAt(435, 590, DatoG(3))

        DatiTXT.ShowTextAt(140, 602, DatoG(4))
        DatiTXT.ShowTextAt(214, 602, DatoG(5))
        DatiTXT.ShowTextAt(242, 602, DatoG(6))
        DatiTXT.ShowTextAt(435, 602, DatoG(7))
        DatiTXT.ShowTextAt(473, 602, DatoG(8))
        ' The cells at x 500 (9, 17, 25 and so on up to 65) are in the "0"-blanking list, so a "0"
        ' reaches FormattaADestra as an empty string.
        DatiTXT.ShowTextAt(500, 602, FormattaADestra(DatoG(9), 1, 3))
        DatiTXT.ShowTextAt(545, 602, DatoG(10))

        DatiTXT.ShowTextAt(140, 615, DatoG(11))
        DatiTXT.ShowTextAt(176, 615, DatoG(12))
        DatiTXT.ShowTextAt(214, 615, DatoG(13))
        DatiTXT.ShowTextAt(242, 615, DatoG(14))
        DatiTXT.ShowTextAt(435, 615, DatoG(15))
        DatiTXT.ShowTextAt(473, 615, DatoG(16))
        DatiTXT.ShowTextAt(500, 615, FormattaADestra(DatoG(17), 1, 3))
        DatiTXT.ShowTextAt(545, 615, DatoG(18))

        DatiTXT.ShowTextAt(140, 626, DatoG(19))
        DatiTXT.ShowTextAt(176, 626, DatoG(20))
        DatiTXT.ShowTextAt(214, 626, DatoG(21))
        DatiTXT.ShowTextAt(242, 626, DatoG(22))
        DatiTXT.ShowTextAt(435, 626, DatoG(23))
        DatiTXT.ShowTextAt(473, 626, DatoG(24))
        DatiTXT.ShowTextAt(500, 626, FormattaADestra(DatoG(25), 1, 3))
        DatiTXT.ShowTextAt(545, 626, DatoG(26))

        DatiTXT.ShowTextAt(140, 638, DatoG(27))
        DatiTXT.ShowTextAt(176, 638, DatoG(28))
        DatiTXT.ShowTextAt(214, 638, DatoG(29))
        DatiTXT.ShowTextAt(242, 638, DatoG(30))
        DatiTXT.ShowTextAt(435, 638, DatoG(31))
        DatiTXT.ShowTextAt(473, 638, DatoG(32))
        DatiTXT.ShowTextAt(500, 638, FormattaADestra(DatoG(33), 1, 3))
        DatiTXT.ShowTextAt(545, 638, DatoG(34))

        DatiTXT.ShowTextAt(140, 650, DatoG(35))
        DatiTXT.ShowTextAt(176, 650, DatoG(36))
        DatiTXT.ShowTextAt(214, 650, DatoG(37))
        DatiTXT.ShowTextAt(242, 650, DatoG(38))
        DatiTXT.ShowTextAt(435, 650, DatoG(39))
        DatiTXT.ShowTextAt(473, 650, DatoG(40))
        DatiTXT.ShowTextAt(500, 650, FormattaADestra(DatoG(41), 1, 3))
        DatiTXT.ShowTextAt(545, 650, DatoG(42))

        DatiTXT.ShowTextAt(140, 661, DatoG(43))
        DatiTXT.ShowTextAt(176, 661, DatoG(44))
        DatiTXT.ShowTextAt(214, 661, DatoG(45))
        DatiTXT.ShowTextAt(242, 661, DatoG(46))
        DatiTXT.ShowTextAt(435, 661, DatoG(47))
        DatiTXT.ShowTextAt(473, 661, DatoG(48))
        DatiTXT.ShowTextAt(500, 661, FormattaADestra(DatoG(49), 1, 3))
        DatiTXT.ShowTextAt(545, 661, DatoG(50))

        DatiTXT.ShowTextAt(140, 673, DatoG(51))
        DatiTXT.ShowTextAt(176, 673, DatoG(52))
        DatiTXT.ShowTextAt(214, 673, DatoG(53))
        DatiTXT.ShowTextAt(242, 673, DatoG(54))
        DatiTXT.ShowTextAt(435, 673, DatoG(55))
        DatiTXT.ShowTextAt(473, 673, DatoG(56))
        DatiTXT.ShowTextAt(500, 673, FormattaADestra(DatoG(57), 1, 3))
        DatiTXT.ShowTextAt(545, 673, DatoG(58))

        DatiTXT.ShowTextAt(140, 686, DatoG(59))
        DatiTXT.ShowTextAt(176, 686, DatoG(60))
        DatiTXT.ShowTextAt(214, 686, DatoG(61))
        DatiTXT.ShowTextAt(242, 686, DatoG(62))
        DatiTXT.ShowTextAt(435, 686, DatoG(63))
        DatiTXT.ShowTextAt(473, 686, DatoG(64))
        DatiTXT.ShowTextAt(500, 686, FormattaADestra(DatoG(65), 1, 3))
        DatiTXT.ShowTextAt(545, 686, DatoG(66))

        DatiTXT.ShowTextAt(388, 698, DatoG(67))

        ' *****************************************************************
        ' ***********QUADRO VE******************************************************

        DatiTXT.ShowTextAt(134, 721, Dato(701))
        ' Both VE codes follow the same rule, where an exact "0" is printed as an empty box.
        If Dato(702) = "0" Then Dato(702) = ""
        DatiTXT.ShowTextAt(228, 721, Dato(702))

        If Dato(703) = "0" Then Dato(703) = ""
        DatiTXT.ShowTextAt(300, 721, Dato(703))

        DatiTXT.ShowTextAt(360, 721, (FormattaADestra(Dato(704), 11, 2)))

        ' *****************QUADRO VF**********************************************

        DatiTXT.ShowTextAt(134, 747, Dato(705)) 'VF4

        ' As for Dato(602), an empty flag becomes "0", which CBool reads as False.
        If Len(Dato(706)) = 0 Then Dato(706) = "0"
        DatiTXT.ShowTextAt(350, 747, (DaBooleanAX(CBool(Dato(706))))) 'VF5

        ' SalvaFile is called last so that every piece of text drawn above is already on the
        ' document when it is handed over.
        SalvaFile(DatiTXT)

    End Sub

End Class
