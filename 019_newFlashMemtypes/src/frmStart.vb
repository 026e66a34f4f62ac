''' <summary>
''' The lock server's start form: opens the TCP server (port 4308, or -P&lt;port&gt; on the command
''' line), shows the server's messages, starts the USB relay when a client asks for USB, and
''' closes on #BYE.
''' </summary>
Public Class frmStart
    Public Shared theFrmStart As frmStart
    ''' <summary>Relay tokens handed out on a relay's command line; clsTcpConn takes a relay only with one.</summary>
    Public Shared expectedUsbTokens As New Dictionary(Of String, DateTime)
    Public Shared usbHidLsmonName As String
    Public Shared ForceDetailCapture As Boolean
    Private Shared usbHoldoffUntil As DateTime

    Public disableUSB As Boolean
    Public usbTurnOnRequests As Integer
    Public newFlashCode As Boolean
    Public theTalsanix As New clsTalsanix
    Public theTalsanixOk As Boolean = True
    Public tcpPort As Integer = 4308

    Private tcpServer As New clsTcpServer
    Private showRequested As Boolean
    Private relayProcesses As New Dictionary(Of String, Process)

    Public Sub New()
        InitializeComponent()
        theFrmStart = Me
        For Each arg As String In My.Application.CommandLineArgs
            Dim p As Integer
            If arg.StartsWith("-P", StringComparison.OrdinalIgnoreCase) AndAlso Integer.TryParse(arg.Substring(2), p) Then tcpPort = p
        Next
    End Sub

    ''' <summary>Opens the server on tcpPort and polls it on a background thread until the server stops.</summary>
    Public Sub startServer()
        tcpServer.runServer(tcpPort)
        Dim th As New Threading.Thread(Sub()
                                 ThreadName = "TCP server"
                                 While sysAlive
                                     tcpServer.pollServer()
                                 End While
                             End Sub)
        th.IsBackground = True
        th.Start()
        showEvtMsg("LockServ listening on port " & tcpPort)
    End Sub

    Private Sub frmStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = "LockServ " & My.Resources.Version
        startServer()
    End Sub

    Public Sub requestQuit()
        quitRequested = True
    End Sub

    Public Sub requestShow()
        showRequested = True
    End Sub

    ''' <summary>After a port fails to open, no relay is started for ten seconds.</summary>
    Public Shared Sub holdoffNewUsbs()
        usbHoldoffUntil = AdjNow().AddSeconds(10)
    End Sub

    ''' <summary>
    ''' Shows whether USB is wanted; while a client wants it the relays beside this program (the
    ''' FTDI relay usbLockServ.exe, one for each FTDI adapter as each takes the first adapter not yet
    ''' open, and the HID relay a client named with #USBHIDLSMON) run, each with a fresh token, and
    ''' they are stopped when nobody wants it.
    ''' </summary>
    Public Sub updateIcons()
        Dim wanted As Boolean = usbTurnOnRequests > 0 AndAlso Not disableUSB
        Dim adapters As UInteger
        Call New FTD2XX_NET.FTDI().GetNumberOfDevices(adapters)
        For Each key As String In Enumerable.Range(1, CInt(Math.Max(adapters, 1UI))).Select(Function(i) "usbLockServ.exe|" & i).Concat({usbHidLsmonName})
            If String.IsNullOrEmpty(key) Then Continue For
            Dim name As String = key.Split("|"c)(0)
            Dim p As Process = Nothing
            relayProcesses.TryGetValue(key, p)
            If wanted AndAlso (p Is Nothing OrElse p.HasExited) AndAlso AdjNow() >= usbHoldoffUntil Then
                Dim relay As String = IO.Path.Combine(Application.StartupPath, name)
                If IO.File.Exists(relay) Then
                    Dim token As String = Convert.ToBase64String(Guid.NewGuid.ToByteArray)
                    SyncLock expectedUsbTokens
                        expectedUsbTokens(token) = AdjNow()
                    End SyncLock
                    relayProcesses(key) = Process.Start(relay, String.Format("-EXT -T{0} -P{1}", token, tcpPort))
                End If
            ElseIf Not wanted AndAlso p IsNot Nothing AndAlso Not p.HasExited Then
                p.Kill()
                relayProcesses.Remove(key)
            End If
        Next
    End Sub

    Private Sub tmrMain_Tick(sender As Object, e As EventArgs) Handles tmrMain.Tick
        Static reader As New clsQueue(Of String).reader(msgQueue)
        ' One layout for all the messages read (laid out at each one, the list fell behind the locks' messages
        ' under Mono and the tick never ended, so the main thread answered no client).
        lstMsgs.BeginUpdate()
        While reader.anyData()
            lstMsgs.Items.Add(reader.read())
            If lstMsgs.Items.Count > 1000 Then lstMsgs.Items.RemoveAt(0)
        End While
        lstMsgs.EndUpdate()
        If showRequested Then
            showRequested = False
            Show()
            WindowState = FormWindowState.Normal
            Activate()
        End If
        If quitRequested Then Close()
    End Sub

    Private Sub frmStart_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        quitRequested = True
        sysAlive = False
        For Each p As Process In relayProcesses.Values
            If Not p.HasExited Then p.Kill()
        Next
    End Sub

    ''' <summary>Shows a new lock's image as the database holds it, in the flash querier.</summary>
    Private Sub mnuLockImage_Click(sender As Object, e As EventArgs) Handles mnuLockImage.Click
        Dim sn As String = InputBox("Lock serial number (16 hex digits)", "Lock image")
        If sn.Length <> 16 Then Return
        Dim lk As New clsNewFlash With {.lockSN = HexToArr(sn)}
        If lk.loadFromDatabase(0) Then
            Call New frmNewFlashQuerier With {.theLock = lk}.Show()
        End If
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        requestQuit()
    End Sub
End Class
