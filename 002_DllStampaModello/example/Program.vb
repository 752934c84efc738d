''' <summary>
''' Prints the CU forms of a declaration into one PDF:
''' Esempio database modelli ID CodiceAz ordinario|sintetico PROGRESSIVO(0 = tutti) cartella
''' </summary>
Module Program

    <STAThread>
    Sub Main(ByVal Argomenti() As String)
        Dim Modello As Object
        If Argomenti(4) = "sintetico" Then
            Modello = New DllStampaModello.clsStampaModelloSintetico
        Else
            Modello = New DllStampaModello.clsStampaModelloOrdinario
        End If
        If Not Modello.IniziaStampa(Argomenti(1), Argomenti(2), "Data Source=" & Argomenti(0), Argomenti(3), CLng(Argomenti(5)), "PROGRESSIVO", "") Then
            Console.WriteLine("IniziaStampa ha restituito False: mancano i modelli in " & Argomenti(1))
            Return
        End If
        Dim Nome As String = "CU2017_" & Argomenti(4)
        Modello.StampaDefinitivamente(Nome, Argomenti(6), True)
        Dim Stampati = New DirectoryInfo(Argomenti(6)).GetFiles(Nome & "*.pdf").OrderBy(Function(f) f.LastWriteTimeUtc)
        Console.WriteLine("PDF salvato in " & Stampati.Last().FullName)
    End Sub

End Module
