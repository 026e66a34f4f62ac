''' <summary>
''' Bridges one usbsockHandler channel to a TCP connection, one thread each way. Built with a port,
''' it connects to LockServ on 127.0.0.1 and first sends the greeting LockServ expects of a USB relay
''' (USBTOKEN line when there is a token, then the USB-HID line, each ended by CR). Built with an
''' accepted socket it carries bytes only. Any failure ends both directions and sets
''' tcpConnectionFailure.
''' </summary>
Public Class tcpSerHelper
    Public Delegate Sub tcpLogDelegate(dat As Byte(), ofs As Integer, len As Integer, fc As Color, bc As Color)

    Private ReadOnly usbSock As usbsockHandler
    Private ReadOnly logProc As tcpLogDelegate
    Private ReadOnly token As String
    Private ReadOnly port As Integer
    Private sock As Socket
    Private killed As Boolean
    Private txBytes, rxBytes As Long
    Public tcpConnectionFailure As Boolean
    Private statusText As String = "Starting"

    Public Sub New(usb As usbsockHandler, logger As tcpLogDelegate, token As String, port As Integer)
        usbSock = usb
        logProc = logger
        Me.token = token
        Me.port = port
        startThread(AddressOf connectAndRun)
    End Sub

    Public Sub New(usb As usbsockHandler, logger As tcpLogDelegate, token As String, accepted As Socket)
        usbSock = usb
        logProc = logger
        Me.token = token
        sock = accepted
        statusText = "Accepted " & accepted.RemoteEndPoint.ToString()
        startThread(AddressOf tcpToUsb)
        startThread(AddressOf usbToTcp)
    End Sub

    Private Shared Sub startThread(proc As ThreadStart)
        Dim t As New Thread(proc) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Status As String
        Get
            Return String.Format("{0} tx={1} rx={2}", statusText, Interlocked.Read(txBytes), Interlocked.Read(rxBytes))
        End Get
    End Property

    Private Sub connectAndRun()
        Try
            statusText = "Connecting to port " & port
            sock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            sock.Connect(New IPEndPoint(IPAddress.Loopback, port))
            Dim hi As String = "USB-HID" & vbCr
            If token IsNot Nothing Then hi = "USBTOKEN=" & token & vbCr & hi
            sock.Send(Text.Encoding.ASCII.GetBytes(hi))
            statusText = "Connected to port " & port
        Catch ex As Exception
            fail(ex)
            Return
        End Try
        startThread(AddressOf usbToTcp)
        tcpToUsb()
    End Sub

    ''' <summary>Bytes from TCP are queued for the unit; the peer closing counts as a failure.</summary>
    Private Sub tcpToUsb()
        Dim b(1023) As Byte
        Try
            Do Until killed
                Dim n = sock.Receive(b)
                If n = 0 Then Throw New SocketException(SocketError.ConnectionReset)
                logProc(b, 0, n, Color.Black, Color.LightGreen)
                usbSock.Write(b, 0, n)
                Interlocked.Add(rxBytes, n)
            Loop
        Catch ex As Exception
            fail(ex)
        End Try
    End Sub

    Private Sub usbToTcp()
        Dim b(1023) As Byte
        Try
            Do Until killed
                Dim n = usbSock.Read(b, 0, b.Length, 100)
                If n > 0 Then
                    logProc(b, 0, n, Color.Black, Color.LightBlue)
                    sock.Send(b, n, SocketFlags.None)
                    Interlocked.Add(txBytes, n)
                End If
            Loop
        Catch ex As Exception
            fail(ex)
        End Try
    End Sub

    Private Sub fail(ex As Exception)
        If killed Then Return
        statusText = "Failed: " & ex.Message
        ezLogger.LogString("TCP " & statusText)
        tcpConnectionFailure = True
        kill()
    End Sub

    Public Sub kill()
        killed = True
        Dim s = sock
        If s IsNot Nothing Then s.Close()
    End Sub
End Class
