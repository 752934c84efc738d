' Fills one page of a printed form by opening a PDF template and writing text onto it at fixed
' coordinates. It writes the CF value and the module number in the header, then a free-text
' annotation cut into 72 fixed rows. CreaFoglio5 does all the work in one pass with a new PDF
' object per call. It takes the template folder from the class member PathModelli and passes
' output and errors to SalvaFile and GestioneERRORE. Every position is absolute, so any change to
' the template layout must be matched by the x and y numbers here.
Imports System.Windows.Forms

Partial Public Class clsStampaModelloSintetico

#Region " Foglio 5 "
    ''' <summary>
    ''' Draws the header, then the module boxes, then the annotation rows, then saves. The
    ''' annotation is not wrapped on words: it is cut into consecutive 89-character slices, one per
    ''' row. A word can therefore be split across two rows, and anything past 72 × 89 = 6408
    ''' characters is never printed.
    ''' </summary>
    Public Sub CreaFoglio5(ByVal datoANNOTAZIONI As String, ByVal PROGRESSIVO As String,
                           ByVal MODULO As String, ByVal CF As String)

        Dim objPDF As New PDFCreatorPilotLib.PDFDocument4
        Dim lngFont1 As Integer
        Dim linea As Integer
        Dim colonna1 As Integer
        Dim colonna2 As Integer
        Dim carattere1 As String = ""
        Dim carattere2 As String = ""

        ' From here on any runtime error jumps to PROC_ERR, where GestioneERRORE decides whether
        ' execution carries on with the next statement or the method stops.
        On Error GoTo PROC_ERR

        ' Licence data is set on the new object first, before Open and before any drawing call.
        objPDF.SetLicenseData("LICENSE_NAME", "LICENSE_KEY")

        ' The page comes from the template 5.pdf in the PathModelli folder; every coordinate below
        ' is a position on that page.
        objPDF.Open(PathModelli & "\5.pdf", "")

        ' Lucida Console is monospaced, so each 89-character row has the same width starting at x
        ' 130 and single characters line up with their boxes. Changing the font or the size 8
        ' changes how many characters fit in a row.
        lngFont1 = objPDF.AddFont("Lucida Console", False, False, False, False, PDFCreatorPilotLib.fontCharset.DEFAULT_CHARSET)
        objPDF.UseFont(lngFont1, 8)

        ' CF is printed as given, with no length check, on the same y 27 line as the module boxes.
        objPDF.ShowTextAt(128, 27, CF) 'codice fiscale

        ' A two-character MODULO puts one character in each box; for example "12" prints 1 at x
        ' 544 and 2 at x 560.
        If Len(MODULO) = 2 Then  'modulo
            carattere1 = Mid(MODULO, 1, 1)
            carattere2 = Mid(MODULO, 2, 1)
            objPDF.ShowTextAt(544, 27, carattere1)
            objPDF.ShowTextAt(560, 27, carattere2)
        Else
            ' A single character goes only in the right-hand box at x 560, so "7" fills the box
            ' "07" would use for its second digit. Any other length, including empty, prints
            ' nothing.
            If Len(MODULO) = 1 Then
                carattere1 = Mid(MODULO, 1, 1)
                objPDF.ShowTextAt(560, 27, carattere1)
            End If
        End If

        ' colonna1 is the 1-based start position of the next slice in the annotation text.
        colonna1 = 1
        ' colonna2 is the fixed slice length, which is also how far the start moves after each
        ' row.
        colonna2 = 89
        ' linea is the y position of the first annotation row; each row adds 10.
        linea = 66

        ' Each Environment.NewLine sequence becomes one space before slicing, so line breaks are
        ' not written as control characters and the text runs on across rows. The text gets
        ' shorter by this, which moves every later slice boundary.
        datoANNOTAZIONI = Replace(datoANNOTAZIONI, Environment.NewLine, " ")

        ' Row 1 holds characters 1 to 89 at y 66. The same block (print the slice, advance the
        ' start by 89, move down 10) repeats for each row, and each slice depends on the start
        ' left by the block before it.
        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        ' Example: for a 200-character text, row 1 gets characters 1-89, row 2 gets 90-178 and row
        ' 3 gets 179-200 (22 characters). From row 4 on each row gets an empty string, because Mid
        ' returns empty when the start is past the end.
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        ' The numbers after these increments count the rows printed so far; after row 16 linea is
        ' 66 + 16 × 10 = 226.
        linea = linea + 10 '16


        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '17


        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '18


        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '19


        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '20

        ' Row 21 starts at character 20 × 89 + 1 = 1781 and is drawn at y 66 + 200 = 266.
        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '21

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '22

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '23

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '24

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '25

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '26

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '27

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '28

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '29

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '30

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '31

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '32

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '33

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '34

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '35

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '36

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '37

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '38

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '39

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '40

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '41

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '42

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '43

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '44

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '45

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '46

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '47

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '48

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '49

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '50


        ' Row 51 starts at character 50 × 89 + 1 = 4451, at y 566.
        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '51

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '52

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '53

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '54

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '55

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '56

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '57

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '58

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '59

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '60

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '61

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '62


        ' Row 63 starts at character 62 × 89 + 1 = 5519, at y 686.
        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '63

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '64

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '65

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '66

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '67

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '68

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '69

        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '70


        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '71

        ' Row 72, the last one, holds characters 6320 to 6408 at y 776. The increments after it
        ' leave colonna1 at 6409 and linea at 786, and nothing reads those values afterward.
        objPDF.ShowTextAt(130, linea, Mid(datoANNOTAZIONI, colonna1, colonna2))
        colonna1 = colonna1 + colonna2
        linea = linea + 10 '72

        ' Reached once every row has been drawn, or skipped through Resume Next. The filled
        ' document object is passed to SalvaFile, which decides what happens to the output.
        SalvaFile(objPDF)

' Normal completion leaves here, so the error block below runs only after a jump to PROC_ERR.
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' GestioneERRORE receives the error number, the description, a label naming this method
        ' and False; only its return value is used here.
        If GestioneERRORE(Err.Number, Err.Description, "DLLStampaModello - CreaFoglio5 Sintetico", False) <> "N" Then

            ' Any answer other than "N" resumes at the statement after the failing one. The
            ' remaining fields and rows are still attempted, and the page can reach SalvaFile with
            ' some parts not drawn.
            Resume Next
        End If

        ' With "N" the method falls through to here instead: it resets the mouse cursor to the
        ' default and ends without calling SalvaFile.
        Cursor.Current = Cursors.Default
    End Sub

#End Region

End Class
