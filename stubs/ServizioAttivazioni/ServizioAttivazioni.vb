' Stand-in for the activation service, a licence server that can't be had here: a small SOAP server
' on 127.0.0.1, at the port given when it starts, that refuses every licence. Whatever it is sent,
' each VerificaLicenza call is answered False. Start: ServizioAttivazioni.exe <port>
Public Module ServizioAttivazioniStandIn

    Private Const Rifiuto As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
        "<VerificaLicenzaResponse xmlns=""http://tempuri.org/""><VerificaLicenzaResult>false</VerificaLicenzaResult></VerificaLicenzaResponse></soap:Body></soap:Envelope>"

    Sub Main(args As String())
        Avvia(CInt(args(0)))
        Console.WriteLine("Servizio attivazioni (stand-in) in ascolto su http://127.0.0.1:" & args(0) & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Starts listening; the calls are answered on a background thread.
    Public Function Avvia(porta As Integer) As HttpListener
        Dim server As New HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        server.Start()
        Dim risponditore As New Thread(Sub() Rispondi(server)) With {.IsBackground = True}
        risponditore.Start()
        Return server
    End Function

    Private Sub Rispondi(server As HttpListener)
        Do
            Dim contesto As HttpListenerContext
            Try
                contesto = server.GetContext()
            Catch ex As Exception When Not server.IsListening
                Return
            End Try
            Dim risposta = contesto.Response
            If If(contesto.Request.Headers("SOAPAction"), "").Contains("VerificaLicenza") Then
                Dim corpo = Encoding.UTF8.GetBytes(Rifiuto)
                risposta.ContentType = "text/xml; charset=utf-8"
                risposta.OutputStream.Write(corpo, 0, corpo.Length)
            Else
                risposta.StatusCode = 404
            End If
            risposta.Close()
        Loop
    End Sub
End Module
