' Fills in two pre-printed PDF templates, sheets 4 and 5 of a form, by opening each template and
' writing strings from a sparse Dato array at fixed page coordinates. Both methods follow the same
' order: create the document, set license data, open the template, select the font, stamp the
' header, write the fields, then hand the document to SalvaFile. Sheet 4 reads Dato indexes 1 to
' 167 and sheet 5 reads 261 to 399, so the caller can share one array and must size it past the
' highest index read. Both methods write some placeholder values back into that array, which the
' caller sees afterwards. The class-level Prova flag overrides some inputs so that the checkbox
' and date positions show up on the sheet.
Imports PDFCreatorPilotLib
Imports ADODB
Partial Public Class clsStampaModelloOrdinario



#Region "Modello 4"
    ''' <summary>
    ''' Writes sheet 4 from Dato. An array smaller than 168 elements throws IndexOutOfRangeException
    ''' when the first missing index is read, and any text already drawn is not saved. Although Dato
    ''' is passed ByVal, it still refers to the caller's array, so changes made here, such as
    ''' blanking "0", stay in the caller's data.
    ''' </summary>
    Public Sub CreaFoglio4(ByVal Dato() As String, PROGRESSIVO As String, MODULO As String, CF As String)
        Dim myPDFDoc As PDFCreatorPilotLib.PDFDocument4
        Dim myFont As Integer
        Dim MOD1 As String = ""
        Dim MOD2 As String = ""
        ' Each call builds its own document object, so nothing is shared between CreaFoglio4 and
        ' CreaFoglio5 except the class members they read.
        myPDFDoc = New PDFCreatorPilotLib.PDFDocument4


        ' The license is set before Open so that the library is configured before the template
        ' loads.
        myPDFDoc.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        ' The template is "4.pdf" under PathModelli. Text drawn below is placed over the
        ' template's existing page at the given coordinates.
        myPDFDoc.Open(PathModelli & "\4.pdf", "")


        ' Every ShowTextAt call below uses this one font at 8 points. Changing the size would move
        ' text in relation to the template's printed boxes.
        myFont = myPDFDoc.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        myPDFDoc.UseFont(myFont, 8)

        ' The header is drawn the same way on both sheets: CF at (128, 27) and the MODULO
        ' characters further along the same line.
        myPDFDoc.ShowTextAt(128, 27, CF)

        ' MODULO is split into two single-character cells. For "12", "1" goes to x=544 and "2"
        ' goes to x=560. Lengths other than 1 or 2, including an empty string, print nothing.
        If Len(MODULO) = 2 Then

            MOD1 = Mid(MODULO, 1, 1)
            MOD2 = Mid(MODULO, 2, 1)
            myPDFDoc.ShowTextAt(544, 27, MOD1)
            myPDFDoc.ShowTextAt(560, 27, MOD2)

        ElseIf Len(MODULO) = 1 Then

            ' A single character is placed in the right-hand cell at 560, so "7" lines up under
            ' the units position used by the two-character case.
            MOD1 = Mid(MODULO, 1, 1)
            myPDFDoc.ShowTextAt(560, 27, MOD1)

        End If

        ''TESTA

        ' EPREC       ----- 5.1.1
        myPDFDoc.ShowTextAt(132, 101, FormattaADestra(Dato(1), 18, 2))
        ' Quota2                       ----- 5.1.2
        myPDFDoc.ShowTextAt(242, 101, FormattaADestra(Dato(2), 18, 2))

        ' Quota3                       ----- 5.1.3
        myPDFDoc.ShowTextAt(352, 101, FormattaADestra(Dato(3), 18, 2))
        'Quota 4
        myPDFDoc.ShowTextAt(462, 101, FormattaADestra(Dato(4), 18, 2))
        ' AUMENTO_MINIMO                ----- 6.1.4

        myPDFDoc.ShowTextAt(132, 148, FormattaADestra(Dato(5), 18, 2))

        ' COEFF_AUMENTO              ----- 4.1.2

        myPDFDoc.ShowTextAt(242, 148, Dato(6))

        ' COEFF_DIMINUZIONE              ----- 4.1.2
        If Dato(7) = "0" Then Dato(7) = ""
        ' Dato(7) holding exactly "0" is cleared first, so a zero leaves the box blank. Values
        ' such as "0,00" or "00" do not match and still print.
        myPDFDoc.ShowTextAt(290, 148, (Dato(7)))


        ' DECORRENZA INCREM              ----- 5.1.5
        ' 5.1.5
        If Prova = True Then Dato(8) = Now
        ' Both tests must pass before anything prints. An empty value or text that IsDate rejects
        ' leaves the date boxes blank without an error.
        If Len(Dato(8)) > 0 Then

            If IsDate(Dato(8)) Then
                ' Day and month are padded to two digits by the "00" format, so day 5 and month 3
                ' print as "05" and "03" in their separate cells.
                myPDFDoc.ShowTextAt(342, 148, Format(CDate(Dato(8)).Day, "00"))
                myPDFDoc.ShowTextAt(366, 148, Format(CDate(Dato(8)).Month, "00"))
                ' The year is an Integer passed where text is expected and relies on implicit
                ' conversion. It prints as four digits for any normal year.
                myPDFDoc.ShowTextAt(380, 148, CDate(Dato(8)).Year)
            End If
        End If


        ' 5.1.6
        If Prova = True Then Dato(9) = Now
        If Len(Dato(9)) > 0 Then

            If IsDate(Dato(9)) Then
                myPDFDoc.ShowTextAt(428, 148, Format(CDate(Dato(9)).Day, "00"))
                myPDFDoc.ShowTextAt(450, 148, Format(CDate(Dato(9)).Month, "00"))
                myPDFDoc.ShowTextAt(476, 148, CDate(Dato(9)).Year)
            End If
        End If


        ' Dato(10) goes to DaBooleanAX as it stands. Unlike Dato(52), Dato(123) and Dato(128), it
        ' gets no "0" default for an empty value.
        myPDFDoc.ShowTextAt(514, 148, DaBooleanAX(Dato(10)))
        ' PERIODO_INCREM_AUMENTO    ----- 4.1.6
        If Dato(11) = "0" Then Dato(11) = ""
        myPDFDoc.ShowTextAt(542, 148, Dato(11))

        'foglio4

        ' 5.1.7.a.1
        myPDFDoc.ShowTextAt(132, 184, FormattaADestra(Dato(21), 13, 2))

        ' 5.1.7.a.2
        myPDFDoc.ShowTextAt(220, 184, FormattaADestra(Dato(22), 13, 2))

        ' 5.1.7.a.3
        myPDFDoc.ShowTextAt(310, 184, FormattaADestra(Dato(23), 13, 2))

        ' 5.1.7.a.4
        myPDFDoc.ShowTextAt(396, 184, FormattaADestra(Dato(24), 13, 2))

        ' 5.1.7.b.1
        myPDFDoc.ShowTextAt(132, 220, FormattaADestra(Dato(25), 13, 2))

        ' 5.1.7.b.2
        myPDFDoc.ShowTextAt(220, 220, FormattaADestra(Dato(26), 13, 2))

        ' 5.1.7.b.3
        myPDFDoc.ShowTextAt(310, 220, FormattaADestra(Dato(27), 13, 2))

        ' 5.1.7.b.4
        myPDFDoc.ShowTextAt(396, 220, FormattaADestra(Dato(28), 13, 2))

        ' 5.1.7.b.5
        myPDFDoc.ShowTextAt(485, 220, FormattaADestra(Dato(29), 13, 2))

        ' 5.1.7.c.1
        myPDFDoc.ShowTextAt(132, 256, FormattaADestra(Dato(30), 13, 2))

        ' 5.1.7.c.2
        myPDFDoc.ShowTextAt(220, 256, FormattaADestra(Dato(31), 13, 2))

        ' 5.1.7.c.3
        myPDFDoc.ShowTextAt(310, 256, FormattaADestra(Dato(32), 13, 2))

        ' 5.1.7.d.1
        myPDFDoc.ShowTextAt(132, 292, FormattaADestra(Dato(33), 13, 2))

        ' 5.1.7.d.2
        myPDFDoc.ShowTextAt(220, 292, FormattaADestra(Dato(34), 13, 2))

        ' 5.1.7.d.3
        myPDFDoc.ShowTextAt(310, 292, FormattaADestra(Dato(35), 13, 2))

        ' 5.1.7.d.4
        myPDFDoc.ShowTextAt(396, 292, FormattaADestra(Dato(36), 13, 2))


        ' 5.1.8
        '5.1.8.a

        If Prova = True Then Dato(51) = "1"
        ' Dato(51) is printed raw with no formatting. With Prova on, it is forced to "1".
        myPDFDoc.ShowTextAt(132, 319, Dato(51))

        '5.1.8.b
        'tab5.1.8.a.1
        If Prova = True Then Dato(52) = "1"
        ' An empty value is replaced by "0" before the conversion, so DaBooleanAX always receives
        ' a non-empty string here. The replacement is also written back into the caller's array.
        If Len(Dato(52)) = 0 Then Dato(52) = "0"
        myPDFDoc.ShowTextAt(175, 319, DaBooleanAX(Dato(52)))

        '5.1.8.a.ss1
        myPDFDoc.ShowTextAt(218, 315, DaBooleanAX(Dato(53)))

        '5.1.8.a.ss2
        myPDFDoc.ShowTextAt(258, 315, DaBooleanAX(Dato(54)))


        ' Viaggi da A
        ' 5.2.1.f1.1*
        myPDFDoc.ShowTextAt(132, 340, FormattaADestra(Dato(61), 13, 2))
        ' 5.2.1.f1.2*
        myPDFDoc.ShowTextAt(220, 340, FormattaADestra(Dato(62), 13, 2))

        ' 5.2.1.f2.1*
        myPDFDoc.ShowTextAt(310, 340, FormattaADestra(Dato(63), 13, 2))


        ' 5.2.1.f3.1*
        myPDFDoc.ShowTextAt(396, 340, FormattaADestra(Dato(64), 18, 2))

        ' Viaggi da B
        ' 5.2.1.f1.1*
        myPDFDoc.ShowTextAt(132, 376, FormattaADestra(Dato(71), 13, 2))
        ' 5.2.1.f1.2*
        myPDFDoc.ShowTextAt(220, 376, FormattaADestra(Dato(72), 13, 2))
        ' 5.2.1.f2.1*
        myPDFDoc.ShowTextAt(310, 376, FormattaADestra(Dato(73), 13, 2))

        ' 5.2.1.f3.1*
        myPDFDoc.ShowTextAt(396, 376, FormattaADestra(Dato(74), 18, 2))

        ' DEC_IMP_TRASP_FAM       ----- 5.2.2.l
        If Dato(75) = "0" Then Dato(75) = ""
        ' Dato(75) follows the same zero-blanking rule as Dato(7).
        myPDFDoc.ShowTextAt(515, 376, Dato(75))

        ' Viaggi da C
        ' 5.2.1.f1.1*
        myPDFDoc.ShowTextAt(132, 413, FormattaADestra(Dato(81), 13, 2))
        ' 5.2.1.f1.2*
        myPDFDoc.ShowTextAt(220, 413, FormattaADestra(Dato(82), 13, 2))
        ' 5.2.1.f2.1*
        myPDFDoc.ShowTextAt(310, 413, FormattaADestra(Dato(83), 13, 2))

        ' 5.2.1.f3.1*
        myPDFDoc.ShowTextAt(396, 413, FormattaADestra(Dato(84), 18, 2))

        ' Dato(85) is printed unchanged, so a "0" here does appear on the sheet.
        myPDFDoc.ShowTextAt(515, 413, Dato(85))


        ' Viaggi da D
        ' 5.2.1.f1.1*
        myPDFDoc.ShowTextAt(132, 448, FormattaADestra(Dato(91), 13, 2))
        ' 5.2.1.f1.2*
        myPDFDoc.ShowTextAt(220, 448, FormattaADestra(Dato(92), 13, 2))
        ' 5.2.1.f2.1*
        myPDFDoc.ShowTextAt(310, 448, FormattaADestra(Dato(93), 13, 2))

        ' 5.2.1.f3.1*
        myPDFDoc.ShowTextAt(396, 448, FormattaADestra(Dato(94), 18, 2))

        'PREPOS
        '  5.2.2.a
        ' .259.1
        myPDFDoc.ShowTextAt(132, 484, FormattaADestra(Dato(106), 13, 2))
        ' .259.2
        myPDFDoc.ShowTextAt(240, 484, FormattaADestra(Dato(107), 13, 2))

        ' 5.2.2.c
        ' CAP\servizi
        myPDFDoc.ShowTextAt(370, 484, FormattaADestra(Dato(111), 13, 2))
        ' UNO-DUE-TRE
        myPDFDoc.ShowTextAt(475, 484, FormattaADestra(Dato(112), 13, 2))

        'PLUS
        ' PREPOS_PERC_INV       ----- 5.2.7
        myPDFDoc.ShowTextAt(132, 520, FormattaADestra(Dato(121), 11, 2))
        ' ALTRE INDENNIT        ----- 5.2.8
        myPDFDoc.ShowTextAt(214, 520, FormattaADestra(Dato(122), 11, 2))
        ' The Prova override runs before the empty check. In test mode, the value reaching
        ' DaBooleanAX is "1" whatever was passed in.
        If Prova = True Then Dato(123) = "1"

        If Len(Dato(123)) = 0 Then Dato(123) = "0"
        ' Dato(123) shares row y=520 with the amounts on either side. The flag sits at x=300,
        ' between the 214 and 338 columns.
        myPDFDoc.ShowTextAt(300, 520, DaBooleanAX(Dato(123)))
        ' Quota Pers           ----- 5.2.9.a.1
        myPDFDoc.ShowTextAt(338, 520, FormattaADestra(Dato(124), 11, 2))
        ' Quota Pers           ----- 5.2.9.a.2
        myPDFDoc.ShowTextAt(424, 520, Dato(125))
        ' Quota Pers           ----- 5.2.9.a.3
        myPDFDoc.ShowTextAt(494, 520, FormattaADestra(Dato(126), 11, 2))
        ' Quota Pers           ----- 5.2.10.a
        myPDFDoc.ShowTextAt(132, 556, FormattaADestra(Dato(127), 11, 2))
        ' Quota Pers           ----- 5.2.10.a
        If Prova = True Then Dato(128) = "1"
        If Len(Dato(128)) = 0 Then Dato(128) = "0"
        myPDFDoc.ShowTextAt(237, 556, DaBooleanAX(Dato(128)))

        ' Quota Pers           ----- 5.2.10.b.1*
        myPDFDoc.ShowTextAt(288, 556, FormattaADestra(Dato(131), 11, 2))
        ' Quota Pers           ----- 5.2.10.b.2*
        myPDFDoc.ShowTextAt(393, 556, FormattaADestra(Dato(132), 11, 2))
        ' Quota Pers           ----- 5.2.10.b.3*
        myPDFDoc.ShowTextAt(494, 556, FormattaADestra(Dato(133), 11, 2))

        'NOTE
        ' 5.2.11.1.1
        myPDFDoc.ShowTextAt(132, 592, FormattaADestra(Dato(141), 13, 2))
        ' 5.2.11.1.2
        myPDFDoc.ShowTextAt(220, 592, FormattaADestra(Dato(142), 13, 2))
        ' 5.2.11.1.3
        myPDFDoc.ShowTextAt(315, 592, FormattaADestra(Dato(143), 13, 2))
        ' 5.2.11.2.1 a
        myPDFDoc.ShowTextAt(132, 628, FormattaADestra(Dato(151), 13, 2))
        ' 5.2.11.2.2 a
        myPDFDoc.ShowTextAt(220, 628, FormattaADestra(Dato(152), 13, 2))
        ' 5.2.11.2.3 a
        myPDFDoc.ShowTextAt(315, 628, FormattaADestra(Dato(153), 13, 2))


        '  5.2.11.3.1
        myPDFDoc.ShowTextAt(132, 652, FormattaADestra(Dato(161), 13, 2))
        ' 5.2.11.3.2
        myPDFDoc.ShowTextAt(220, 652, FormattaADestra(Dato(162), 13, 2))
        ' 5.2.11.3.3
        myPDFDoc.ShowTextAt(315, 652, FormattaADestra(Dato(163), 13, 2))
        '  5.2.11.3.4
        myPDFDoc.ShowTextAt(400, 652, FormattaADestra(Dato(164), 13, 2))

        '  5.2.11.4.1
        myPDFDoc.ShowTextAt(132, 676, FormattaADestra(Dato(166), 13, 2))
        ' 5.2.11.4.2
        myPDFDoc.ShowTextAt(220, 676, FormattaADestra(Dato(167), 13, 2))



        ' SalvaFile receives the finished document. Any text drawn after this call would not be
        ' part of what it gets, so all field writes must come before it.
        SalvaFile(myPDFDoc)

    End Sub

