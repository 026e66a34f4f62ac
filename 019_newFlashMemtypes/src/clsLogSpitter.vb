' Streams queued log entries as UTF-8 HTML text to TCP clients. The constructor binds and starts a
' background listener thread, and each accepted socket gets its own background thread reading from
' a new reader on the shared queue. Listener and handlers loop only while sysAlive is set and
' shutDownReq is clear, so ShutDown stops all of them through that one flag.
Imports System.Net.Sockets

Public Class clsLogSpitter(Of T As iToLogString)
    Private rootSock As Socket
    Dim th As New Threading.Thread(AddressOf doRun)
    Dim myQueue As clsQueue(Of T)
    Dim shutDownReq As Boolean


    Public Sub doRun()
        rootSock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, 1)
        While (Not shutDownReq) AndAlso sysAlive
            ' Poll with a zero timeout never blocks. With no pending connection the loop sleeps
            ' 100 ms, which bounds how late a shutdown is noticed.
            If rootSock.Poll(0, SelectMode.SelectRead) Then
                ' Each connection gets a fresh reader from newReader and its own background
                ' thread, so no handler keeps the process alive.
                Dim handler As New SocketHandler(myQueue, rootSock.Accept, Me)
                Dim logHandler As New Threading.Thread(AddressOf handler.doRun)
                logHandler.IsBackground = True
                logHandler.Start()


            Else
                Threading.Thread.Sleep(100)
            End If
        End While
        rootSock.Close()

    End Sub
    Public Sub ShutDown()
        shutDownReq = True
    End Sub

    Public Sub New(theQueue As clsQueue(Of T), port As Integer)

        ' Address 0 is the IPv4 any-address, so clients can connect on every interface; a Bind
        ' failure throws here, before the thread starts.
        Dim endp As New System.Net.IPEndPoint(0, port)
        myQueue = theQueue
        rootSock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        rootSock.Bind(endp)
        rootSock.Listen(10)
        th.IsBackground = True
        th.Name = "LogSpitter"
        th.Start()
    End Sub
    Private Class SocketHandler
        Private mySock As Socket
        Dim qr As clsQueue(Of T).reader
        Dim enc As New System.Text.UTF8Encoding
        Dim owner As clsLogSpitter(Of T)
        Public Sub New(theQueue As clsQueue(Of T), theSock As Socket, theOwner As clsLogSpitter(Of T))
            qr = theQueue.newReader
            owner = theOwner
            mySock = theSock
        End Sub
        Public Sub doRun()
            ThreadName = "LOGGER"
            Try
                ' Closes any table a viewer already has open, writes a heading with the start
                ' time, then opens a three-column table for the entry rows.
                mySock.Send(enc.GetBytes("</table><h1>LOG START " & AdjDateTime.AdjNow.ToString & "</h1><table>" &
                                         "<tr><td width=15%><td width=30%><td width=55%>" & vbCrLf))
                Dim st As String
                While sysAlive And (Not owner.shutDownReq)
                    Try
                        If qr.anyData Then
                            st = qr.read.toLogString
                            mySock.Send(enc.GetBytes(st))
                        Else
                            System.Threading.Thread.Sleep(100)
                        End If
                    Catch se As SocketException
                        Exit While
                    End Try
                End While
                mySock.Dispose()
            Catch ex As Exception
                Try
                    showErrMsg("Logging socket shutdown:" & ex.ToString)
                Catch ex2 As Exception
                End Try
            End Try

        End Sub
    End Class
End Class
