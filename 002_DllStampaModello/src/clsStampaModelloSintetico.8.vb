Imports PDFCreatorPilotLib

Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' The sheet of one H row, from template 6.pdf: Dato holds the AU001 values at the index of
    ''' their suffix, 1 to 138, with the layout of the ordinary form's sheet 12.
    ''' </summary>
    Public Sub CreaFoglio6(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        Dim oPDF As PDFCreatorPilotLib.PDFDocument4 = New PDFCreatorPilotLib.PDFDocument4Class()
        Dim idText As Integer
        Dim k As Short = 0
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""
        Dim Offset As Integer = 0

        oPDF.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        oPDF.Open(PathModelli & "\6.pdf", "")

        'Apro il Font
        idText = oPDF.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        oPDF.UseFont(idText, 8)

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

        oPDF.ShowTextAt(131, Offset, Dato(1))

        Offset = 146

        oPDF.ShowTextAt(168, Offset, Dato(2))
        If Prova Then Dato(3) = "1"
        ' Dato(3) must be text that CBool accepts, such as "0", "1", "True" or "False".
        oPDF.ShowTextAt(225, Offset, DaBooleanAX(CBool(Dato(3))))
        ' Amounts on this page are padded to 18 characters. The lower rows use 13 or 11
        ' characters, to match their narrower boxes.
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(4), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(5), 18, 2))

        Offset = 183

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

        Offset = 363

        ' Dato(29), Dato(30), Dato(32) and Dato(33) are printed as given, not as amounts.
        oPDF.ShowTextAt(168, Offset, Dato(29))
        oPDF.ShowTextAt(312, Offset, Dato(30))

        Offset = 398

        oPDF.ShowTextAt(168, Offset, Dato(32))
        oPDF.ShowTextAt(312, Offset, Dato(33))

        Offset = 435

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(34), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(35), 18, 2))
        If Prova Then Dato(36) = "1"
        ' Dato(36) has the same rule as Dato(3): it must convert with CBool.
        oPDF.ShowTextAt(464, Offset, DaBooleanAX(CBool(Dato(36))))

        Offset = 471

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(37), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(38), 18, 2))
        oPDF.ShowTextAt(466, Offset, FormattaADestra(Dato(39), 18, 2))

        Offset = 508

        oPDF.ShowTextAt(168, Offset, FormattaADestra(Dato(41), 18, 2))
        oPDF.ShowTextAt(312, Offset, FormattaADestra(Dato(42), 18, 2))

        Offset = 534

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

        oPDF.ShowTextAt(140, Offset, Dato(71))
        oPDF.ShowTextAt(291, Offset, Dato(72))
        oPDF.ShowTextAt(444, Offset, Dato(73))

        Offset = 685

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

        oPDF.ShowTextAt(157, Offset, FormattaADestra(Dato(131), 11, 2))
        oPDF.ShowTextAt(257, Offset, FormattaADestra(Dato(132), 11, 2))
        oPDF.ShowTextAt(396, Offset, FormattaADestra(Dato(133), 11, 2))
        oPDF.ShowTextAt(490, Offset, FormattaADestra(Dato(134), 11, 2))

        Offset = 796

        oPDF.ShowTextAt(157, Offset, FormattaADestra(Dato(135), 11, 2))
        oPDF.ShowTextAt(257, Offset, FormattaADestra(Dato(136), 11, 2))
        oPDF.ShowTextAt(396, Offset, FormattaADestra(Dato(137), 11, 2))
        oPDF.ShowTextAt(490, Offset, FormattaADestra(Dato(138), 11, 2))

        SalvaFile(oPDF)
    End Sub

End Class
