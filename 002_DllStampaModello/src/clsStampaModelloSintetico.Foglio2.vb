' Fills in the second page of a model form. It opens the PDF template "2.pdf" from the folder in
' PathModelli, sets an 8-point Lucida Console font and writes each value at fixed x,y coordinates.
' The values come from the Dato string array plus the CF and MODULO arguments. Values equal to "0"
' in code-type fields are blanked in the caller's Dato array before printing, because arrays are
' passed by reference even ByVal. When Prova is set, some dates are replaced with Now and some
' flags with "1". The finished document is handed to SalvaFile.
Partial Public Class clsStampaModelloSintetico


    ''' <summary>
    ''' Dato is indexed sparsely up to 444, so the caller must supply an array with at least 445
    ''' elements, or an IndexOutOfRangeException is raised partway through the drawing. PROGRESSIVO
    ''' is accepted but not read here.
    ''' </summary>
    Public Sub CreaFoglio2(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        ' A new document object is created on every call and passed to SalvaFile at the end;
        ' nothing in this method closes or releases it.
        Dim myObj As PDFCreatorPilotLib.PDFDocument4 = New PDFCreatorPilotLib.PDFDocument4Class
        Dim IdFont As Integer
        Dim Modulo1 As String = ""
        Dim Modulo2 As String = ""


        myObj.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")
        ' The template path is PathModelli followed by "\2.pdf", so PathModelli must not end with
        ' a backslash and the file must exist before any text is drawn.
        myObj.Open((PathModelli & "\2.pdf"), "")
        'add a font
        IdFont = myObj.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        'use it
        myObj.UseFont(IdFont, 8)

        ' CF
        myObj.ShowTextAt(128, 27, CF)

        'secondo modello
        If (Len(MODULO) = 2) Then
            ' A two-character MODULO is split across the two boxes at x 544 and 560. For example,
            ' "12" prints "1" at 544 and "2" at 560.
            Modulo1 = Mid(MODULO, 1, 1)
            Modulo2 = Mid(MODULO, 2, 1)
            myObj.ShowTextAt(544, 27, Modulo1)
            myObj.ShowTextAt(560, 27, Modulo2)
        ElseIf (Len(MODULO) = 1) Then
            ' A one-character MODULO goes in the right-hand box at 560, so "7" appears
            ' right-aligned like the units digit of "07". Empty values, or values longer than two
            ' characters, print nothing.
            Modulo1 = Mid(MODULO, 1, 1)
            myObj.ShowTextAt(560, 27, Modulo1)
        End If

        '4) Intestatari fatture pervenute:  (dal n. 1 al n. 4)
        '   con cod. fisc.  all'entità erogatrice
        myObj.ShowTextAt(142, 102, FormattaADestra(Dato(1), 13, 2))
        ' The four amounts share row y=102 and are each passed through FormattaADestra with the
        ' arguments 13 and 2.
        myObj.ShowTextAt(242, 102, FormattaADestra(Dato(2), 13, 2))
        myObj.ShowTextAt(352, 102, FormattaADestra(Dato(3), 13, 2))
        myObj.ShowTextAt(462, 102, FormattaADestra(Dato(4), 13, 2))

        '5) Importo spese sanitarie rimborsate dalla
        myObj.ShowTextAt(142, 148, FormattaADestra(Dato(5), 13, 2))

        '6) Fondo pensioni individuale
        myObj.ShowTextAt(242, 148, Dato(6))
        '7) Fondo pensioni aperto
        If (Dato(7)) = "0" Then Dato(7) = ""
        ' A "0" was replaced with "" so that a zero leaves the box empty. The change is written
        ' back into the caller's array.
        myObj.ShowTextAt(290, 148, Dato(7))

        '8) Data iscrizione ad un fondo pensione
        If (Prova) Then Dato(8) = Now
        ' In Prova mode the slot receives Now, which is converted to a string in the current
        ' culture and parsed back by IsDate/CDate. An empty slot is skipped by the Len check, and
        ' text that is not a date is skipped silently by IsDate.
        If (Len(Dato(8)) > 0) Then
            If (IsDate(Dato(8))) Then
                ' Day and month are padded to two digits (for example 5 becomes "05"). The year is
                ' passed as an Integer and printed as it stands.
                myObj.ShowTextAt(342, 148, Format(CDate(Dato(8)).Day, "00"))
                myObj.ShowTextAt(366, 148, Format(CDate(Dato(8)).Month, "00"))
                myObj.ShowTextAt(380, 148, CDate(Dato(8)).Year)
            End If
        End If


        '9) Data cessazione fondo pensione
        If (Prova) Then Dato(9) = Now
        ' The cessation date follows the same rules: skip if empty, skip if not a date, and in
        ' Prova mode overwrite with Now.
        If (Len(Dato(9)) > 0) Then
            If (IsDate(Dato(9))) Then
                myObj.ShowTextAt(428, 148, Format(CDate(Dato(9)).Day, "00"))
                myObj.ShowTextAt(450, 148, Format(CDate(Dato(9)).Month, "00"))
                myObj.ShowTextAt(478, 148, CDate(Dato(9)).Year)
            End If
        End If

        '10) Contrib. art. 51 TUIR solo se individuale
        If (Prova) Then Dato(10) = "1"
        '   e art. 10, c.1 lett. e-bis) TUIR
        If (Prova) Then Dato(11) = "1"
        ' Dato(10) is printed through DaBooleanAX. Both it and Dato(11) were forced to "1" above
        ' when Prova is set.
        myObj.ShowTextAt(514, 148, DaBooleanAX(Dato(10)))

        '11) Importo contrib.
        If (Dato(11) = "0") Then Dato(11) = ""
        ' The zero check runs after the Prova override, so in Prova mode "1" is printed here
        ' rather than a blank.
        myObj.ShowTextAt(542, 148, Dato(11))

        '12 Biennio
        myObj.ShowTextAt(142, 185, FormattaADestra(Dato(21), 11, 2))
        '13 Aliquota
        myObj.ShowTextAt(220, 185, FormattaADestra(Dato(22), 13, 2))
        '14 Minusvalenze
        myObj.ShowTextAt(313, 185, FormattaADestra(Dato(26), 13, 2))
        '15 Proventi
        myObj.ShowTextAt(400, 185, FormattaADestra(Dato(27), 13, 2))
        '16 Importo netto
        myObj.ShowTextAt(484, 185, FormattaADestra(Dato(29), 13, 2))

        '17 Biennio
        myObj.ShowTextAt(142, 220, FormattaADestra(Dato(30), 11, 2))
        '18 Aliquota
        myObj.ShowTextAt(220, 220, FormattaADestra(Dato(31), 13, 2))
        '19 Minusvalenze
        myObj.ShowTextAt(400, 220, FormattaADestra(Dato(33), 13, 2))
        '20 Importo netto
        myObj.ShowTextAt(484, 220, FormattaADestra(Dato(34), 13, 2))

        '21) Contibuti versati
        myObj.ShowTextAt(128, 255, DaBooleanAX(Dato(53)))
        ' The flags from Dato(53) and Dato(54) sit side by side on row y=255 and go through the
        ' same DaBooleanAX conversion.
        myObj.ShowTextAt(164, 255, DaBooleanAX(Dato(54)))

        '  Anno
        myObj.ShowTextAt(242, 255, FormattaADestra(Dato(64), 6, 2))
        '  Contibuti versati
        myObj.ShowTextAt(290, 255, FormattaADestra(Dato(74), 13, 2))
        '  Maggiorati
        myObj.ShowTextAt(380, 255, FormattaADestra(Dato(84), 13, 2))
        '  IMPORTO DEDUCIBILE
        myObj.ShowTextAt(464, 255, FormattaADestra(Dato(94), 13, 2))

        '-Oneri sostenuti per addetti all'assistenza personale
        '  Anno
        myObj.ShowTextAt(142, 294, FormattaADestra(Dato(121), 6, 2))
        '  codice fiscale
        myObj.ShowTextAt(220, 294, FormattaADestra(Dato(122), 6, 2))
        '  Maggiorati
        myObj.ShowTextAt(313, 294, FormattaADestra(Dato(124), 6, 2))
        '  IMPORTO DEDUCIBILE
        myObj.ShowTextAt(400, 294, FormattaADestra(Dato(126), 6, 2))
        '  IMPORTO DEDUCIBILE
        myObj.ShowTextAt(453, 294, FormattaADestra(Dato(127), 4, 2))

        '-Contributi previdenziali e assistenziali
        '  Anno
        myObj.ShowTextAt(142, 328, FormattaADestra(Dato(131), 6, 2))
        '  codice fiscale
        myObj.ShowTextAt(220, 328, FormattaADestra(Dato(132), 16, 2))
        '  IMPORTO DEDUCIBILE
        myObj.ShowTextAt(370, 328, FormattaADestra(Dato(133), 13, 2))

        '-Premi per assicurazioni mediche e sanitarie e infortuni
        '  Anno
        myObj.ShowTextAt(142, 364, FormattaADestra(Dato(264), 6, 2))
        '  codice fiscale
        myObj.ShowTextAt(220, 364, FormattaADestra(Dato(274), 6, 2))
        '  Maggiorati
        myObj.ShowTextAt(313, 364, FormattaADestra(Dato(284), 6, 2))
        '  IMPORTO DEDUCIBILE
        myObj.ShowTextAt(400, 364, FormattaADestra(Dato(294), 6, 2))

        '14)
        myObj.ShowTextAt(142, 402, FormattaADestra(Dato(321), 13, 2))
        ' The values form a grid of two rows (y 402 and 424) and four columns. The source indices
        ' are not contiguous: 321, 322, 324, 326, then 327, 331, 332, 333.
        myObj.ShowTextAt(250, 402, FormattaADestra(Dato(322), 13, 2))
        myObj.ShowTextAt(366, 402, FormattaADestra(Dato(324), 13, 2))
        myObj.ShowTextAt(480, 402, FormattaADestra(Dato(326), 13, 2))
        myObj.ShowTextAt(142, 424, FormattaADestra(Dato(327), 13, 2))
        myObj.ShowTextAt(250, 424, FormattaADestra(Dato(331), 13, 2))
        myObj.ShowTextAt(366, 424, FormattaADestra(Dato(332), 13, 2))
        myObj.ShowTextAt(480, 424, FormattaADestra(Dato(333), 13, 2))

        '15) veicoli con targa
        If (Dato(341)) = "0" Then Dato(341) = ""
        ' Each vehicle entry pairs a raw field, blanked when "0", with a formatted amount. There
        ' are three entries per row, on rows 448 and 469, for indices 341 to 352.
        myObj.ShowTextAt(134, 448, Dato(341))
        myObj.ShowTextAt(176, 448, FormattaADestra(Dato(342), 6, 2))
        If (Dato(343)) = "0" Then Dato(343) = ""
        myObj.ShowTextAt(251, 448, Dato(343))
        myObj.ShowTextAt(288, 448, FormattaADestra(Dato(344), 13, 2))
        If (Dato(345)) = "0" Then Dato(345) = ""
        myObj.ShowTextAt(372, 448, Dato(345))
        myObj.ShowTextAt(404, 448, FormattaADestra(Dato(346), 13, 2))
        If (Dato(347)) = "0" Then Dato(347) = ""
        myObj.ShowTextAt(134, 469, Dato(347))
        myObj.ShowTextAt(176, 469, FormattaADestra(Dato(348), 6, 2))
        If (Dato(349)) = "0" Then Dato(349) = ""
        myObj.ShowTextAt(251, 469, Dato(349))
        myObj.ShowTextAt(288, 469, FormattaADestra(Dato(350), 13, 2))
        If (Dato(351)) = "0" Then Dato(351) = ""
        myObj.ShowTextAt(372, 469, Dato(351))
        myObj.ShowTextAt(404, 469, FormattaADestra(Dato(352), 13, 2))

        '16) Autoveicoli e motoveicoli
        myObj.ShowTextAt(142, 496, FormattaADestra(Dato(361), 15, 2))
        ' The values form a grid of four columns (x 142, 252, 359, 464) on rows from y=496
        ' downward, using consecutive indices 361 to 378. The only exception is Dato(375), which
        ' is printed raw with zero blanking.
        myObj.ShowTextAt(252, 496, FormattaADestra(Dato(362), 15, 2))
        myObj.ShowTextAt(359, 496, FormattaADestra(Dato(363), 15, 2))
        myObj.ShowTextAt(464, 496, FormattaADestra(Dato(364), 15, 2))
        myObj.ShowTextAt(142, 520, FormattaADestra(Dato(365), 15, 2))
        myObj.ShowTextAt(252, 520, FormattaADestra(Dato(366), 15, 2))
        myObj.ShowTextAt(359, 520, FormattaADestra(Dato(367), 15, 2))
        myObj.ShowTextAt(464, 520, FormattaADestra(Dato(368), 15, 2))
        myObj.ShowTextAt(142, 544, FormattaADestra(Dato(369), 15, 2))
        myObj.ShowTextAt(252, 544, FormattaADestra(Dato(370), 15, 2))
        myObj.ShowTextAt(359, 544, FormattaADestra(Dato(371), 15, 2))
        myObj.ShowTextAt(464, 544, FormattaADestra(Dato(372), 15, 2))
        myObj.ShowTextAt(142, 568, FormattaADestra(Dato(373), 15, 2))
        myObj.ShowTextAt(252, 568, FormattaADestra(Dato(374), 15, 2))
        If (Dato(375)) = "0" Then Dato(375) = ""
        myObj.ShowTextAt(359, 568, Dato(375))
        myObj.ShowTextAt(464, 568, FormattaADestra(Dato(376), 15, 2))
        myObj.ShowTextAt(142, 594, FormattaADestra(Dato(377), 15, 2))
        myObj.ShowTextAt(252, 594, FormattaADestra(Dato(378), 15, 2))

        '17) premi assicurativi (lett. e)
        myObj.ShowTextAt(134, 627, Dato(391))
        ' Dato(391) is printed without the zero check used for the neighbouring fields, so a "0"
        ' here appears on the page.
        myObj.ShowTextAt(172, 627, FormattaADestra(Dato(392), 13, 2))
        myObj.ShowTextAt(262, 627, FormattaADestra(Dato(393), 8, 2))

        '18 borsa di studio
        If (Dato(411)) = "0" Then Dato(411) = ""
        ' Dato(411) is blanked on "0". The three amounts that follow use the width argument 10
        ' instead of 13.
        myObj.ShowTextAt(134, 662, Dato(411))
        myObj.ShowTextAt(188, 662, FormattaADestra(Dato(412), 10, 2))
        myObj.ShowTextAt(288, 662, FormattaADestra(Dato(413), 10, 2))
        myObj.ShowTextAt(389, 662, FormattaADestra(Dato(414), 10, 2))
        ' The date in Dato(415) obeys the same empty, non-date and Prova rules as the fund dates
        ' above, and is drawn at the right end of row y=662.
        If (Prova) Then Dato(415) = Now
        If (Len(Dato(415)) > 0) Then
            If (IsDate(Dato(415))) Then
                myObj.ShowTextAt(487, 662, Format(CDate(Dato(415)).Day, "00"))
                myObj.ShowTextAt(509, 662, Format(CDate(Dato(415)).Month, "00"))
                myObj.ShowTextAt(529, 662, CDate(Dato(415)).Year)
            End If
        End If

        '19
        myObj.ShowTextAt(142, 712, FormattaADestra(Dato(416), 13, 2))
        ' There are four amounts on row y=712, followed by Dato(420) at x=544, which is blanked
        ' when "0".
        myObj.ShowTextAt(244, 712, FormattaADestra(Dato(417), 13, 2))
        myObj.ShowTextAt(344, 712, FormattaADestra(Dato(418), 13, 2))
        myObj.ShowTextAt(448, 712, FormattaADestra(Dato(419), 13, 2))
        If (Dato(420)) = "0" Then Dato(420) = ""
        myObj.ShowTextAt(544, 712, Dato(420))

        '20) interessi acquisizione immobiliare
        myObj.ShowTextAt(142, 748, FormattaADestra(Dato(421), 13, 2))
        ' Only three amount columns are filled on row y=748, from Dato(421) to Dato(423).
        myObj.ShowTextAt(244, 748, FormattaADestra(Dato(422), 13, 2))
        myObj.ShowTextAt(344, 748, FormattaADestra(Dato(423), 13, 2))

        '21
        myObj.ShowTextAt(142, 784, FormattaADestra(Dato(431), 13, 2))
        ' On row y=784 three pairs alternate: a raw field blanked on "0" (indices 432, 434, 436),
        ' then an amount formatted with width argument 10.
        If (Dato(432)) = "0" Then Dato(432) = ""
        myObj.ShowTextAt(231, 784, Dato(432))
        myObj.ShowTextAt(268, 784, FormattaADestra(Dato(433), 10, 2))
        If (Dato(434)) = "0" Then Dato(434) = ""
        myObj.ShowTextAt(347, 784, Dato(434))
        myObj.ShowTextAt(386, 784, FormattaADestra(Dato(435), 10, 2))
        If (Dato(436)) = "0" Then Dato(436) = ""
        myObj.ShowTextAt(463, 784, Dato(436))
        myObj.ShowTextAt(500, 784, FormattaADestra(Dato(437), 10, 2))

        '22
        myObj.ShowTextAt(142, 808, FormattaADestra(Dato(440), 13, 2))
        myObj.ShowTextAt(235, 808, FormattaADestra(Dato(441), 13, 2))
        myObj.ShowTextAt(332, 808, FormattaADestra(Dato(442), 13, 2))
        ' In Prova mode the last flag is forced to "1" before it is converted by DaBooleanAX.
        If (Prova) Then Dato(444) = "1"
        myObj.ShowTextAt(433, 808, DaBooleanAX(Dato(444)))

        ' All text must be drawn before this call; anything written to myObj afterwards would not
        ' be part of what SalvaFile receives.
        SalvaFile(myObj)

    End Sub

End Class
