''' <summary>
''' TCP on 127.0.0.1 through 014's VB6Winsock (which creates "VB6SupportLib.Winsock" by its
''' ProgID).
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

End Class
