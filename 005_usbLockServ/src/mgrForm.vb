' Bridges an FTDI USB-serial device to a TCP connection. The constructor parses command-line
' switches, shows the form and starts thread1Proc. That thread opens the serial port through
' getPort, connects the socket, sends a one-line greeting and then starts thread2Proc. After that,
' thread1 copies serial input to the socket and thread2 copies socket input to the serial port.
' The shared quit flag stops both loops; a thread's exception, a zero-byte receive, a stalled
' transfer or the crash handler can set it. Timer1_Tick displays the status strings, enforces the
' transfer deadlines and, once quit is set, closes handles and exits.
Imports System.IO.Ports
Imports System.Threading
Imports Microsoft.Win32
Imports FTD2XX_NET
Imports System.Net
Imports System.Net.Sockets

Public Class mgrForm

    ''' <summary>
    ''' Read by both worker loops and Timer1_Tick, and written by them and by MyApplication's crash
    ''' handler.
    ''' </summary>
    Public Shared quit As Boolean
    ''' <summary>
    ''' Set only in FormClosed; MyApplication's crash handler polls it to end its wait early.
    ''' </summary>
    Public Shared didQuit As Boolean

    Private mySock As Socket
    ''' <summary>
    ''' Status text written by thread1 and thread2 and only read by Timer1_Tick for display.
    ''' </summary>
    Private stat1 As String, stat2 As String
    Private exStat As String
    Private thread1 As Thread
    Private thread2 As Thread
    ''' <summary>
    ''' Moved to one minute ahead just before a blocking send and back to 60 minutes after it, so a
    ''' send stuck for over a minute makes Timer1_Tick set quit.
    ''' </summary>
    Private readDieTime As Date
    Private writeDieTime As Date
    ''' <summary>
    ''' The FTDI driver signals this on received characters once SetEventNotification has registered
    ''' it; readFTDI resets and re-registers it after each wait that succeeds.
    ''' </summary>
    Private myEvent As New ManualResetEvent(False)
    Private myFH As New FTDI
    Private myLocId As UInteger

    Private extLogin As Boolean = False ' use id,type,desc
    Private extLoginInfo As String = String.Empty
    Private commandLineToken As String = String.Empty
    Dim wah As Boolean = False
    Dim myComm As SerialPort

    Private showRequested As Boolean = False
    Public Sub oops()
        myFH = myFH
        If wah Then
            Throw New ApplicationException()
        End If
        myFH = myFH
    End Sub
    ''' <summary>
    ''' Returns how many bytes were placed in dat starting at ofs, at most n and at most what the
    ''' driver reports queued. For example, with n=10 and 4 bytes queued it reads 4, and with 30
    ''' queued it reads 10. A negative n is treated as 0.
    ''' </summary>
    Public Function readFTDI(ByVal dat() As Byte, ByVal ofs As Integer, ByVal n As Integer) As Integer
        If n < 0 Then n = 0
        If (ofs + n) > dat.Length Then
            Throw New OverflowException("Out of range!")
        End If
        '
        If myEvent.WaitOne(1000, False) Then
            myEvent.Reset()
            myFH.SetEventNotification(FTDI.FT_EVENTS.FT_EVENT_RXCHAR, myEvent)
        End If
        Dim amtRead As UInteger
        Dim rxBytes As UInteger = 0
        Dim status As FTDI.FT_STATUS
        status = myFH.GetRxBytesAvailable(rxBytes)
        If rxBytes = 0 Then
            ' When nothing is queued it waits up to one more second, but rxBytes is not queried
            ' again, so this call still returns 0.
            If myEvent.WaitOne(1000, False) Then
                myEvent.Reset()
                myFH.SetEventNotification(FTDI.FT_EVENTS.FT_EVENT_RXCHAR, myEvent)
            End If
        End If
        If n < rxBytes Then rxBytes = n
        Dim m As Integer = -1
        If rxBytes > 0 Then
            ' Read fills from index 0, so a nonzero offset reads into a temporary buffer sized to
            ' rxBytes and copies it into place.
            If ofs <> 0 Then
                Dim tmp(0 To (rxBytes - 1)) As Byte
                status = myFH.Read(tmp, rxBytes, amtRead)
                Array.Copy(tmp, 0, dat, ofs, amtRead)
            Else
                status = myFH.Read(dat, rxBytes, amtRead)
            End If
        Else
            amtRead = 0
        End If
        Return amtRead
    End Function
    Public Function readFTDI(ByVal dat() As Byte, ByVal n As Integer) As Integer
        Return readFTDI(dat, 0, n)
    End Function
    ' write 1..n bytes
    Public Function writeFTDI(ByVal dat() As Byte, ByVal ofs As Integer, ByVal n As Integer) As Integer
        ' The range check allows ofs + n up to dat.Length. A short write raises TimeoutException
        ' below, so callers see a failure rather than a partial count.
        If (ofs + n) > dat.Length Then
            Throw New OverflowException("Out of range!")
        End If
        Dim status As FTDI.FT_STATUS
        Dim amtWritten As UInteger
        If ofs <> 0 Then
            Dim tmp(0 To (n - 1)) As Byte
            Array.Copy(dat, ofs, tmp, 0, n)
            status = myFH.Write(tmp, n, amtWritten)
        Else
            status = myFH.Write(dat, n, amtWritten)
        End If
        If amtWritten <> n Then
            Throw New TimeoutException("Failed to write FTDI")
        End If
    End Function
    Public Function writeFTDI(ByVal dat() As Byte, ByVal n As Integer) As Integer
        Return writeFTDI(dat, 0, n)
    End Function

    ''' <summary>
    ''' Scans the FTDI device list for the two accepted IDs, asks the driver for each match's COM
    ''' port name and returns the first SerialPort that opens. Returns Nothing when none opens.
    ''' extLoginInfo is cleared first and filled only on success.
    ''' </summary>
    Public Shared Function getPort(ByRef extLoginInfo As String) As SerialPort
        Dim ft As New FTDI
        extLoginInfo = ""
        Dim totDevicesInUsb As UInteger
        ft.GetNumberOfDevices(totDevicesInUsb)
        ' With zero devices the upper bound is -1, which gives an empty array, and the loop below
        ' does not run.
        Dim fl(0 To (CInt(totDevicesInUsb) - 1)) As FTDI.FT_DEVICE_INFO_NODE
        ft.GetDeviceList(fl)

        For i As Integer = 0 To CInt(totDevicesInUsb) - 1
            Dim COMname As String = "" '<- looking for this
            ' we MUST mon a LICENSED device and we WANT 
            If fl(i).ID = &H1C411003 OrElse fl(i).ID = &H1C411004 Then
                ' The device is opened by location only to read its COM name, then closed again so
                ' SerialPort can open that port.
                ft.OpenByLocation(fl(i).LocId)
                ft.GetCOMPort(COMname)
                ft.Close()
                ' If we found it ... 
                If Not String.IsNullOrEmpty(COMname) Then
                    Try
                        Dim myComm As SerialPort

                        ' ID &H1C411004 gets 115200 baud with XON/XOFF; the other ID gets 833333
                        ' baud with RTS/CTS handshaking.
                        If fl(i).ID = &H1C411004 Then
                            myComm = New SerialPort(COMname, 115200, Parity.None, 8, StopBits.One)
                            myComm.Handshake = Handshake.XOnXOff
                        Else
                            myComm = New SerialPort(COMname, 833333, Parity.None, 8, StopBits.One)
                            myComm.Handshake = Handshake.RequestToSend
                        End If

                        ' An exception on open skips this device silently and the scan continues.
                        myComm.Open()
                        ' When and if the FTDI device gets pulled we should get an IOException
                        extLoginInfo = "FSN=" & filterString(fl(i).SerialNumber) & ";Type=" & filterString(fl(i).Type.ToString) & ";Desc=" & filterString(fl(i).Description)
                        Return myComm
                    Catch myEx As Exception
                    End Try
                End If
            End If
        Next
        ft.Close()
        Return Nothing
    End Function
    ''' <summary>
    ''' Escapes the fields so they cannot break the ';'-separated login string. Backslashes are
    ''' replaced first; the other order would turn the "\" in "\," into "\/". Example: "a;b\c" →
    ''' "a;b\/c" → "a\,b\/c".
    ''' </summary>
    Private Shared Function filterString(ByVal st As String) As String
        Dim sb As New System.Text.StringBuilder(st)
        sb.Replace("\", "\/")
        sb.Replace(";", "\,")
        Return sb.ToString
    End Function

    '
    Public Sub thread2Proc()
        ' Copies socket data to the serial port, using at most 256 bytes per Receive. txStat
        ' counts the bytes forwarded so far.
        stat2 = "RUN"
        Dim amtRx As Integer
        Dim txStat As Long
        Try
            Dim b(0 To 256) As Byte
            While Not quit
                ' This blocks until data, close or error; the Shutdown in Timer1_Tick makes it
                ' return once quit is set.
                amtRx = mySock.Receive(b, 256, SocketFlags.None)
                If amtRx > 0 Then
                    writeDieTime = Now.AddMinutes(1)
                    stat2 = "TX " & txStat.ToString
                    myComm.Write(b, 0, amtRx)
                    writeDieTime = Now.AddMinutes(60)
                    txStat = txStat + amtRx
                    stat2 = "tx " & txStat.ToString
                Else
                    ' Zero bytes means the service closed the connection.
                    quit = True
                End If
            End While
        Catch ex As Exception
            ' Any exception is kept for display and also stops the other loop through quit.
            exStat = ex.ToString
            quit = True
        End Try
    End Sub
    ''' <summary>
    ''' Opens the device, sends the greeting and then forwards serial input to the socket. It starts
    ''' thread2 only after the socket is connected and greeted.
    ''' </summary>
    Public Sub thread1Proc()
        Dim rxBuf(0 To 255) As Byte
        Dim amt As Integer
        Dim rxStat As Long
        Try
            ' Up to five getPort attempts, made back to back with no delay.
            For i = 1 To 5
                stat1 = "OPEN-USB try #" & i.ToString
                myComm = getPort(extLoginInfo)
                If Not myComm Is Nothing Then Exit For
            Next
            If myComm Is Nothing OrElse Not myComm.IsOpen Then Throw New ApplicationException("Can't open USB")
            ' Stops the garbage collector from running the finalizers of the port and its base
            ' stream.
            GC.SuppressFinalize(myComm)
            GC.SuppressFinalize(myComm.BaseStream)
            ' An idle Read returns each second, so the loop sees quit: under Mono the exit waits for this thread.
            myComm.ReadTimeout = 1000
            Dim hi As String
            ' Greeting examples for COM3: with -EXT and a token,
            ' "USBTOKEN=<token>\rUSB-COM3:<info>\r"; with -EXT and no token, "USB-COM3: <info>\r";
            ' otherwise "USB-COM3\r".
            If extLogin Then
                If commandLineToken IsNot Nothing Then
                    hi = "USBTOKEN=" & commandLineToken & vbCr & "USB-" & myComm.PortName & ":" & extLoginInfo & vbCr
                Else
                    hi = "USB-" & myComm.PortName & ": " & extLoginInfo & vbCr
                End If
            Else
                hi = "USB-" & myComm.PortName & vbCr
            End If

            stat1 = "REGISTRYOPEN-TCP"
            checkServerPort()
            stat1 = "OPEN-TCP"
            mySock = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' The port is serverPort: 4308 unless a valid -P switch replaced it.
            mySock.Connect(New Net.IPEndPoint(16777343, serverPort))
            stat1 = "SEND-TCP"
            ' Asc turns each character into one byte. The greeting goes into its own buffer sized
            ' to its length, and rxBuf is kept for serial data.
            Dim hiBuf(0 To hi.Length - 1) As Byte
            For i = 0 To hi.Length - 1
                hiBuf(i) = Asc(hi(i))
            Next
            mySock.Send(hiBuf, hi.Length, SocketFlags.None)
            stat1 = "RUN"
            thread2 = New Thread(AddressOf thread2Proc)
            thread2.IsBackground = True
            thread2.Start()
            While quit = False
                stat1 = "RX " & rxStat.ToString
                Try
                    ' A timeout after one second counts as zero bytes, so the loop rechecks quit
                    ' without ending the thread.
                    amt = myComm.Read(rxBuf, 0, 256)
                Catch ex As TimeoutException
                    amt = 0
                End Try
                rxStat = rxStat + amt
                stat1 = "rx " & rxStat.ToString
                If amt > 0 Then
                    readDieTime = Now.AddMinutes(1)
                    mySock.Send(rxBuf, amt, SocketFlags.None)
                    readDieTime = Now.AddMinutes(60)
                End If
            End While
        Catch ex As Exception
            exStat = ex.ToString
            quit = True
        End Try
    End Sub

    Private quitCount As Integer = 0
    ''' <summary>
    ''' Crash handlers are installed before any thread starts. Switches are matched
    ''' case-insensitively: -Q, -SHOW, -EXT, -P&lt;port&gt; and -T&lt;base64&gt;.
    ''' </summary>
    Public Sub New()
        My.MyApplication.addCrashHandler()
        exStat = "OK"
        commandLineToken = Nothing
        For Each argStr As String In My.Application.CommandLineArgs
            Dim upArg As String = UCase(argStr)
            Select Case upArg
                Case "-Q" : showRequested = False
                Case "-SHOW" : showRequested = True
                Case "-EXT" : extLogin = True
                Case Else
                    ' A bare "-P" is too short for this test, and it does not match the -T test
                    ' either, so it is ignored.
                    If (upArg.Length >= 3) AndAlso (upArg.Substring(0, 2) = "-P") Then
                        Dim p As Integer = 0
                        ' Only ports 1025 through 65535 are accepted; any other value leaves the
                        ' default.
                        If Integer.TryParse(upArg.Substring(2), p) AndAlso ((p > 1024) AndAlso (p < 65536)) Then
                            serverPort = p
                        End If
                        Continue For
                    End If

                    If (upArg.Length >= 2) AndAlso (upArg.Substring(0, 2) = "-T") Then
                        Try
                            ' The original argStr is decoded because Base64 is case-sensitive.
                            ' Re-encoding normalizes the token, and invalid Base64 yields "OOPS".
                            Dim z() As Byte = System.Convert.FromBase64String(argStr.Substring(2))
                            commandLineToken = System.Convert.ToBase64String(z)
                        Catch myEx As Exception
                            commandLineToken = "OOPS"
                        End Try
                        Continue For
                    End If
            End Select
        Next

        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        If showRequested Then
            ' Both branches show the form; only -SHOW also forces the normal window state and a
            ' taskbar entry.
            Me.WindowState = FormWindowState.Normal
            Me.ShowInTaskbar = True
            Me.Show()
        Else
            Me.Show()
        End If

        ' Deadlines start an hour out so the watchdog does not fire before any traffic.
        readDieTime = Now.AddMinutes(60)
        writeDieTime = Now.AddMinutes(60)
        stat1 = "--"
        stat2 = "--"
        ' As a background thread, thread1 does not keep the process alive after Application.Exit.
        thread1 = New Thread(AddressOf thread1Proc)
        thread1.IsBackground = True
        thread1.Start()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and refreshes the status box from the strings the worker threads
    ''' write.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        TextBox1.Text = stat1 & vbCrLf & stat2 & vbCrLf & exStat
        ' If we haven't seen a stat change in a minute ...
        If (Now > readDieTime) Or (Now > writeDieTime) Then
            quit = True
        End If
        If quit Then
            Try
                ' Errors from closing or shutting down are ignored, since this runs again on every
                ' later tick.
                myFH.Close()
                ' thread2 may wait in Receive; ending the process does not end that wait under Mono, so the socket is shut down.
                If mySock IsNot Nothing Then mySock.Shutdown(SocketShutdown.Both)
            Catch ex As Exception
            End Try
            TextBox1.BackColor = Color.Coral
            ' quitCount counts ticks since quit was set. Exit comes once it passes 50, or on the
            ' first such tick if the form is hidden.
            quitCount = quitCount + 1
            If ((quitCount > 50) Or Not Me.Visible) Then
                Application.Exit()
            End If
        End If
    End Sub
    Private Sub mgrForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Lets MyApplication's crash handler stop waiting.
        didQuit = True
    End Sub

    ' Just gives us the taskbar entry ...
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            ' True makes Show display the form without taking focus from the active window.
            Return True
        End Get
    End Property

    Public Shared Function myRegistryKey() As RegistryKey
        ' Returns the LocalMachine root; myRegistryName is the subkey path meant to be used under
        ' it.
        Return Microsoft.Win32.Registry.LocalMachine
    End Function

    Public Const myRegistryName As String = "Software\LockView4\Settings\"
    ''' <summary>
    ''' Default TCP port, replaced by a -P switch in the range 1025–65535.
    ''' </summary>
    Private serverPort As Integer = 4308
    Public Sub checkServerPort()
    End Sub
End Class
