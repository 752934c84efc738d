''' <summary>The asynchronous calls of the activation client, against the stand-in server.</summary>
Public Class ServizioAttivazioniTests
    Implements IDisposable

    Private ReadOnly Server As Process
    Private ReadOnly Servizio As New ServizioAttivazioni

    ''' <summary>
    ''' Binding to port 0 lets the system choose an unused loopback port. The port is read and the
    ''' listener closed again, which leaves the port free for whoever uses it next.
    ''' </summary>
    Private Shared Function PortaLibera() As Integer
        Dim Ascolto As New TcpListener(IPAddress.Loopback, 0)
        Ascolto.Start()
        PortaLibera = CType(Ascolto.LocalEndpoint, IPEndPoint).Port
        Ascolto.Stop()
    End Function

    Public Sub New()
        Dim Porta As Integer = PortaLibera()
        ' The server program runs under mono and takes the port as its only argument. Standard
        ' output is redirected so that the constructor can read it.
        Dim Avvio As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServizioAttivazioni.exe") & """ " & Porta) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Server = Process.Start(Avvio)
        ' Reading the first output line blocks until the server has written something, before the
        ' client is aimed at its port.
        Server.StandardOutput.ReadLine()
        Servizio.Url = "http://127.0.0.1:" & Porta & "/"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a new instance for each test, so each test starts its own server and kills
        ' it here.
        Server.Kill()
    End Sub

    <Fact>
    Public Sub IlGUIDPubblicatoTornaNelDatasetELaLicenzaERifiutata()
        Dim GUIDCliente As String = Guid.NewGuid().ToString()
        Dim Pubblicato As New TaskCompletionSource(Of PubblicaGUIDClienteCompletedEventArgs)
        Dim Restituito As New TaskCompletionSource(Of RestituisciDatasetCompletedEventArgs)
        Dim Verificata As New TaskCompletionSource(Of VerificaLicenzaCompletedEventArgs)
        AddHandler Servizio.PubblicaGUIDClienteCompleted, Sub(s, e) Pubblicato.SetResult(e)
        AddHandler Servizio.RestituisciDatasetCompleted, Sub(s, e) Restituito.SetResult(e)
        AddHandler Servizio.VerificaLicenzaCompleted, Sub(s, e) Verificata.SetResult(e)

        ' Each call waits up to 20 s for its completion before the next one starts, so the GUID is
        ' published before its rows are asked for.
        Servizio.PubblicaGUIDClienteAsync(GUIDCliente)
        Assert.True(Pubblicato.Task.Wait(20000))
        Assert.True(Pubblicato.Task.Result.Result)

        Servizio.RestituisciDatasetAsync(GUIDCliente)
        Assert.True(Restituito.Task.Wait(20000))
        ' Single fails unless the first table holds exactly one row, and that row's GUID column
        ' must equal the published GUID.
        Assert.Equal(GUIDCliente, Restituito.Task.Result.Result.Tables(0).Rows.Cast(Of Data.DataRow)().Single()("GUID"))

        Servizio.VerificaLicenzaAsync(GUIDCliente)
        Assert.True(Verificata.Task.Wait(20000))
        Assert.False(Verificata.Task.Result.Result)
    End Sub

    <Fact>
    Public Sub UnaChiamataSenzaServizioArrivaAlGestoreConLErrore()
        Dim Restituito As New TaskCompletionSource(Of RestituisciDatasetCompletedEventArgs)
        ' Nothing listens on a port just freed, so the call cannot connect.
        Dim Assente As New ServizioAttivazioni With {.Url = "http://127.0.0.1:" & PortaLibera() & "/"}
        AddHandler Assente.RestituisciDatasetCompleted, Sub(s, e) Restituito.SetResult(e)

        Assente.RestituisciDatasetAsync(Guid.NewGuid().ToString())

        Assert.True(Restituito.Task.Wait(20000))
        ' The failure is not thrown by the Async call. It reaches the completion handler as
        ' e.Error, of type WebException.
        Assert.IsType(Of WebException)(Restituito.Task.Result.Error)
    End Sub

End Class
