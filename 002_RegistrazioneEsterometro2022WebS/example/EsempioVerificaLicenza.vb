' Checks asynchronously the licence code given on the command line with the activation service at the
' given address, and prints the outcome. Use: EsempioVerificaLicenza.exe <service address> <licence code>
Module EsempioVerificaLicenza

    Sub Main(args As String())
        Dim finito As New ManualResetEvent(False)
        Dim servizio As New ServizioAttivazioni With {.Url = args(0)}
        AddHandler servizio.VerificaLicenzaCompleted,
            Sub(sender, e)
                Try
                    Console.WriteLine("Licenza " & args(1) & If(e.Result, ": valida", ": rifiutata"))
                Catch ex As Exception
                    Console.WriteLine("Verifica della licenza non riuscita: " & ex.InnerException.Message)
                End Try
                finito.Set()
            End Sub
        servizio.VerificaLicenzaAsync(args(1))
        finito.WaitOne()
    End Sub
End Module
