''' <summary>
''' The error handler of the print library.
''' </summary>
Public Module basGestioneErrore

    ''' <summary>
    ''' Appends the error to DllStampaModello.log in TEMP, where the user can read it, and answers
    ''' "S" so that the caller goes on: no dialog ever blocks the print. Every caller passes False
    ''' as Chiedi.
    ''' </summary>
    Public Function GestioneERRORE(ByVal Numero As Integer, ByVal Descrizione As String, ByVal Origine As String, ByVal Chiedi As Boolean) As String
        Dim Cartella As String = Environment.GetEnvironmentVariable("TEMP")
        If String.IsNullOrEmpty(Cartella) Then Cartella = IO.Path.GetTempPath()
        IO.File.AppendAllText(IO.Path.Combine(Cartella, "DllStampaModello.log"), Now & " " & Origine & " - " & Numero & ": " & Descrizione & vbCrLf)
        Return "S"
    End Function

End Module
