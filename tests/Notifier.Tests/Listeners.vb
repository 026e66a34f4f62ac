''' <summary>A local SMTP listener on 127.0.0.1: answers every command with 250 and keeps each message's DATA text.</summary>
Public Class SmtpSink : Implements IDisposable
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Public ReadOnly Messages As New Concurrent.BlockingCollection(Of String)
    Public ReadOnly Port As Integer

    Public Sub New()
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Call New Thread(AddressOf Serve) With {.IsBackground = True}.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Using c = listener.AcceptTcpClient(), s = c.GetStream(), r As New StreamReader(s), w As New StreamWriter(s) With {.AutoFlush = True, .NewLine = vbCrLf}
                    w.WriteLine("220 sink ready")
                    Dim data As New StringBuilder, inData = False
                    Do
                        Dim line = r.ReadLine()
                        If line Is Nothing Then Exit Do
                        If inData Then
                            If line = "." Then
                                inData = False
                                Messages.Add(data.ToString())
                                data.Clear()
                                w.WriteLine("250 queued")
                            Else
                                data.AppendLine(line)
                            End If
                        ElseIf line.StartsWith("DATA", StringComparison.OrdinalIgnoreCase) Then
                            inData = True
                            w.WriteLine("354 end with .")
                        ElseIf line.StartsWith("QUIT", StringComparison.OrdinalIgnoreCase) Then
                            w.WriteLine("221 bye")
                            Exit Do
                        Else
                            w.WriteLine("250 ok")
                        End If
                    Loop
                End Using
            Loop
        Catch ex As Exception
            ' listener stopped
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class

''' <summary>A local HTTP listener on 127.0.0.1 that keeps each POST body and answers with the given XML.</summary>
Public Class HttpSink : Implements IDisposable
    Private ReadOnly listener As New HttpListener
    Public ReadOnly Bodies As New Concurrent.BlockingCollection(Of String)
    Public ReadOnly Url As String
    Private ReadOnly reply As String

    Public Sub New(replyXml As String)
        reply = replyXml
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        listener.Prefixes.Add(Url)
        listener.Start()
        Call New Thread(AddressOf Serve) With {.IsBackground = True}.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim ctx = listener.GetContext()
                Using r As New StreamReader(ctx.Request.InputStream)
                    Bodies.Add(r.ReadToEnd())
                End Using
                Dim b = Encoding.UTF8.GetBytes(reply)
                ctx.Response.ContentType = "text/xml"
                ctx.Response.OutputStream.Write(b, 0, b.Length)
                ctx.Response.Close()
            Loop
        Catch ex As Exception
            ' listener stopped
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class
