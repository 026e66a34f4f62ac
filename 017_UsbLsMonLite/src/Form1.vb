' A normally hidden window bridges a USB HID device to TCP clients. Startup reads the command line
' (-show, -T token, -P port) and may take a global exclusivity lock. Timer1 then keeps the device
' connected, polls the socket multiplexer and runs a watchdog deadline that incoming packets push
' forward. When the lock, the USB link or the TCP helper is lost, autoKillTime is set, and Timer2
' closes the form once it passes. ConnectIfNeeded must build mySockMaster, mySock0 and mySock1
' before any tcpSerHelper can attach: the -P and Button1 path uses sock 1, and the port 4309
' listener thread uses sock 0.
Imports System.IO
Imports System.Threading

Public Class Form1

    ''' <summary>
    ''' Created on the first successful connect and then only restarted, so the socket objects built
    ''' on it stay the same across reconnects.
    ''' </summary>
    Private myIntf As hidInterface
    Private mySockMaster As usbSockMaster
    Private mySock0 As usbsockHandler
    Private mySock1 As usbsockHandler
    ''' <summary>
    ''' Watchdog deadline. DateTime.MinValue means disarmed; otherwise Timer1 unchecks CheckBox1
    ''' once Now passes it.
    ''' </summary>
    Private autoConnectTimeout As DateTime
    ''' <summary>
    ''' Kept when -P has no number after it or an unparsable one.
    ''' </summary>
    Private tcpPort As Integer = 4308
    ''' <summary>
    ''' One-shot request, consumed by the first Timer1 tick that runs with CheckBox1 checked.
    ''' </summary>
    Private tcpAutoconnect As Boolean
    Private tcpAutoShutdown As Boolean

    Private reqTimeLogThingie As Boolean
    ''' <summary>
    ''' MaxValue means never; Timer2 closes the form on its first tick after Now passes this.
    ''' </summary>
    Private autoKillTime As DateTime = DateTime.MaxValue
    Private allowShow As Boolean
    Private myDevicePathName As String = "\\?\hid#vid_1c41&pid_2001#8&28e9fbf5&0&0000#{4d1e55b2-f16f-11cf-88cb-001111000030}"

    Private lastStatus As String
    Dim sockPollCount As Integer
    Dim WindowTitle As String
    ''' <summary>
    ''' Runs only inside Timer1_Tick, which starts and stops it, so it totals time spent in ticks.
    ''' </summary>
    Dim TimeSpentInTick As New Stopwatch
    ''' <summary>
    ''' Grows by three quarters of elapsed wall time, capped at busy time plus 60 ms; it is only
    ''' shown in Timer2's button text.
    ''' </summary>
    Dim timeCredited As Long
    Dim ProgramLiveTime As Stopwatch = Stopwatch.StartNew
    Dim prevProgramLiveTime As Long
    Dim prevPacketsReceived As Integer
    ''' <summary>
    ''' Next threshold, in milliseconds of tick time, at which the time log file is written.
    ''' </summary>
    Dim timeLoggedInTick As Double


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Visible = False
        ' Real visibility is decided later in SetVisibleCore, which shows the form only when -show
        ' was given.
        Hide()

    End Sub
    ''' <summary>
    ''' Runs once, from SetVisibleCore, when the window handle is first created.
    ''' </summary>
    Public Sub handleStartup()
        Dim conf As String = ""


        Dim sb As New System.Text.StringBuilder("Args:")
        ' A separate first pass, so allowShow is known before the -P handling below uses it for
        ' autoKillTime.
        For Each s As String In My.Application.CommandLineArgs
            If s = "-show" Then allowShow = True
        Next

        reqTimeLogThingie = False


        ' Only the file's existence matters: if it can't be read, the tick-time log stays off.
        Try
            Dim junkText = File.ReadAllText("c:\temp\timeInTick.txt")
            reqTimeLogThingie = True
        Catch ex As Exception
        End Try

        autoConnectTimeout = DateTime.Now.AddSeconds(10)

        For Each s As String In My.Application.CommandLineArgs
            sb.AppendFormat(" {0}", s)
            ' "-Tabc" stores "abc" as the token handed to every tcpSerHelper.
            If s.Length >= 2 AndAlso s.Substring(0, 2) = "-T" Then
                autoStartToken = s.Substring(2)
                autoConnectTimeout = DateTime.Now.AddSeconds(10)
            End If

            If s.Length >= 2 AndAlso s.Substring(0, 2) = "-P" Then
                Dim tmp As Integer = 4308

                ' -P only takes effect if this process holds the global lock; on failure conf
                ' receives the reason and the form schedules its own close.
                If Not ExclusivityManager.GlobalAcquireOrHold(conf) Then
                    conf = "Already in use: " & conf
                    ' With -show, the red window stays up 10 s so the message can be read;
                    ' otherwise it closes on the next Timer2 tick.
                    autoKillTime = If(allowShow, DateTime.Now.AddSeconds(10), DateTime.Now)
                    Me.BackColor = Color.Red


                    tcpAutoShutdown = True
                Else
                    conf = Nothing
                    ' "-P5000" sets 5000. If the parse fails, tcpPort keeps its value.
                    If Int32.TryParse(s.Substring(2), tmp) Then tcpPort = tmp
                    '// If it's "-P" with no port following, that's OK
                    tcpAutoconnect = True

                    '// and if so, I'm going to shut myself down if/when control is lost.
                    tcpAutoShutdown = True

                    ' Checking the box is what makes Timer1 start connecting to USB.
                    Me.CheckBox1.Checked = True
                End If
            End If
        Next


        ' conf is Nothing after a successful -P and "" when there was none, so in both cases the
        ' argument list is shown.
        If Not String.IsNullOrEmpty(conf) Then
            TextBox2.Text = conf
        Else
            TextBox2.Text = sb.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Forces handle creation even while hidden, so timers run, and allows a true visibility only
    ''' when -show was given.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(value As Boolean)
        If Not Me.IsHandleCreated Then
            Me.CreateHandle()
            ' Mono ticks a main form's timers only once the form has loaded, which a hidden form never does.
            Me.OnCreateControl()
            ' handleStartup first, so -show is known also when this first call comes from Application.Run (Mono).
            handleStartup()
            MyBase.SetVisibleCore(If(value AndAlso allowShow, True, False))
        Else
            MyBase.SetVisibleCore(If(value AndAlso allowShow, True, False))
        End If
    End Sub


    ''' <summary>
    ''' Returns True at once if the interface is alive. Otherwise it searches for the device. The
    ''' first time, it builds the interface, the filters and both sockets; on later calls it only
    ''' restarts the existing interface on the new stream, so TCP helpers bound to mySock0 or
    ''' mySock1 stay attached.
    ''' </summary>
    Public Function ConnectIfNeeded() As Boolean
        If (Me.myIntf IsNot Nothing) AndAlso myIntf.isAlive Then
            Return True
        End If
        If Not impH.findHID() Then
            Return False
        End If

        If (Me.myIntf Is Nothing) Then
            Me.myIntf = New hidInterface(impH.defaultInst.fileStreamDeviceData)

            Dim idler As New IdleFilter
            myIntf.AddFilter(idler)

            Dim sockMomma = New usbSockMaster(myIntf)
            mySock0 = sockMomma.getSock(0)
            mySock1 = sockMomma.getSock(1)
            mySockMaster = sockMomma

            myIntf.AddFilter(sockMomma)

            Return True

        Else

            myIntf.Restart(impH.defaultInst.fileStreamDeviceData)
            Return True
        End If

    End Function

    Private Sub btnConnect1_Click(sender As Object, e As EventArgs) Handles btnConnect1.Click
        ' Sends one fixed packet from offset 0. If no device is found, the title becomes "BLAH"
        ' instead.
        If (ConnectIfNeeded()) Then

            Dim rval = misc.hexToArr("0080F8D7")
            Dim invokations As String() = {"80F8D7"}

            Dim abc As New Text.StringBuilder
            myIntf.WritePacket(rval, 0, rval.Length)
        Else
            Me.Text = "BLAH"
        End If
    End Sub

    Public Sub writeDone(asr As IAsyncResult)
        System.Diagnostics.Debug.Print("Sent")
    End Sub

    ''' <summary>
    ''' Main loop: keep the lock and the USB link, handle watchdog expiry, start and police the TCP
    ''' helper, poll sockets, then update the status text.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Dim tnow = DateTime.Now

        Dim newWindowTitle As String = WindowTitle
        TimeSpentInTick.Start()
        ' Example: if 200 ms of wall time passed since the last tick, 200 is added to
        ' prevProgramLiveTime and 150 to timeCredited.
        Dim timeToCredit As Long = ProgramLiveTime.ElapsedMilliseconds - prevProgramLiveTime
        prevProgramLiveTime += timeToCredit
        timeCredited += (timeToCredit * 3) \ 4

        If timeCredited > (TimeSpentInTick.ElapsedMilliseconds + 60) Then timeCredited = TimeSpentInTick.ElapsedMilliseconds + 60


        If (CheckBox1.Checked) Then

            Dim errConf As String = ""
            ' The lock is re-checked every tick. Losing it unchecks the box, so the next tick
            ' takes the Else branch and releases it.
            If (Not ExclusivityManager.GlobalAcquireOrHold(errConf)) Then
                CheckBox1.Checked = False
                TextBox1.Text = errConf
            End If

            Dim rval As Boolean = ConnectIfNeeded()

            If (autoConnectTimeout > tnow) Then

                newWindowTitle = String.Format("Timeout in {0:0.00}", (autoConnectTimeout - tnow).TotalSeconds)
            Else
                ' On the first expiry the deadline is set to MinValue and USB is unchecked. If the
                ' deadline is already MinValue, a fresh 10 s deadline is armed instead.
                If (autoConnectTimeout <> DateTime.MinValue) Then


                    Debug.Print("{0} {1} {2}", autoConnectTimeout, DateTime.Now, (DateTime.Now - autoConnectTimeout).TotalMilliseconds)
                    Me.CheckBox1.Text = String.Format("!!{0}", (DateTime.Now - autoConnectTimeout).TotalSeconds)
                    autoConnectTimeout = DateTime.MinValue

                    Me.CheckBox1.Checked = False
                    newWindowTitle = "TIMED OUT"
                Else


                    autoConnectTimeout = DateTime.Now.AddSeconds(10)
                End If
            End If

            ' Runs after ConnectIfNeeded, so mySockMaster may exist by now. If it doesn't, the
            ' helper stays Nothing and the check just below treats that as failure.
            If (tcpAutoconnect) Then
                tcpAutoconnect = False
                tcpConnectIfNeeded()
            End If
            If (tcpAutoShutdown) Then

                ' No helper, or a failed connection, ends the session: the magenta form closes per
                ' autoKillTime.
                If (myTcpServerHelper Is Nothing) OrElse myTcpServerHelper.tcpConnectionFailure Then
                    'close me cause i'm a lump.
                    tcpAutoShutdown = False

                    autoKillTime = If(allowShow, DateTime.Now.AddSeconds(10), DateTime.Now)
                    Me.BackColor = Color.Magenta

                    CheckBox1.Checked = False

                    Dim tmpHelper = myTcpServerHelper
                    If (Not tmpHelper Is Nothing) Then TextBox2.Text = tmpHelper.Status
                    CheckBox1.Text = "WUZZA!"
                Else
                    ' The box was cleared this tick by a timeout or by losing the lock, so the TCP
                    ' side is stopped and the form closes on an orange background.
                    If (Not CheckBox1.Checked) Then
                        myTcpServerHelper.kill()
                        ' kill the helper
                        TextBox2.Text = "USB disconnected"
                        autoKillTime = If(allowShow, DateTime.Now.AddSeconds(10), DateTime.Now)
                        Me.BackColor = Color.Orange
                    End If
                End If

                Button2.Text = (tnow.Millisecond Mod 1000).ToString()

            End If

            If (Not mySockMaster Is Nothing) Then
                Dim pollResult As Boolean = False
                ' An exception thrown during polling ends this tick's polls silently.
                Try
                    ' Four polls per tick. CheckBox1 turns red during each poll and black after,
                    ' and Refresh repaints it at once.
                    For i As Integer = 1 To 4
                        sockPollCount += 1

                        CheckBox1.Text = String.Format("{0} {1} {2}  ph={3} pr={4}   ec={5}", sockPollCount, myIntf.writtenPacketCount, myIntf.packetsSent, myIntf.packetsHandled, myIntf.packetsReceived, mySockMaster.rxEventCount)

                        CheckBox1.ForeColor = Color.Red

                        CheckBox1.Refresh()
                        mySockMaster.sockPoll(pollResult)
                        CheckBox1.ForeColor = Color.Black

                        CheckBox1.Refresh()

                        newWindowTitle = mySock1.StatusReport() & String.Format("Time={0:0.00} {1}", (autoConnectTimeout - tnow).TotalSeconds, usbsockHandler.unitReportsIdle)

                        ' Any new packet pushes the deadline forward: by 494 ms if the unit
                        ' reports idle, by 19994 ms otherwise.
                        If (prevPacketsReceived <> myIntf.packetsReceived) Then
                            prevPacketsReceived = myIntf.packetsReceived

                            autoConnectTimeout = tnow.AddMilliseconds(If(usbsockHandler.unitReportsIdle, 494, 19994))

                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        Else


            ' Unchecked: free the lock for other instances and disarm the watchdog.
            ExclusivityManager.GlobalRelease()
            autoConnectTimeout = DateTime.MinValue
        End If

        If (Not myTcpServerHelper Is Nothing) Then
            Dim newStatus = myTcpServerHelper.Status
            ' TextBox2 is only rewritten when the helper's status text changes.
            If newStatus <> lastStatus Then
                TextBox2.Text = newStatus
                lastStatus = newStatus
            End If
        End If

        If newWindowTitle <> WindowTitle Then
            WindowTitle = newWindowTitle
            Me.Text = WindowTitle
        End If
        TimeSpentInTick.Stop()

        ' Each time total tick time passes the threshold, the threshold rises by 1000 ms. Example:
        ' at 1 s, 2 s and 3 s of busy time, 1000, 2000 and 3000 are written.
        If (TimeSpentInTick.ElapsedMilliseconds > timeLoggedInTick) Then
            timeLoggedInTick += 1000.0

            If (reqTimeLogThingie) Then
                File.WriteAllText("c:\temp\timeInTick.txt", timeLoggedInTick.ToString())
            End If


        End If
    End Sub

    Private WithEvents myTcpServerHelper As tcpSerHelper
    Private autoStartToken As String

    ''' <summary>
    ''' Passed as the log callback to each tcpSerHelper; its body is empty, so logged data is
    ''' dropped.
    ''' </summary>
    Public Sub tcpLogProc(dat As Byte(), ofs As Integer, len As Integer, fc As Color, bc As Color)
    End Sub
    ''' <summary>
    ''' Replaces any running helper with a new one on mySock1 and tcpPort. It only does this once
    ''' USB is live; otherwise it reports that in TextBox2.
    ''' </summary>
    Public Sub tcpConnectIfNeeded()
        Dim myHelper = myTcpServerHelper

        If mySockMaster IsNot Nothing Then
            If myHelper IsNot Nothing Then
                Try
                    myHelper.kill()
                Catch ex As Exception
                    TextBox1.Text = ex.Message
                End Try
            End If
            Me.myTcpServerHelper = New tcpSerHelper(mySock1, AddressOf tcpLogProc, autoStartToken, tcpPort)

        Else
            TextBox2.Text = "USB not live yet"

        End If


    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        tcpConnectIfNeeded()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Dumps the whole log into TextBox1 and selects it for copying.
        TextBox1.Text = ezLogger.allAsString()
        TextBox1.Focus()
        TextBox1.SelectAll()
    End Sub

    Private Sub btnReboot_Click(sender As Object, e As EventArgs) Handles btnReboot.Click
        Dim rval = misc.hexToArr("0080F701010100")
        ' ReDim to index 62 gives a 63-byte buffer, zero-filled past the given bytes.
        ReDim Preserve rval(62)


        ConnectIfNeeded()
        ' Sent through impH directly, whether or not ConnectIfNeeded succeeded.
        impH.SendTest(rval, 0, rval.Length)
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Button1.Text = String.Format("busy={0}" & vbCr & vbLf + "Allow={1}" & vbCr & vbLf + "total={2}", TimeSpentInTick.ElapsedMilliseconds, timeCredited, ProgramLiveTime.ElapsedMilliseconds)

        ' This is the only place autoKillTime is acted on.
        If (DateTime.Now > autoKillTime) Then
            Me.Close()
        End If
    End Sub

    Private acceptTcpThread As Thread
    Private acceptTcpSocket As System.Net.Sockets.Socket
    Private acceptTcpHelper As tcpSerHelper
    ''' <summary>
    ''' Stop flag set by the UI thread; the listener checks it between 10 ms polls.
    ''' </summary>
    Private acceptTcpLive As Boolean


    ''' <summary>
    ''' Background listener on any address, port 4309, backlog 1. UI colours go through BeginInvoke
    ''' because this is not the UI thread: aqua while starting, orange while waiting, green on
    ''' accept, purple on exit. Each new client kills the previous helper, so at most one client at
    ''' a time is served on mySock0.
    ''' </summary>
    Sub acceptTcpThreadProc()
        Dim nettail As Net.Sockets.Socket
        Try
            Me.BeginInvoke(Sub() Me.btnAcceptTCP.BackColor = Color.Aqua)
            Console.Write("Listening...")
            acceptTcpSocket = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
            acceptTcpSocket.Bind(New System.Net.IPEndPoint(0, 4309))
            acceptTcpSocket.Listen(1)

            While acceptTcpLive
                Me.BeginInvoke(Sub() Me.btnAcceptTCP.BackColor = Color.Orange)
                ' The Poll timeout is in microseconds: 10000 is 10 ms, so clearing acceptTcpLive
                ' stops the loop within about that long.
                If (acceptTcpSocket.Poll(10000, Net.Sockets.SelectMode.SelectRead)) Then
                    If acceptTcpHelper IsNot Nothing Then acceptTcpHelper.kill()
                    nettail = acceptTcpSocket.Accept()
                    Console.Write("Accepted...")
                    Me.BeginInvoke(Sub() Me.btnAcceptTCP.BackColor = Color.Green)
                    acceptTcpHelper = New tcpSerHelper(mySock0, AddressOf Me.tcpLogProc, autoStartToken, nettail)
                End If
            End While
        Catch ex As Exception
        Finally
            acceptTcpSocket.Dispose()
            ' Cleared so the button can start a new listener.
            acceptTcpThread = Nothing
            Me.BeginInvoke(Sub() Me.btnAcceptTCP.BackColor = Color.Purple)
            Console.WriteLine("Gave up listening: {0}", acceptTcpLive)
        End Try
    End Sub


    ''' <summary>
    ''' Toggles the listener: starts a thread if none exists, otherwise asks the running one to
    ''' stop.
    ''' </summary>
    Private Sub btnAcceptTCP_Click(sender As Object, e As EventArgs) Handles btnAcceptTCP.Click
        If acceptTcpThread Is Nothing Then
            acceptTcpLive = True
            Me.btnAcceptTCP.BackColor = Color.White
            acceptTcpThread = New Thread(AddressOf acceptTcpThreadProc) With {.IsBackground = True}

            acceptTcpThread.Start()
        Else
            acceptTcpLive = False
            Me.btnAcceptTCP.BackColor = Color.Red
        End If
    End Sub
End Class
