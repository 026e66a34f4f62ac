''' <summary>
''' TCP on 127.0.0.1 through 014's VB6Winsock (which creates "VB6SupportLib.Winsock" by its
''' ProgID) and through the Winsock component LockView puts on its forms.
''' </summary>
Public Class WinsockTests

    Private WithEvents server As VB6Winsock
    Private WithEvents serverConn As VB6Winsock
    Private WithEvents client As VB6Winsock
    Private ReadOnly received As New BlockingCollection(Of String)

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until = Date.Now.AddSeconds(10)
        Do Until condition() OrElse Date.Now > until
            Thread.Sleep(20)
        Loop
        Assert.True(condition())
    End Sub

    Private Function NextReceived() As String
        Dim text As String = Nothing
        Assert.True(received.TryTake(text, 10000))
        Return text
    End Function

    <Fact>
    Public Sub VB6WinsockPairCarriesDataBothWays()
        server = New VB6Winsock()
        serverConn = New VB6Winsock()
        client = New VB6Winsock()
        Try
            server.LocalPort = 0
            server.Listen()
            Assert.Equal(CShort(2), server.State)
            client.Connect("127.0.0.1", server.LocalPort)
            WaitFor(Function() client.State = 7 AndAlso serverConn.State = 7)

            client.SendData("ping")
            Assert.Equal("server:ping", NextReceived())
            serverConn.SendData("pong")
            Assert.Equal("client:pong", NextReceived())
        Finally
            client.Close()
            serverConn.Close()
            server.Close()
        End Try
    End Sub

    Private Sub server_ConnectionRequest(requestID As Integer) Handles server.ConnectionRequest
        serverConn.Accept(requestID)
    End Sub

    Private Sub serverConn_DataArrival(bytesTotal As Integer) Handles serverConn.DataArrival
        Dim data As Object = ""
        serverConn.GetData(data)
        received.Add("server:" & CStr(data))
    End Sub

    Private Sub client_DataArrival(bytesTotal As Integer) Handles client.DataArrival
        Dim data As Object = ""
        client.GetData(data)
        received.Add("client:" & CStr(data))
    End Sub

    <Fact>
    Public Sub LockViewWinsockTalksToATcpServer()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim ws As New ZenteBex.VB6Winsock.Winsock()
        Try
            ws.RemoteHost = "127.0.0.1"
            ws.RemotePort = CType(listener.LocalEndpoint, IPEndPoint).Port
            ws.LegacySupport = True
            AddHandler ws.DataArrival, Sub(sender, e)
                                           Dim text As Object = ""
                                           ws.GetData(text, VariantType.String)
                                           received.Add(CStr(text))
                                       End Sub
            ws.Connect()
            Using peer = listener.AcceptTcpClient(), stream = peer.GetStream()
                WaitFor(Function() ws.State6 = 7)
                ws.SendData("LV" & vbCrLf)
                Dim buffer(15) As Byte
                Dim n = stream.Read(buffer, 0, buffer.Length)
                Assert.Equal("LV" & vbCrLf, Text.Encoding.ASCII.GetString(buffer, 0, n))
                Dim reply = Text.Encoding.ASCII.GetBytes("OK" & vbCr)
                stream.Write(reply, 0, reply.Length)
                Assert.Equal("OK" & vbCr, NextReceived())
            End Using
            ws.Close()
            Assert.Equal(CShort(0), ws.State6)
        Finally
            ws.Dispose()
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub WinsockReportsARefusedConnectionAndRefusesToSendUnconnected()
        ' a port that was free a moment ago: nobody listens there
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim ws As New ZenteBex.VB6Winsock.Winsock()
        Try
            ws.Connect("127.0.0.1", port)
            WaitFor(Function() ws.State6 = 9)
            ws.Close()
            Dim number As Integer = 0
            Try
                ws.SendData("LV")
            Catch ex As Exception
                number = Err.Number
            End Try
            Assert.Equal(40006, number)
        Finally
            ws.Dispose()
        End Try
    End Sub

End Class