#End Region

#Region "Modello 5"
    ''' <summary>
    ''' Writes sheet 5 in the same sequence as CreaFoglio4 but reads Dato indexes 261 to 399, so the
    ''' array needs at least 400 elements. The same write-back applies: blanked zeros and defaulted
    ''' flags change the caller's array.
    ''' </summary>
    Public Sub CreaFoglio5(ByVal Dato() As String, PROGRESSIVO As String, MODULO As String, CF As String)
        Dim myPDFDoc As PDFCreatorPilotLib.PDFDocument4
        Dim myFont As Integer
        Dim MOD1 As String = ""
        Dim MOD2 As String = ""
        myPDFDoc = New PDFCreatorPilotLib.PDFDocument4


        myPDFDoc.SetLicenseData("YOUR_LICENSE_NAME", "YOUR_LICENSE_KEY")
        ' The template is "5.pdf". The header coordinates below are identical to sheet 4, so both
        ' templates must place CF and the module cells in the same spots.
        myPDFDoc.Open(PathModelli & "\5.pdf", "")


        myFont = myPDFDoc.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        myPDFDoc.UseFont(myFont, 8)

        myPDFDoc.ShowTextAt(128, 27, CF)

        If Len(MODULO) = 2 Then

            MOD1 = Mid(MODULO, 1, 1)
            MOD2 = Mid(MODULO, 2, 1)
            myPDFDoc.ShowTextAt(544, 27, MOD1)
            myPDFDoc.ShowTextAt(560, 27, MOD2)

        ElseIf Len(MODULO) = 1 Then

            MOD1 = Mid(MODULO, 1, 1)
            myPDFDoc.ShowTextAt(560, 27, MOD1)

        End If


        ' 6.1.1
        myPDFDoc.ShowTextAt(134, 76, FormattaADestra(Dato(261), 11, 2))
        ' 6.1.2
        myPDFDoc.ShowTextAt(224, 76, FormattaADestra(Dato(262), 11, 2))
        ' 6.1.3
        myPDFDoc.ShowTextAt(314, 76, FormattaADestra(Dato(263), 13, 2))
        ' 6.1.4
        myPDFDoc.ShowTextAt(417, 76, FormattaADestra(Dato(264), 13, 2))

        ' 6.2.1
        myPDFDoc.ShowTextAt(134, 112, FormattaADestra(Dato(271), 11, 2))
        ' 6.2.2
        myPDFDoc.ShowTextAt(224, 112, FormattaADestra(Dato(272), 11, 2))
        ' 6.2.3
        myPDFDoc.ShowTextAt(314, 112, FormattaADestra(Dato(273), 13, 2))
        ' 6.2.4
        myPDFDoc.ShowTextAt(417, 112, FormattaADestra(Dato(274), 13, 2))
        ' 6.2.5
        If Dato(275) = "0" Then Dato(275) = ""
        ' Dato(275) and Dato(285) are free-text fields in the last column (x=518), with "0" shown
        ' as blank.
        myPDFDoc.ShowTextAt(518, 112, Dato(275))

        ' 6.3.1
        myPDFDoc.ShowTextAt(134, 149, FormattaADestra(Dato(281), 11, 2))
        ' 6.3.2
        myPDFDoc.ShowTextAt(224, 149, FormattaADestra(Dato(282), 11, 2))
        ' 6.3.3
        myPDFDoc.ShowTextAt(314, 149, FormattaADestra(Dato(283), 13, 2))
        ' 6.3.4
        myPDFDoc.ShowTextAt(417, 149, FormattaADestra(Dato(284), 13, 2))
        ' 6.3.5
        If Dato(285) = "0" Then Dato(285) = ""
        myPDFDoc.ShowTextAt(518, 149, Dato(285))


        ' 7.1.1
        myPDFDoc.ShowTextAt(134, 184, FormattaADestra(Dato(291), 11, 2))
        ' 7.1.2
        myPDFDoc.ShowTextAt(224, 184, FormattaADestra(Dato(292), 11, 2))
        ' 7.1.3
        myPDFDoc.ShowTextAt(314, 184, FormattaADestra(Dato(293), 11, 2))
        ' 7.1.4
        myPDFDoc.ShowTextAt(417, 184, FormattaADestra(Dato(294), 11, 2))

        '(P.S. ASSEGN. LAVORO: 7.1.6)
        ' .17.f.a
        myPDFDoc.ShowTextAt(134, 221, FormattaADestra(Dato(306), 13, 2))
        ' .17.f.b
        myPDFDoc.ShowTextAt(241, 221, FormattaADestra(Dato(307), 13, 2))
        ' CAP\servizi  UDT\ore
        myPDFDoc.ShowTextAt(370, 221, FormattaADestra(Dato(311), 13, 2))
        ' UNO-DUE-TRE  UDT\mensilita
        myPDFDoc.ShowTextAt(474, 221, FormattaADestra(Dato(312), 13, 2))


        ' 7.1.7
        myPDFDoc.ShowTextAt(134, 257, FormattaADestra(Dato(321), 11, 2))
        ' 7.1.8
        myPDFDoc.ShowTextAt(218, 257, FormattaADestra(Dato(322), 11, 2))

        ' 7.1.9
        If Prova = True Then Dato(323) = "1"
        ' Each flag on this sheet gets the same pattern as on sheet 4: a Prova override, then "0"
        ' when empty, then DaBooleanAX.
        If Len(Dato(323)) = 0 Then Dato(323) = "0"
        myPDFDoc.ShowTextAt(300, 257, DaBooleanAX(Dato(323)))

        ' 7.1.10
        myPDFDoc.ShowTextAt(338, 257, FormattaADestra(Dato(324), 11, 2))
        ' 7.1.11
        myPDFDoc.ShowTextAt(424, 257, Dato(325))
        ' 7.1.12
        myPDFDoc.ShowTextAt(494, 257, FormattaADestra(Dato(326), 11, 2))

        ' 7.2.1
        myPDFDoc.ShowTextAt(134, 291, FormattaADestra(Dato(327), 11, 2))
        ' 7.2.2
        If Prova = True Then Dato(328) = "1"
        ' Dato(328) at x=239 sits on the 7.2 row, next to the amount from Dato(327) at x=134.
        If Len(Dato(328)) = 0 Then Dato(328) = "0"
        myPDFDoc.ShowTextAt(239, 291, DaBooleanAX(Dato(328)))

        ' 7.2.3
        myPDFDoc.ShowTextAt(288, 291, FormattaADestra(Dato(331), 11, 2))
        ' 7.2.4
        myPDFDoc.ShowTextAt(391, 291, FormattaADestra(Dato(332), 11, 2))
        ' 7.2.5
        myPDFDoc.ShowTextAt(497, 291, FormattaADestra(Dato(333), 11, 2))


        'SALARIO DI POSIZIONE
        ' .17.g.1.a
        myPDFDoc.ShowTextAt(134, 316, Dato(341))
        ' .17.g.2.a
        myPDFDoc.ShowTextAt(168, 316, FormattaADestra(Dato(342), 13, 2))
        ' .17.g.1.b
        myPDFDoc.ShowTextAt(256, 316, Dato(343))
        ' .17.g.2.b
        myPDFDoc.ShowTextAt(287, 316, FormattaADestra(Dato(344), 13, 2))
        ' .17.g.1.c
        myPDFDoc.ShowTextAt(375, 316, Dato(345))
        ' .17.g.2.c
        myPDFDoc.ShowTextAt(407, 316, FormattaADestra(Dato(346), 13, 2))

        ' .17.g.1.d
        myPDFDoc.ShowTextAt(134, 340, Dato(347))
        ' .17.g.2.d
        myPDFDoc.ShowTextAt(168, 340, FormattaADestra(Dato(348), 13, 2))
        ' .17.g.1.e
        myPDFDoc.ShowTextAt(256, 340, Dato(349))
        ' .17.g.2.e
        myPDFDoc.ShowTextAt(287, 340, FormattaADestra(Dato(350), 13, 2))
        ' .17.g.1.f
        myPDFDoc.ShowTextAt(375, 340, Dato(351))
        ' .17.g.2.f
        myPDFDoc.ShowTextAt(407, 340, FormattaADestra(Dato(352), 13, 2))

        ' .17.g.3.a.1
        myPDFDoc.ShowTextAt(134, 364, FormattaADestra(Dato(361), 16, 2))
        ' .17.g.3.a.2
        myPDFDoc.ShowTextAt(248, 364, FormattaADestra(Dato(362), 16, 2))
        ' .17.g.3.a.3
        myPDFDoc.ShowTextAt(361, 364, FormattaADestra(Dato(363), 16, 2))
        ' .17.g.3.a.4
        myPDFDoc.ShowTextAt(474, 364, FormattaADestra(Dato(364), 16, 2))


        ' .17.g.3.b.1
        myPDFDoc.ShowTextAt(134, 388, FormattaADestra(Dato(365), 16, 2))
        ' .17.g.3.b.2
        myPDFDoc.ShowTextAt(248, 388, FormattaADestra(Dato(366), 16, 2))
        ' .17.g.3.b.3
        myPDFDoc.ShowTextAt(361, 388, FormattaADestra(Dato(367), 16, 2))
        ' .17.g.3.b.4
        myPDFDoc.ShowTextAt(474, 388, FormattaADestra(Dato(368), 16, 2))


        ' .17.g.3.c.1
        myPDFDoc.ShowTextAt(134, 413, FormattaADestra(Dato(369), 16, 2))
        ' .17.g.3.c.2
        myPDFDoc.ShowTextAt(248, 413, FormattaADestra(Dato(370), 16, 2))
        ' .17.g.3.c.3
        myPDFDoc.ShowTextAt(361, 413, FormattaADestra(Dato(371), 16, 2))
        ' .17.g.3.c.4
        myPDFDoc.ShowTextAt(474, 413, FormattaADestra(Dato(372), 16, 2))

        ' .17.g.3.d.1
        myPDFDoc.ShowTextAt(134, 436, FormattaADestra(Dato(373), 16, 2))
        ' .17.g.3.d.2
        myPDFDoc.ShowTextAt(248, 436, FormattaADestra(Dato(374), 16, 2))
        ' .17.g.3.d.3
        myPDFDoc.ShowTextAt(361, 436, Dato(375))
        ' .17.g.3.d.4
        myPDFDoc.ShowTextAt(474, 436, Dato(376))


        ' .17.g.3.e.1
        myPDFDoc.ShowTextAt(134, 460, FormattaADestra(Dato(377), 16, 2))
        ' .17.g.3.e.2
        myPDFDoc.ShowTextAt(248, 460, FormattaADestra(Dato(378), 16, 2))

        ' 7.3.6.a
        myPDFDoc.ShowTextAt(134, 496, (Dato(391)))
        ' 7.3.6.b
        myPDFDoc.ShowTextAt(173, 496, FormattaADestra(Dato(392), 12, 2))
        ' 7.3.6.c
        myPDFDoc.ShowTextAt(248, 496, FormattaADestra(Dato(393), 15, 2))
        ' 7.3.6.d
        myPDFDoc.ShowTextAt(353, 496, FormattaADestra(Dato(394), 11, 2))

        ' The zero is cleared before drawing, so an exact "0" leaves the 7.3.6.e box empty. The
        ' neighbouring 7.3.6.a value, Dato(391), gets no such treatment.
        If Dato(395) = "0" Then Dato(395) = ""
        ' 7.3.6.e
        myPDFDoc.ShowTextAt(446, 496, (Dato(395)))

        ' 7.3.6.f
        myPDFDoc.ShowTextAt(483, 496, FormattaADestra(Dato(396), 11, 2))

        ' 7.3.7
        If Dato(397) = "0" Then Dato(397) = ""
        ' Dato(397) and Dato(399) share row y=519. Only Dato(397) turns "0" into blank, so a "0"
        ' in Dato(399) still prints at x=333.
        myPDFDoc.ShowTextAt(134, 519, (Dato(397)))

        ' 8.1.1
        myPDFDoc.ShowTextAt(333, 519, (Dato(399)))


        ' Saving happens only after every field on sheet 5 has been drawn. As on sheet 4, no try
        ' block surrounds the writes, so an exception earlier in the method skips the save.
        SalvaFile(myPDFDoc)

    End Sub

#End Region

End Class
