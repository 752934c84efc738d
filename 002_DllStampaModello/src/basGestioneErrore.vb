''' <summary>
''' The error handler of the print library.
''' </summary>
Public Module basGestioneErrore

    ''' <summary>
    ''' Appends the error to DllStampaModello.log in TEMP, where the user can read it, and answers
    ''' "S" so that the caller goes on. Only with Chiedi = True does a dialog ask whether to go on,
    ''' and "N" stops the caller; the print passes False, so no dialog ever blocks it.
    ''' </summary>
    Public Function GestioneERRORE(ByVal Numero As Integer, ByVal Descrizione As String, ByVal Origine As String, ByVal Chiedi As Boolean) As String
        Dim Cartella As String = Environment.GetEnvironmentVariable("TEMP")
        If String.IsNullOrEmpty(Cartella) Then Cartella = IO.Path.GetTempPath()
        IO.File.AppendAllText(IO.Path.Combine(Cartella, "DllStampaModello.log"), Now & " " & Origine & " - " & Numero & ": " & Descrizione & vbCrLf)
        If Chiedi AndAlso MsgBox(Descrizione & vbCrLf & "Continuare?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Origine) = MsgBoxResult.No Then
            Return "N"
        End If
        Return "S"
    End Function

End Module
