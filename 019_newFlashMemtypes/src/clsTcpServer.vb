' Listens for TCP connections and runs each one as a clsTcpConn on its own background thread;
' runServer must run before pollServer, which a caller invokes repeatedly.
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Imports lvAppLogging

Public Class clsTcpServer
    Dim rootSock As Socket
    Dim myThread As Thread


    Public Function runServer(ByVal port As Integer) As Integer
        ' Calling runServer again closes the previous listener first; it then binds all IPv4
        ' interfaces with a backlog of 10 and always returns 0.
        If rootSock IsNot Nothing Then
            rootSock.Close()
            rootSock = Nothing
        End If
        rootSock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Dim TcpEP As New IPEndPoint(IPAddress.Any, port)
        ' As Windows binds it while connections of an earlier server on the port are in TIME_WAIT (Linux refuses them without it).
        rootSock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        rootSock.Bind(TcpEP)
        rootSock.Listen(10)
        Return 0
    End Function

    Public Sub simpleCallback(ByVal obj As clsTcpConn)
    End Sub

    Public Sub pollServer()
        rootSock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, 1)
        ' A zero-timeout Poll never blocks; with nothing waiting, the 100 ms sleep keeps a polling
        ' loop from spinning, and background connection threads don't keep the process alive.
        If rootSock.Poll(0, SelectMode.SelectRead) Then
            Dim mSock As Socket = rootSock.Accept
            Dim nc As New clsTcpConn(mSock, AddressOf simpleCallback)
            Dim mT As New Thread(AddressOf nc.startConnection)
            mT.IsBackground = True
            mT.Start()
        Else
            Thread.Sleep(100)
        End If

    End Sub
End Class
