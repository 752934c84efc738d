''' <summary>
''' Calls the activation service at the address given (Esempio http://127.0.0.1:8085/):
''' publishes a new customer GUID, then fetches its rows, then checks the licence; each call starts
''' when the one before has answered, as the proxy takes one call at a time without a userState.
''' </summary>
Module Program

    Private ReadOnly Servizio As New ServizioAttivazioni
    Private ReadOnly GUIDCliente As String = Guid.NewGuid().ToString()
    Private ReadOnly Risposte As New Threading.CountdownEvent(3)

    Sub Main(ByVal Argomenti() As String)
        Servizio.Url = Argomenti(0)
        AddHandler Servizio.PubblicaGUIDClienteCompleted, New PubblicaGUIDClienteCompletedEventHandler(AddressOf GUIDPubblicato)
        AddHandler Servizio.RestituisciDatasetCompleted, New RestituisciDatasetCompletedEventHandler(AddressOf DatasetRestituito)
        AddHandler Servizio.VerificaLicenzaCompleted, New VerificaLicenzaCompletedEventHandler(AddressOf LicenzaVerificata)
        Servizio.PubblicaGUIDClienteAsync(GUIDCliente)
        Risposte.Wait()
    End Sub

    Private Sub GUIDPubblicato(ByVal sender As Object, ByVal e As PubblicaGUIDClienteCompletedEventArgs)
        Console.WriteLine("PubblicaGUIDCliente(" & GUIDCliente & "): " & e.Result)
        Servizio.RestituisciDatasetAsync(GUIDCliente)
        Risposte.Signal()
    End Sub

    Private Sub DatasetRestituito(ByVal sender As Object, ByVal e As RestituisciDatasetCompletedEventArgs)
        For Each Riga As Data.DataRow In e.Result.Tables(0).Rows
            Console.WriteLine("RestituisciDataset: " & String.Join(" | ", Riga.ItemArray))
        Next
        Servizio.VerificaLicenzaAsync(GUIDCliente)
        Risposte.Signal()
    End Sub

    Private Sub LicenzaVerificata(ByVal sender As Object, ByVal e As VerificaLicenzaCompletedEventArgs)
        Console.WriteLine("VerificaLicenza: " & e.Result)
        Risposte.Signal()
    End Sub

End Module
