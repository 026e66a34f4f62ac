' Stand-in for the activation (licence) server that 015 ActivationSupport posts to
' (URLActivation & "Activation.aspx"). It always refuses: every request gets 403 Forbidden.

Public Module ActivationServer

    ''' <summary>Answers every request on http://127.0.0.1:port/ with 403 until the listener is stopped.</summary>
    Public Function Serve(port As Integer) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        listener.Start()
        Dim t As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim ctx = listener.GetContext()
                        ctx.Response.StatusCode = 403
                        ctx.Response.Close()
                    Loop
                Catch ex As Exception When Not listener.IsListening
                End Try
            End Sub)
        t.IsBackground = True
        t.Start()
        Return listener
    End Function

    Public Sub Main(args As String())
        Serve(If(args.Length > 0, CInt(args(0)), 8090))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
