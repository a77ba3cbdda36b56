Public Class VerificaLicenzaTests

    Private Shared Function PortaLibera() As Integer
        Dim prova As New Sockets.TcpListener(IPAddress.Loopback, 0)
        prova.Start()
        ' Binding port 0 lets the system pick an unused port, released so the service can bind it.
        PortaLibera = CType(prova.LocalEndpoint, IPEndPoint).Port
        prova.Stop()
    End Function

    ' Checks a licence asynchronously and gives what the VerificaLicenzaCompleted event carried.
    Private Shared Function VerificaAsincrona(porta As Integer) As VerificaLicenzaCompletedEventArgs
        Dim esito As VerificaLicenzaCompletedEventArgs = Nothing
        Dim finito As New ManualResetEvent(False)
        Dim servizio As New ServizioAttivazioni With {.Url = "http://127.0.0.1:" & porta & "/"}
        AddHandler servizio.VerificaLicenzaCompleted,
            Sub(sender, e)
                esito = e
                finito.Set()
            End Sub
        servizio.VerificaLicenzaAsync("ABCD-1234-EFGH")
        ' A 30-second cap fails the test instead of hanging if the event never fires.
        Assert.True(finito.WaitOne(30000))
        Return esito
    End Function

    <Fact>
    Public Sub IlServizioRifiutaLaLicenza()
        Dim porta = PortaLibera()
        ServizioAttivazioniStandIn.Avvia(porta)
        Assert.False(VerificaAsincrona(porta).Result)
    End Sub

    <Fact>
    Public Sub SenzaServizioResultSollevaLErrore()
        ' Nothing listens on this port, so the connection fails.
        Dim esito = VerificaAsincrona(PortaLibera())
        Dim errore = Assert.Throws(Of Reflection.TargetInvocationException)(Function() esito.Result)
        Assert.IsType(Of WebException)(errore.InnerException)
    End Sub
End Class
