''' <summary>
''' State that the two print classes share, the connection of the print under way and the sample
''' mode, with the helpers that turn values into the text of the form's boxes.
''' </summary>
Public Module BasCostanti

    ''' <summary>The connection every query of a print runs on; IniziaStampa closes it at the end.</summary>
    Public Base As ADODB.Connection

    ''' <summary>Sample mode: every box shows a placeholder instead of data.</summary>
    Public Prova As Boolean

    Public Sub ApriDataBase(ByVal Connessione As String)
        Base = New ADODB.Connection
        Base.Open(Connessione)
    End Sub

    ''' <summary>
    ''' The text of a check box: "X" for a true value ("1", "True" or True), "" for anything else.
    ''' </summary>
    Public Function DaBooleanAX(ByVal Valore As Object) As String
        If Valore IsNot Nothing AndAlso (Valore.ToString() = "1" OrElse String.Equals(Valore.ToString(), "True", StringComparison.OrdinalIgnoreCase)) Then
            Return "X"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' An amount with Decimali decimals, padded on the left to Caratteri characters, so that in the
    ''' monospaced font all amounts of a column end at the same x. An empty value leaves the box
    ''' empty; a value that is not a number is padded as it is.
    ''' </summary>
    Public Function FormattaADestra(ByVal Valore As String, ByVal Caratteri As Integer, ByVal Decimali As Integer) As String
        Dim Testo As String = Trim(Valore)
        If Testo = "" Then Return ""
        If IsNumeric(Testo) Then Testo = FormatNumber(CDec(Testo), Decimali, TriState.True, TriState.False, TriState.False)
        Return Testo.PadLeft(Caratteri)
    End Function

End Module
