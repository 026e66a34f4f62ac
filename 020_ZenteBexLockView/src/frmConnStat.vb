' Runs a step-by-step network diagnostic on a lock's network module and shows each result on the
' form. BeginTesting clears the display and then runs one of four sequences, chosen by module
' kind: two wireless radio sequences and two Ethernet sequences. Each sequence reads identity
' data, finds the server IP and port, pings the server, opens a TCP socket and then calls
' TestDatabaseConn to check that the lock updated its database row. Any failure stores a code in
' _errNum, which the Analyze button turns into help text. isAborting and isConnecting are shared
' with the Abort button and the unload handler so a running test can stop, and the form cannot
' close while a radio connection is being opened.
Imports System.Threading
Imports System.Data.Entity
Imports System.Data.Entity.SqlServer
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.VB6Winsock
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers
''' <summary>
''' Diagnostic form; the test sequences below run on the UI thread and drive the form's own labels
''' and text boxes directly.
''' </summary>
Class frmConnStat

    Inherits VB6Form

    ''' <summary>
    ''' Failure code for the most recent test run. ClearForm resets it to 0, and each failure point
    ''' sets a value from 1 to 10 that cmdAnalyze_Click maps to help text. A later failure
    ''' overwrites an earlier one.
    ''' </summary>
    Private _errNum As Short
    ''' <summary>
    ''' Set by the Abort button and by the unload handler. The sequences read it only between steps,
    ''' so the command in progress always finishes first.
    ''' </summary>
    Private isAborting As Boolean
    ''' <summary>
    ''' True only while BeginTesting is inside ConnectToWirelessRadio. Form_QueryUnload reads it to
    ''' refuse closing during that call.
    ''' </summary>
    Private isConnecting As Boolean
    ''' <summary>
    ''' MsgQuestions marks a result as not yet known. ClearForm writes it into every result label
    ''' and text box, and some steps leave it in place when their result cannot be decided.
    ''' </summary>
    Const MsgAllPass As String = "*** All Pass! ***"
    Const MsgFail As String = "Fail"
    Const MsgPass As String = "Pass"
    Const MsgQuestions As String = "???"

    ''' <summary>
    ''' Built in InitializeComponents from lblTest_009 down to lblTest_000, so index 0 is the
    ''' lblTest_009 control. Even indices hold test names with tooltips; odd indices hold results: 1
    ''' SSID, 3 IP, 5 ping, 7 socket, 9 database.
    ''' </summary>
    Public lblTest As VB6ControlArray(Of VB6Label)
    Public Label4 As VB6ControlArray(Of VB6Label)
    Public Line1 As VB6ControlArray(Of DorteTia.VBPowerPack.VB6LinePP)
    Public Label1 As VB6ControlArray(Of VB6Label)

    ''' <summary>
    ''' Runs once per type, so the VB6 support library is set up before any instance of this form is
    ''' built.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        lblTest = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblTest_009, lblTest_008, lblTest_007, lblTest_006, lblTest_005, lblTest_004, lblTest_003, lblTest_002, lblTest_001, lblTest_000})
        Label4 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label4_000, Label4_001})
        Line1 = New VB6ControlArray(Of DorteTia.VBPowerPack.VB6LinePP)(New DorteTia.VBPowerPack.VB6LinePP() {Line1_001, Line1_000})
        Label1 = New VB6ControlArray(Of VB6Label)(New VB6Label() {Label1_011, Label1_010})
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Sets only the flag. TestConnectOne's IP retry loop and the isAborting checks between steps
    ''' end the run at their next check.
    ''' </summary>
    Private Sub cmdAbort_Click() Handles cmdAbort.Click

        isAborting = True

    End Sub

    ''' <summary>
    ''' Turns _errNum into a title and a help text and shows them in a modal box. The button is
    ''' visible only after a failure path sets it visible.
    ''' </summary>
    Private Sub cmdAnalyze_Click() Handles cmdAnalyze.Click

        Dim strHelp As String = ""
        Dim strTitle As String = ""

        Select Case _errNum

            Case 1
                strTitle = "Update Issue"
                strHelp = "What went wrong: The database did not update when the lock called in." & vbCrLf & _
                          "What to check: Ensure the databases selected here and on the server are the same." & vbCrLf & _
                          "Note: Check Windows Firewall on the LockView Server;" & vbCrLf & _
                          "Create an exception for Lockserv.exe and enable port 4308 if ports are blocked or disable Windows Firewall to complete the test."

            Case 2

                strTitle = "Missing Records"
                strHelp = "What went wrong: The database does not contain data for this lock." & vbCrLf & _
                          "What to check: Ensure the databases selected here and on the server are the same."

            Case 3

                strTitle = "Communication Glitch"
                strHelp = "What went wrong: Data was lost or corrupted during communication with the lock/module." & vbCrLf & _
                          "What to check: This is not a network issue, but an internal dataflow error; ensure cabling is intact and try retesting."

            Case 4

                strTitle = "Socket Issue"
                strHelp = "What went wrong: The wireless module could not open a TCP socket to the server." & vbCrLf & _
                          "What to check: First, retest; failing that, ensure the server is configured to accept incoming connections on the designated port."

            Case 5

                strTitle = "PING Issue"
                strHelp = "What went wrong: The server did not respond to a PING from the module." & vbCrLf & _
                          "What to check: First, retest; failing that, ensure the module was programmed with the correct server IP." & vbCrLf & _
                          "Note:  If using a Windows 7/Server 2008  LockView Server ICMP Requests (Incoming Pings) are blocked by default." & vbCrLf & _
                          "Enable ICMP Requests through Windows Firewall or Disable Windows Firewall to complete the test." & vbCrLf & _
                          "See: http://technet.microsoft.com/en-us/library/cc749323%28WS.10%29.aspx"
            Case 6

                strTitle = "Server Undefined"
                strHelp = "What went wrong: The server IP and Port parameters are not known." & vbCrLf & _
                          "What to check: Has this module been programmed? If so, the programming may have failed to take." & vbCrLf & _
                          "Return to Configuration screen, 'Save Settings to Module' again, and ensure the save reports success."

            Case 7

                strTitle = "DHCP Issue"
                strHelp = "What went wrong: The module did not get an IP dynamically assigned." & vbCrLf & _
                    "What to check: first retest; then verify the module settings and ensure lock" & vbCrLf & _
                    "  is in range of the access point. Lock was not able to gain network access."

            Case 8

                strTitle = "Set Security Issue"
                strHelp = "What went wrong: The module did not accept the 'set security mode' block." & vbCrLf & _
                    "What to check: first retest; then verify the module settings." & vbCrLf & _
                    "Contact Support if the situation continues."

            Case 9

                strTitle = "Security Mode Issue"
                strHelp = "What went wrong: Command parser failed to retrieve the Security Mode." & vbCrLf & _
                    "What to check: first retest; then verify the module settings." & vbCrLf & _
                    "Contact Support if the situation continues."

            Case 10

                strTitle = "AP Join Issue"
                strHelp = "What went wrong: The module was unable to Join the with the Access Point." & vbCrLf & _
                    "What to check: first retest; then verify the module settings and ensure lock" & vbCrLf & _
                    "  is in range of the access point. Lock was not able to gain network access."

            ' Also covers 0, which ClearForm sets and which remains when a failure path records no
            ' specific code.
            Case Else
                strTitle = "Unknown"
                strHelp = "Analysis not available"

        End Select

        ' Joins the title and help with two "<br>" tags, the same line-break markup that
        ' TestDatabaseConn uses in its modal prompt.
        FormHelper.ModalMsgInfo(String.Format("{0}{1}{1}{2}", strTitle, "<br>", strHelp))

    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Unload6(Me)
    End Sub

    ''' <summary>
    ''' Resets the display before a run. It disables Close and Retest, which stay off until
    ''' BeginTesting finishes, and hides Analyze and Abort.
    ''' </summary>
    Private Sub ClearForm()

        cmdClose.Enabled = False
        cmdRetest.Enabled = False
        lblStatus.ForeColor = Color.Black

        ' Steps through odd indices 1, 3, 5, 7 and 9 only, the result labels. The even name labels
        ' keep their captions.
        For sub1 As Short = 1 To 9 Step 2
            lblTest(sub1).ForeColor = Color.Black
            lblTest(sub1).Caption = MsgQuestions
        Next

        txtFirmware.Text = MsgQuestions
        txtMAC.Text = MsgQuestions
        txtLIP.Text = MsgQuestions
        txtSIP.Text = MsgQuestions
        txtPort.Text = MsgQuestions

        lblStatus.Caption = ""
        lblIPtype.Caption = ""

        cmdAnalyze.Visible = False
        cmdAbort.Visible = False

        _errNum = 0

    End Sub

    ''' <summary>
    ''' Clears the form and then dispatches to one test sequence. Wireless modules connect first and
    ''' pick the radio test by radio type. Wired modules pick an Ethernet test by a bit of
    ''' ConnectedLockType.
    ''' </summary>
    Private Sub BeginTesting()

        Call ClearForm()

        lblStatus.Caption = "Begin Testing ..."
        isAborting = False

        If IsWirelessModule Then

            fraFW.Visible = True
            ' Raised just around the connect call, so a close request during the connection is
            ' cancelled instead of tearing down the form mid-call.
            isConnecting = True

            If ConnectToWirelessRadio(Me) Then

                isConnecting = False

                If IsNorviRelRadio() Then

                    TestNorviRel()

                Else

                    TestConnectOne()        'we're using the ConnectOne serial radio

                End If

            Else

                ' Connection failed, so no test runs. The result labels keep the "???" that
                ' ClearForm wrote, and lblStatus stays empty.
                DisconnectFromWireless(Me)
                isConnecting = False

            End If

        Else

            fraFW.Visible = False

            ' A zero value for bit 4 of ConnectedLockType selects the ConnectOne Ethernet test. A
            ' set bit selects the LanxV1 test. TestDatabaseConn uses the same bit to choose its
            ' on-screen instructions.
            If (ConnectedLockType And 4) = 0 Then

                TestConnOneEthernet()

            Else

                TestLanxV1Ethernet()

            End If

        End If

        ' Re-enabled only after the chosen sequence returns, so Retest cannot start a second run
        ' on top of a running one.
        cmdClose.Enabled = True
        cmdRetest.Enabled = True

    End Sub

    Private Sub cmdRetest_Click() Handles cmdRetest.Click

        Call BeginTesting()

    End Sub

    ''' <summary>
    ''' Any close request also sets isAborting, so a running sequence stops at its next check.
    ''' Cancel = 1 blocks the close only while isConnecting is True.
    ''' </summary>
    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles _
    MyBase.QueryUnload

        isAborting = True
        If isConnecting Then Cancel = 1

    End Sub

    ''' <summary>
    ''' InitMe runs before the tooltips are set, so the hidden SSID rows on wired modules still get
    ''' their text but never show it.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load

        Call InitMe()

        lblTest(0).ToolTipText = "If the SSID you entered does not match a broadcast SSID, " & _
                    "this test result remains '???' until a subsequent test proves the SSID to be valid."

        lblTest(2).ToolTipText = "This test verifies that a DHCP configured module has been " & _
                    "assigned an IP by the DHCP server."

        lblTest(4).ToolTipText = "This test verifies that the LockServ server at the designated " & _
                    "IP responds to a PING from this network module."

        lblTest(6).ToolTipText = "This test verifies that this network module can establish a " & _
                     "TCP socket connection with the LockServ application on the LockServ " & _
                     "server at the defined IP:Port."

        lblTest(8).ToolTipText = "This test verifies that this network module communicates with " & _
                    "the database on the LockServ server, proving that the DSN configurations " & _
                    "on both this machine and the LockServ server are correct."

    End Sub

    ''' <summary>
    ''' Testing starts from Shown rather than Load, so the form and its progress bar are on screen
    ''' while the slow module commands run.
    ''' </summary>
    Private Sub Form_Shown() Handles MyBase.Shown

        Call BeginTesting()

    End Sub

    ''' <summary>
    ''' Clears the flag that InitMe set, so other code can tell whether this form is open.
    ''' </summary>
    Private Sub Form_Closed() Handles MyBase.Closed

        bConnStatOpen = False

    End Sub

    ''' <summary>
    ''' Hides the SSID name and result labels for wired modules and moves rows 2 to 9 up by 390 to
    ''' close the gap. It also marks the form as open.
    ''' </summary>
    Private Sub InitMe()

        Dim sub1 As Short

        fraFW.Visible = False

        If Not IsWirelessModule Then

            lblTest(0).Visible = False
            lblTest(1).Visible = False

            For sub1 = 2 To 9
                ' The offset is applied on every load of a wired-module form, starting from the
                ' designer positions.
                lblTest(sub1).Top -= 390
            Next

        End If

        bConnStatOpen = True

    End Sub

    ''' <summary>
    ''' Opens its own Ethernet session with an empty port argument and sends a fixed command whose
    ''' reply must contain "IP". It then labels the IP type from the reply and walks the module back
    ''' out of its setup submenu. It always disconnects before returning.
    ''' </summary>
    Private Sub ShowLanxV1EthernetIPtype()

        'this is a (hack) counter that is used when entering
        'submode under Comfy 1.8

        Dim Response As String = ""
        Dim SendCmd As String
        Dim SubModeCounter As Short
        Dim ExitLoop As Boolean

        'setup and test Ethernet connection

        If ConnectToLanxV1Ethernet(Me, "") Then

            Call InitPBar(10, "")

            SendCmd = "Z:B27E0000050A500A300D"

            SendTCPmsg(SendCmd, "%Z", Nothing, 15)
            If Not GoodResponse(Me, "IP", 70) Then GoTo ExitWithFail

            'approximate location of the IP address
            Response = FormatTag(CType(Tag, String))
            ' Finds the first "(" and reads the next three characters. For example, "(000" gives
            ' "000" and the "(Dynamic)" label; any other three characters give "(Static)". A reply
            ' without "(" jumps to ExitWithFail.
            SubModeCounter = InStr(1, Response, "(")
            If SubModeCounter = 0 Then GoTo ExitWithFail
            Response = Mid(Response, SubModeCounter + 1, 3)

            If Response = "000" Then
                lblIPtype.Caption = "(Dynamic)"
            Else
                lblIPtype.Caption = "(Static)"
            End If


            'If you don't send 14 '&\r' over large modulus of time, it kicks back to Main menu

            SubModeCounter = 0
            ExitLoop = False

            ' Sends the same step command up to 14 times and stops early once a reply contains
            ' "Change Setup". Each reply is read from Tag after GoodResponse, whose result is
            ' ignored here.
            While SubModeCounter < 14 And Not ExitLoop

                SetPBar(-91)

                SendCmd = "Z:B27E00000505500A0D"
                SendTCPmsg(SendCmd, "%Z", Nothing, 15)
                Call GoodResponse(Me, "", 70)
                Response = FormatTag(CType(Tag, String))
                If InStr(1, Response, "Change Setup") > 0 Then
                    ExitLoop = True
                End If

                SubModeCounter += 1

            End While

            ' The closing command is sent only if the "Change Setup" menu was reached. After 14
            ' tries without it, the session is simply dropped.
            If ExitLoop Then
                SendCmd = "Z:B27E0000050A500A380D"
                SendTCPmsg(SendCmd, "%Z", Nothing, 15)
            End If

            ClosePBar()

        End If

        DisconnectFromEthernet()
        Exit Sub

' Shows "???" as the IP type and tears down the progress bar and the connection that this routine
' opened.
ExitWithFail:

        lblIPtype.Caption = MsgQuestions
        ClosePBar()
        DisconnectFromEthernet()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Runs the LanxV1 Ethernet checks in order: IP type, MAC, local IP, server ping, then the
    ''' database. Each hard failure sets _errNum and jumps to PartyOver; a MAC failure is reported
    ''' but does not stop the run.
    ''' </summary>
    Private Sub TestLanxV1Ethernet()

        'this sub basically sets up the TCP Ethernet call
        'preemptively and calls subs to execute the various 
        'tests.

        Dim Response As String = ""

        ShowLanxV1EthernetIPtype()

        lblStatus.Caption = ""

        ' Tries the "z" connection argument first. If that fails, it disconnects and retries with
        ' "y". Only a double failure counts as a communication error (code 3).
        If Not ConnectToLanxV1Ethernet(Me, "z") Then

            'just try another port if the first one failed
            DisconnectFromEthernet()
            If Not ConnectToLanxV1Ethernet(Me, "y") Then

                lblStatus.ForeColor = Color.Red
                lblStatus.Caption = "Unable to talk to module"
                _errNum = 3
                GoTo PartyOver

            End If


        End If

        'setup and test Ethernet connection

        Call InitPBar(5, "")
        ' Loads txtSIP and txtPort from the stored setting. An empty txtSIP afterwards means no
        ' server is defined, which fails with code 6.
        Call FillServIpPort()

        If txtSIP.Text = "" Then

            lblTest(5).ForeColor = Color.Red
            lblTest(5).Caption = MsgFail
            lblStatus.ForeColor = Color.Red
            lblStatus.Caption = "Server IP/port undefined"
            _errNum = 6
            GoTo PartyOver

        End If

        Call SetPBar(-91)

        If Not SendLanxV1EthernetCommand(Me, "GM" & vbCr) Then

            lblStatus.ForeColor = Color.Red
            lblStatus.Caption = "Failed to get MAC"
            txtMAC.Text = MsgQuestions

        Else

            Response = FormatTag(CType(Tag, String))        'returns "MAC: 00:aa:bb:cc:dd:ee"
            ' Takes the first run of six colon-separated hex pairs in the reply, so any text
            ' around the MAC is dropped before it is shown and saved.
            Dim macMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Response, "[0-9A-Fa-f]{2}(:[0-9A-Fa-f]{2}){5}")

            If macMatch.Success Then
                Response = macMatch.Value
                Call ShowMAC(Response)
                Call SaveMacToJcObject(Response)
            Else
                lblStatus.ForeColor = Color.Red
                lblStatus.Caption = "Failed to get MAC"
                txtMAC.Text = MsgQuestions
            End If

        End If

        Call SetPBar(-91)

        If Not SendLanxV1EthernetCommand(Me, "NC" & vbCr) Then

            lblStatus.ForeColor = Color.Red
            lblStatus.Caption = "No response to 'NC'"
            _errNum = 3
            GoTo PartyOver

        Else

            'find IP
            Response = FormatTag(CType(Tag, String))
            ' Both tags must be present. For a reply like "IP x GW y", strIp = 1 and, with "GW" at
            ' 16, the Mid call at 468 reads 13 characters from position 3, which is the text
            ' between the tags, and then trims it.
            Dim strIp As Short = InStr(1, Response, "IP")
            Dim strGw As Short = InStr(1, Response, "GW")

            ' The product is zero when either tag is missing, so one test covers both cases.
            If strIp * strGw = 0 Then
                lblStatus.ForeColor = Color.Red
                lblStatus.Caption = "Bad response to 'NC'"

                lblTest(3).ForeColor = Color.Red
                lblTest(3).Caption = MsgFail
                _errNum = 3
                GoTo PartyOver

            End If

            Response = Trim(Mid(Response, strIp + 2, strGw - strIp - 2))

            ' An IP containing "000." is taken as not yet assigned by DHCP, which fails with code
            ' 7.
            If InStr(1, Response, "000.") > 0 Then

                lblStatus.ForeColor = Color.Red
                lblStatus.Caption = "IP has not been assigned"

                lblTest(3).ForeColor = Color.Red
                lblTest(3).Caption = MsgFail
                _errNum = 7
                GoTo PartyOver

            End If

            lblTest(3).Caption = MsgPass
            txtLIP.Text = Response

        End If

        Call SetPBar(-91)

        ' A command starting with "PI" makes SendLanxV1EthernetCommand wait for "Seq" instead of
        ' ">", so a ping is judged by that acknowledgement.
        If Not SendLanxV1EthernetCommand(Me, "PI " & txtSIP.Text & vbCr) Then

            lblStatus.ForeColor = Color.Red
            lblStatus.Caption = "Unable to PING server"
            lblTest(5).ForeColor = Color.Red
            lblTest(5).Caption = MsgFail
            _errNum = 5
            GoTo PartyOver

        End If

        lblTest(5).Caption = MsgPass

        Call SetPBar(-91)
        Call DisconnectFromEthernet()
        Call ClosePBar()

        ' When the manufacturer form is open, the database check is marked "NA" and skipped.
        ' Otherwise an abort is honored once more before the long manual database step.
        If IsManufOpen Then
            lblTest(9).Caption = "NA"
        Else
            If isAborting Then GoTo PartyOver           'exit on Abort before checking database
            If Not TestDatabaseConn() Then GoTo DatabaseFail
        End If

        ' Reached only after the database step has passed or been skipped.
        lblTest(7).Caption = MsgPass

        lblStatus.Caption = MsgAllPass               ' flag a pass.
        Exit Sub

' Shared exit for aborts and failures. It disconnects, closes the progress bar and shows Analyze,
' then falls through into DatabaseFail's Exit Sub.
PartyOver:              'abort or fail

        DisconnectFromEthernet()
        ClosePBar()
        cmdAnalyze.Visible = True


' A database failure lands here directly: the connection was already closed at 503, and
' TestDatabaseConn has already shown its own error and Analyze.
DatabaseFail:

        Exit Sub


    End Sub

    ''' <summary>
    ''' Sends one command to the LanxV1 module and checks its acknowledgement. The command is loaded
    ''' into the shared command arrays at SelectedIdx, assembled, sent, and the reply is awaited on
    ''' form.Tag. The cleaned reply is stored in aryResponse. The result is False if the send, the
    ''' wait or the "0&gt;" check fails.
    ''' </summary>
    Private Function SendLanxV1EthernetCommand(ByVal form As VB6Form, _
                                        Optional ByVal cmd As String = "") As Boolean

        '"form" is here as "Me" when checking the Settings subform
        'or as Form21 (Configuration selection form) when working from 
        'that module.
        'Cmd is the command string to be sent.  If NULL, data were
        'previously completely loaded into the module and are
        'advancing to the next command in the array through a 'Next' button.
        'If not, this may be the first entry to the routine for the command
        'and the command string needs parsing. Parsing is done with a 
        'simple call to SendOneLanxV1Command four characters at a time.

        'Given the command array index (Idx), this sub interrogates the
        'Start, Send and WaitFor arrays and sends the command(s) to the lock.

        Dim Idx As Short                'array index
        Dim WaitX As Short

        Dim WaitFor, NextResponse As String

        NextResponse = ""

        ' The shared arrays are cleared and refilled from cmd on every call, so only the slot at
        ' SelectedIdx is meaningful afterwards.
        ClearArrays()

        Idx = SelectedIdx

        FillArray(cmd, "")

        'get the first four characters in cmd, the terminator
        'eg:  "SM" & vbCrLf
        '"Seq" requires a different acknowledgement

        If Strings.Left(cmd, 2) = "PI" Then
            ' A ping reply ends with a "Seq" line rather than the usual ">" prompt, so the wait
            ' target changes with the command prefix.
            WaitFor = "Seq"
        Else
            WaitFor = ">"
        End If

        'compose the full command for this IDX
        Dim SendCmd As String = AssembleLanxV1EthernetCommand(Idx)

        If Not SendTCPmsg(SendCmd, "%Z", Nothing, 15) Then Return False

        ' The timeout is 15 plus the numeric wait value stored for this slot. For example, a
        ' stored "10" gives 25, and an empty or non-numeric entry gives Val 0, so 15.
        WaitX = CType(15 + Val(aryWaitFor(Idx)), Short)

        If GoodResponse(form, WaitFor, WaitX) Then
            'parse the response here.  If there is a 'payload'
            'there will be 1) the word 'Seq', followed by
            'a number and then a series of Ns.  Suck out the
            'N's and wait for them.  If not, "SM" will arrive,
            'indicating that the command was accepted.

            If WaitFor = "Seq" Then

                'get the number of Ns
                NextResponse = CType(form.Tag, String)

                ' After "Seq", a follow-up command is sent and ">" is awaited. That second wait
                ' overwrites form.Tag, so the ping reply saved in NextResponse is written back to
                ' Tag before it is stored.
                SendTCPmsg("Z:B27E00000514500A0D", "%Z", Nothing, 15)

                'now wait for the SMs.


                GoodResponse(form, ">", 20)

                form.Tag = NextResponse

            Else

                'finally check for the expected ">"

                If InStr(1, FormatTag(CType(form.Tag, String)), "0" & ">") = 0 Then Return False

            End If

            ' Also leaves the cleaned reply in Tag, where callers such as TestLanxV1Ethernet read
            ' it right after a True result.
            aryResponse(Idx) = FormatTag(CType(form.Tag, String))

        Else

            Return False

        End If

        Return True

    End Function


    ''' <summary>
    ''' Runs the ConnectOne Ethernet checks: MAC, IP (with a lease renew for dynamic IPs), server
    ''' ping, TCP socket, then the database. Failures set _errNum and go to PartyOver; success goes
    ''' to AllPass.
    ''' </summary>
    Private Sub TestConnOneEthernet()

        'this sub basically sets up the TCP Ethernet call
        'preemptively and calls subs to execute the various 
        'tests.

        Dim response As String = ""
        Dim Port As Short
        Dim Msg As String = ""

        ' With this handler, any runtime error resumes at the statement after the one that failed,
        ' so the sequence continues instead of leaving the routine.
        On Error GoTo HandleError

        Call InitPBar(10, "")
        Call SetPBar(-91)

        'call the radio with the default port and address

        If Not ConnectToConnOneRadio(Me) Then
            _errNum = 3
            GoTo PartyOver
        End If

        'setup and test Ethernet connection

        Call SetPBar(-91)

        If SendWirelessCommand(Me, "MACA", "", True, True, "") Then

            response = FormatTag(CType(Tag, String))
            Call ShowMAC(response)
            Call SaveMacToJcObject(response)

        End If

        Call SetPBar(-91)

        If SendWirelessCommand(Me, "DIP", "", True, True, "") Then

            response = FormatTag(CType(Tag, String))

            If response = "0.0.0.0" Then             'returned when IP has been released

                lblIPtype.Caption = "(Dynamic)"
                Call SendWirelessCommand(Me, "UP:0", "", False, True, "")       'renew IP lease

                Thread.Sleep(1500)                                      'a brief wait.
                ' Besides the fixed 1.5 s, it waits COESleep seconds from the registry. A stored 0
                ' adds nothing, and 5 adds 5000 ms.
                Dim sleepTime As Integer = Integer.Parse(clsSysParamUtil.GetRegistry("COESleep", ""))
                If sleepTime <> 0 Then
                    Thread.Sleep(sleepTime * 1000)
                End If

                If SendWirelessCommand(Me, "IPA", "", True, True, "") Then            'now check for IP

                    response = FormatTag(CType(Tag, String))

                    txtLIP.Text = response

                    If InStr(6, response, ".") > 0 And InStr(1, response, "0.0.0.0") = 0 Then
                        lblTest(1).Caption = MsgPass
                        lblTest(3).Caption = MsgPass
                        GoTo EtherContinue
                    Else

                        lblStatus.ForeColor = Color.Red
                        lblStatus.Caption = "Dynamic IP assignment failed"
                        _errNum = 7

                        lblTest(3).ForeColor = Color.Red
                        lblTest(3).Caption = MsgFail

                        Refresh()

                        ' After a dynamic IP failure, the user may store a new COESleep value for
                        ' the next run. Either answer then ends the run through PartyOver.
                        If FormHelper.ModalYesNo("Want to set a new ConnectOne Ethernet sleep value?") = System.Windows.Forms.DialogResult.Yes Then
                            clsSysParamUtil.SetRegistry("COESleep", InputBox("Sleep in seconds (0-30)", "Set Sleep", sleepTime.ToString))
                            GoTo FailetherCO_message
                        Else
                            GoTo FailetherCO_message
                        End If

                    End If

                Else

                    GoTo EtherContinue

' Reached only by GoTo from the failure branch above, and it forwards to PartyOver.
FailetherCO_message:

                    GoTo PartyOver

                End If

            Else            'IP exists, but did we release IP somehow?

                txtLIP.Text = response

                lblIPtype.Caption = "(Static)"

                If InStr(6, response, ".") > 0 Then
                    lblTest(3).Caption = MsgPass
                Else
                    lblTest(3).ForeColor = Color.Red
                    lblTest(3).Caption = MsgFail
                    lblStatus.ForeColor = Color.Red
                    lblStatus.Caption = "Retrieved IP is invalid"
                    _errNum = 3
                    GoTo PartyOver
                End If

            End If

        End If

' Reached after a good dynamic IP or straight through after the IP checks. From here the server is
' pinged and a socket is opened.
EtherContinue:

        Call SetPBar(-91)
        Call FillServIpPort()       'returns entries for 'ServerIP/Port'

        'try to ping to ServerIP

        If txtSIP.Text = "" Then

            ' No server defined: code 6 is recorded and the Else branch is skipped, so control
            ' falls to PartyOver.
            lblTest(5).ForeColor = Color.Red
            lblTest(5).Caption = MsgFail
            _errNum = 6

        Else

            If isAborting Then GoTo PartyOver

            If SendWirelessCommand(Me, "PING", txtSIP.Text, False, True, "I/") Then     'Send Ping

                ' The ping reply is taken from Tag from character 20 onward and decoded from hex.
                ' Any "ERR" in the decoded text counts as no response.
                response = HexToString(Mid(CType(Tag, String), 20))
                If InStr(1, response, "ERR") = 0 Then
                    lblTest(1).Caption = MsgPass
                    lblTest(5).Caption = MsgPass
                Else
                    lblStatus.ForeColor = Color.Red
                    lblStatus.Caption = "No PING response from " & txtSIP.Text
                    lblTest(5).ForeColor = Color.Red
                    lblTest(5).Caption = MsgFail
                    _errNum = 5
                    GoTo PartyOver
                End If

            End If

            Call SetPBar(-91)

            If isAborting Then GoTo PartyOver

            If SendWirelessCommand(Me, "STCP", txtSIP.Text & "," & txtPort.Text, False, True, "I/") Then

                response = FormatTag(CType(Tag, String))

                If InStr(1, response, "ERR") = 0 Then

                    lblTest(7).Caption = MsgPass

                    ' The socket handle is the text after the first "/" in the STCP reply, and it
                    ' is passed to SCLS to close the socket. With no "/", Port is 0 and the whole
                    ' reply is sent.
                    Port = InStr(1, response, "/")
                    Msg = Mid(response, Port + 1)
                    SendWirelessCommand(Me, "SCLS", Msg, False, True, "")     'close the socket

                Else

                    lblStatus.ForeColor = Color.Red
                    lblStatus.Caption = "No socket to LockServ"
                    lblTest(7).ForeColor = Color.Red
                    lblTest(7).Caption = MsgFail
                    _errNum = 4
                    GoTo PartyOver

                End If

            End If

            Call SetPBar(-91)
            Call DisconnectFromWireless(Me)
            Call ClosePBar()
            If IsManufOpen Then
                lblTest(9).Caption = "NA"
                GoTo AllPass
            Else
                If isAborting Then GoTo PartyOver           'exit on Abort before checking database
                ' Only a passing database test reaches AllPass. A failure falls to Exit Sub,
                ' because TestDatabaseConn has already shown its own error.
                If TestDatabaseConn() Then GoTo AllPass
            End If

            Exit Sub

        End If

' Shared exit for failures and aborts. It shows Analyze, marks an abort in the status line, and
' releases the radio and the progress bar.
PartyOver:

        cmdAnalyze.Visible = True
        If isAborting Then lblStatus.Caption = "TEST ABORTED"
        Call DisconnectFromWireless(Me)
        Call ClosePBar()
        Exit Sub

' Target of On Error. Resume Next returns to the statement after the failing one.
HandleError:

        Resume Next

' Reached only by GoTo. It writes the all-pass status over whatever lblStatus held.
AllPass:

        lblStatus.Caption = MsgAllPass               ' Flag a pass.


    End Sub

    ''' <summary>
    ''' Also copies the MAC, cut to 50 characters, to the manufacturer form when it is open, so both
    ''' forms show the same value.
    ''' </summary>
    Private Sub ShowMAC(ByVal mac As String)
        txtMAC.Text = mac
        If IsManufOpen Then
            frmManufacturer.lblMAC.Caption = Strings.Left(mac, 50)
        End If
    End Sub

    ''' <summary>
    ''' Runs the NorviRel WLAN checks inside one Try. Each failing step sets its result label and
    ''' _errNum, then throws. The Catch shows the message, and the Finally always closes the
    ''' progress bar and the radio connection, whichever step failed.
    ''' </summary>
    Private Sub TestNorviRel()

        ' The post-join wait comes from the INI setting in seconds and is capped at 20. For
        ' example, 45 becomes 20 s, and 0 skips the wait.
        Dim wc As Short = Short.Parse(clsSysParamUtil.GetIni("RPJOINWAITSECS", "0"))
        If wc > 20 Then wc = 20

        Try
            SendStatus("Connection established ...")
            Call InitPBar(11, "")

            'get Server IP:Port, in case it changed
            Call FillServIpPortRP()
            ' On this path the ping row does not apply, so it shows "-NA-" instead of a result.
            lblTest(5).Text = "-NA-"

            SendStatus("Initialize WLAN module ...")
            Call SetPBar(-91)
            If Not InitNorviRel(Me, False, False) Then
                lblTest(1).ForeColor = Color.Red
                lblTest(1).Text = MsgFail
                _errNum = 3
                Throw New Exception("Initialization Error")
            End If

            'we are still in CmdMode
            SendStatus("Obtain FW Version ...")
            Call SetPBar(-91)

            ' Firmware reading errors are shown but not fatal. An empty result shows "Error" and
            ' is still passed to the manufacturer form.
            Dim strFW As String = frmNetwModuleConfig.GetRpFwVersion(True, Me)
            If Not String.IsNullOrEmpty(strFW) Then
                txtFirmware.Text = strFW
            Else
                txtFirmware.Text = "Error"
            End If
            If IsManufOpen Then
                frmManufacturer.RPFW = strFW
            End If

            SendStatus("Obtain MAC address ...")
            Call SetPBar(-91)

            Dim resp As String = SendBlock(Me, FwBlock.Mac, True)
            If RpResponseErrorNum(resp) = 0 Then
                Call ShowMAC(ParseVal(resp, ValType.HexRaw, 3, 6))
            Else
                Call ShowMAC("Error")
            End If

            SendStatus("Determine security mode ...")
            Call SetPBar(-91)

            Dim block As FwBlock
            'we are not joined yet; so request the PicJoin block
            resp = GetBlock(Me, FwBlock.PicJoin)

            If RpResponseErrorNum(resp) = 0 Then

                SendStatus("Set security mode ...")
                Call SetPBar(-91)

                'return to us the correct settings block number to set:
                block = GetSecurityBlock(resp)
                ' GetSecurityBlock returns PicJoin when no separate security block needs to be
                ' sent. Any other block is sent first, and a rejected one fails with code 8.
                If block <> FwBlock.PicJoin Then

                    'now set the block so that we can join:
                    resp = SendBlock(Me, block, True)
                    Call SetPBar(-91)
                    If RpResponseErrorNum(resp) <> 0 Then
                        lblTest(3).ForeColor = Color.Red
                        lblTest(3).Text = MsgFail
                        _errNum = 8
                        Throw New Exception(String.Format("Unable to set security block #{0}.", CStr(block)))
                    End If

                End If

            Else
                lblTest(3).ForeColor = Color.Red
                lblTest(3).Text = MsgFail
                _errNum = 9
                Throw New Exception("Failed to determine security mode.")
            End If


            'STEP A - seek SSID
            SendStatus("Seek SSID ...")
            Call SetPBar(-91)
            ' Scan failure is only logged and shown as "???" in the SSID row. The join at Step B
            ' decides whether the radio really reached the access point.
            resp = SendScanBlock(Me)

            'whether we find the SSID or not, this is not fatal
            If RpResponseErrorNum(resp) <> 0 Then
                LogThisIDE("Unexpected error response to RP Scan request.", "", True, "ERROR")
                lblTest(1).Text = MsgQuestions
            Else
                lblTest(1).Text = MsgPass
            End If

            'STEP B - Join active AP
            SendStatus("Connect to Access Point ...")
            Call SetPBar(-91)

            resp = SendBlock(Me, FwBlock.Join, True)  'join the selected access point
            If RpResponseErrorNum(resp) <> 0 Then
                lblTest(3).ForeColor = Color.Red
                lblTest(3).Text = MsgFail
                _errNum = 10
                Throw New Exception("Unable to Join AP")
            End If

            ' Gives the access point wc seconds after a successful join before the IP settings are
            ' queried.
            If wc > 0 Then Thread.Sleep(1000 * wc)

            'STEP C - obtain our DHCP assigned network address
            SendStatus("Determine IP type ...")
            Call SetPBar(-91)
            'request _ipconf block:
            resp = GetBlock(Me, FwBlock.IpConf)

            ' "_ipconf=1" in the reply means dynamic and "_ipconf=0" means static. Any other reply
            ' is logged, and the IP type label stays blank.
            If InStr(1, resp, "_ipconf=1") <> 0 Then
                lblIPtype.Text = "(Dynamic)"
            ElseIf InStr(1, resp, "_ipconf=0") <> 0 Then
                lblIPtype.Text = "(Static)"
            Else
                LogThisIDE("Unable to determine IP's Dynamic/Static state.", "", True, 2)
            End If

            SendStatus("Get IP address ...")
            Call SetPBar(-91)
            ' Sending the IpConf block returns the device IP. An error here fails with code 7; on
            ' success, ParseVal pulls the address from the reply for display.
            resp = SendBlock(Me, FwBlock.IpConf, True)

            If RpResponseErrorNum(resp) <> 0 Then
                lblTest(3).ForeColor = Color.Red
                lblTest(3).Text = MsgFail
                _errNum = 7
                Throw New Exception("Failed to obtain device IP")
            End If

            'show what we got:
            lblTest(1).Text = MsgPass
            lblTest(3).Text = MsgPass
            txtLIP.Text = ParseVal(resp, ValType.Ip, 9, 4)

            'now sleep for a moment because "_ipconf" can respond OK too soon
            'before Autojoin says we've connected
            Thread.Sleep(1100)

            'STEP D - connect to LockServ server
            SendStatus("Establish TCP socket ...")
            Call SetPBar(-91)

            'send Tcp block with IP/Port to open socket:
            resp = SendBlock(Me, FwBlock.Tcp, True)

            'check response:
            If RpResponseErrorNum(resp) <> 0 Then
                _errNum = 4
                lblTest(7).Text = MsgFail
                lblTest(7).ForeColor = Color.Red
                Throw New Exception("Failed to establish TCP socket")
            End If

            lblTest(7).Text = MsgPass

            'now check communications with the SQL server database
            SendCmdNorviRelRadio(Me, "_cls=1", True, "OK")      'close the socket for ping

            ' After the socket is closed, every request in the module's PowerCycle set is sent in
            ' order. The database check that follows needs the lock to make a fresh call in.
            For Each request As Cmds.Znum.ZnumRequest In New lvupdate.Cmds.Znum.WifiModuleCmd().PowerCycle
                SendTCPmsg(request.Raw, "%ZR", Nothing, 15)
            Next

            ' In manufacturer mode, the database row shows "-NA-" and the run counts as a pass
            ' without the database check.
            If IsManufOpen Then
                lblTest(9).Text = "-NA-"
                lblStatus.Text = MsgAllPass
            Else
                If TestDatabaseConn() Then lblStatus.Text = MsgAllPass
            End If


        Catch ex As Exception

            ' Any step's exception ends up here: it is logged, Analyze is shown, and the exception
            ' message becomes the red status line. _errNum keeps whatever the failing step set.
            LogThisIDE(ex)
            cmdAnalyze.Visible = True
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = ex.Message

        Finally
            ' Runs on success and on failure, so the radio is always released before BeginTesting
            ' re-enables Close and Retest.
            Call ClosePBar()

            'STEP E - disconnect from NorviRel device

            Call DisconnectFromWireless(Me)

        End Try


    End Sub

    ''' <summary>
    ''' Runs the ConnectOne serial-radio checks: firmware, MAC, SSID, IP (with a retry loop for
    ''' dynamic IPs), server ping, TCP socket, then the database. isAborting is checked before each
    ''' step, so Abort or closing the form ends the run at PartyOver.
    ''' </summary>
    Private Sub TestConnectOne()

        Dim Port As Short
        Dim Msg, sHelp As String
        Dim ipObtained As Boolean

        ' Runtime errors resume at the next statement through HandleError, so a failed step leaves
        ' its labels as they were and the run continues.
        On Error GoTo HandleError
        Call InitPBar(9, "")
        Call SetPBar(-91)

        'STEP A - Get Firmware Version
        Call SendStatus("Get FW version...")

        If isAborting Then GoTo PartyOver

        Dim response As String = ""
        If SendWirelessCommand(Me, "RP1", "", False, True, "") Then
            response = FormatTag(CType(Tag, String))
            txtFirmware.Text = response
        End If

        Call SetPBar(-91)

        'STEP B - Get MAC address
        Call SendStatus("Get MAC address...")

        If isAborting Then GoTo PartyOver

        If SendWirelessCommand(Me, "MACA", "", True, True, "") Then         'get MACA
            response = FormatTag(CType(Tag, String))
            Call ShowMAC(response)
            Call SaveMacToJcObject(response)
        End If

        Call SetPBar(-91)

        'STEP C - Check SSID

        Call SendStatus("Check SSID...")
        If isAborting Then GoTo PartyOver

        ' The configured SSID (WLSI) must appear inside the decoded RP11 reply for the SSID row to
        ' pass. Otherwise the row keeps "???".
        If SendWirelessCommand(Me, "WLSI", "", True, True, "") Then

            response = FormatTag(CType(Tag, String))        'returns SSID

            If SendWirelessCommand(Me, "RP11", "", False, True, "") Then

                sHelp = HexToString(Mid(CType(Tag, String), 20))
                If InStr(1, sHelp, response) > 0 Then lblTest(1).Caption = MsgPass

            End If

        End If

        Call SetPBar(-91)

        'STEP D - Check or Get IP Address
        Call SendStatus("Check IP address...")

        If isAborting Then GoTo PartyOver
        Dim sHelp2 As String = ""

        If SendWirelessCommand(Me, "DIP", "", True, True, "") Then

            response = FormatTag(CType(Tag, String))

            If response = "0.0.0.0" Then

                'this means IP has been released, and it's dynamic
                lblIPtype.Caption = "(Dynamic)"
                Call SendStatus("Attempt to obtain IP...")

                ' Collects a trace of the renew attempts for the debug log. Text is added only
                ' while it is under 150 characters, so a long wait cannot grow it without bound.
                sHelp2 = "-- "
                XLog("- Obtain Dynamic IP", "", "DEBUG")

                'get new IP when PlugN'Work gets around to it,
                'within a specific period of time

                Dim i As Short

                cmdAbort.Visible = True

                ' Loops with no attempt limit until an IP is obtained or Abort is pressed. Abort
                ' is made visible just before, and DoEvents6 in the loop lets its click be
                ' processed.
                Do Until ipObtained Or isAborting

                    If SendWirelessCommand(Me, "UP:0", "", False, True, "I/") Then         'renew IP lease
                        If Len6(sHelp2) < 150 Then sHelp2 = sHelp2 & " - Sent UP:0"

                        response = HexToString(Mid(CType(Tag, String), 20))
                        If InStr(1, response, "I/ONLINE") > 0 Then
                            If Len6(sHelp2) < 150 Then sHelp2 = sHelp2 & " - Got I/ONLINE"

                            'give it up to five chances

                            i = 0

                            Do While Not ipObtained And i < 5

                                If SendWirelessCommand(Me, "IPA", "", True, True, "") Then            'now check for IP

                                    response = FormatTag(CType(Tag, String))

                                    txtLIP.Text = response
                                    If Len6(sHelp2) < 150 Then sHelp2 = sHelp2 & " - Sent IPA: Got " & response

                                    If InStr(6, response, ".") > 0 And InStr(1, response, "0.0.0.0") = 0 Then
                                        ipObtained = True
                                    End If

                                Else

                                    ' Waits only after a failed send. A reply with a bad IP moves
                                    ' straight to the next of the five tries.
                                    Thread.Sleep(500)

                                End If

                                Call DoEvents6()
                                i += 1

                            Loop

                        Else

                            If Len6(sHelp2) < 150 Then sHelp2 = sHelp2 & " - NOT I/ONLINE"
                            Call DoEvents6()
                            Thread.Sleep(750)
                            Call DoEvents6()

                        End If

                    Else

                        If Len6(sHelp2) < 150 Then sHelp2 = sHelp2 & " - FAIL UP:0 Send"
                        Call DoEvents6()
                        Thread.Sleep(750)
                        Call DoEvents6()

                    End If

                Loop

                XLog(sHelp2, "", "DEBUG")
                cmdAbort.Visible = False            '(not needed after this point)

                ' The loop ends either with an IP, which passes the SSID and IP rows, or through
                ' Abort, which gives code 7 and "Dynamic IP assignment failed".
                If ipObtained Then
                    lblTest(1).Caption = MsgPass
                    lblTest(3).Caption = MsgPass
                    GoTo EtherContinue
                Else
                    lblStatus.ForeColor = Color.Red
                    lblStatus.Caption = "Dynamic IP assignment failed"
                    _errNum = 7

                    lblTest(3).ForeColor = Color.Red
                    lblTest(3).Caption = MsgFail
                    GoTo PartyOver
                End If


            Else

                txtLIP.Text = response

                lblIPtype.Caption = "(Static)"

                ' A static IP passes if it has a dot at position 6 or later. Otherwise it fails
                ' with code 3, as in TestConnOneEthernet.
                If InStr(6, response, ".") > 0 Then
                    lblTest(3).Caption = MsgPass
                Else
                    lblTest(3).ForeColor = Color.Red
                    lblTest(3).Caption = MsgFail
                    lblStatus.ForeColor = Color.Red
                    lblStatus.Caption = "Retrieved IP is invalid"
                    _errNum = 3
                    GoTo PartyOver
                End If

            End If

        End If

' Reached by GoTo after a dynamic IP was obtained, or by falling through after the static or
' failed DIP branches.
EtherContinue:          'testing Dynamic IP


        'STEP E - Ping system server

        Call SetPBar(-91)
        Call SendStatus("Ping system server...")
        Call FillServIpPort()       'returns entries for 'ServerIP/Port'

        ' Unlike TestConnOneEthernet, a missing server here ends the run at once through PartyOver
        ' with code 6.
        If txtSIP.Text = "" Then

            lblTest(5).ForeColor = Color.Red
            lblTest(5).Caption = MsgFail
            _errNum = 6
            GoTo PartyOver

        End If

        If isAborting Then GoTo PartyOver

        If SendWirelessCommand(Me, "PING", txtSIP.Text, False, True, "I/") Then     'Send Ping

            response = HexToString(Mid(CType(Tag, String), 20))

            If InStr(1, response, "ERR") = 0 Then
                lblTest(1).Caption = MsgPass
                lblTest(5).Caption = MsgPass
            Else
                lblStatus.ForeColor = Color.Red
                lblStatus.Caption = "No PING response from " & txtSIP.Text
                lblTest(5).ForeColor = Color.Red
                lblTest(5).Caption = MsgFail
                _errNum = 5
                GoTo PartyOver

            End If
        End If

        'STEP F - Open socket to LockServ server
        Call SetPBar(-91)
        Call SendStatus("Open socket...")

        If isAborting Then GoTo PartyOver

        ' STCP takes the server as "ip,port" from the two text boxes that FillServIpPort filled.
        Dim sIPPort As String = txtSIP.Text & "," & txtPort.Text

        If SendWirelessCommand(Me, "STCP", sIPPort, False, True, "I/") Then

            response = FormatTag(CType(Tag, String))

            If InStr(1, response, "ERR") = 0 Then

                lblTest(7).Caption = MsgPass

                ' Takes the handle after the first "/" of the STCP reply so SCLS closes the same
                ' socket.
                Port = InStr(1, response, "/")
                Msg = Mid(response, Port + 1)
                Call SendWirelessCommand(Me, "SCLS", Msg, False, True, "")     'close the socket

            Else

                lblStatus.ForeColor = Color.Red
                lblStatus.Caption = "No socket to LockServ"
                lblTest(7).ForeColor = Color.Red
                lblTest(7).Caption = MsgFail
                _errNum = 4
                GoTo PartyOver

            End If

        End If

        'STEP G - poll the database
        'if successful, flag all pass and exit
        'if unsuccessful, raise alert, set cmdDatabase.Visible = True

        Call SetPBar(-91)
        Call DisconnectFromWireless(Me)
        Call ClosePBar()

        ' The radio is already released here, because the database step asks the user to unplug
        ' the lock.
        If IsManufOpen Then
            lblTest(9).Caption = "NA"
            GoTo AllPass
        Else
            If isAborting Then GoTo PartyOver           'exit on Abort before checking database
            If TestDatabaseConn() Then GoTo AllPass
        End If

        ' Reached when the database test failed; its error, status and Analyze button are already
        ' set.
        Exit Sub

' Abort and failure exit. The status says "TEST ABORTED" only when the flag is set; otherwise the
' failing step's red message stays.
PartyOver:

        cmdAnalyze.Visible = True
        If isAborting Then lblStatus.Caption = "TEST ABORTED"
        Call DisconnectFromWireless(Me)
        Call ClosePBar()
        Exit Sub

AllPass:

        lblStatus.Caption = MsgAllPass
        Exit Sub

' Resume Next continues after the statement that raised the error.
HandleError:

        Resume Next

    End Sub

    ''' <summary>
    ''' Proves the lock reached the database. It reads the lock's PollTime, has the user unplug the
    ''' lock and make it call in, then reads PollTime again. The result is True only if a row exists
    ''' and its PollTime changed. Failures set _errNum (3, 2 or 1), show the error in a modal box
    ''' and return False.
    ''' </summary>
    Private Function TestDatabaseConn() As Boolean

        ' This function returns success if the lock node was recoded in the system
        ' db with a PollTime.

        'Note: works with ODBC

        Try
            Dim dt1, dt2 As Date

            ' An empty serial number, which includes GetConnectedLsn having no single lock to
            ' return, fails with code 3 before anything else is read.
            Dim sn As String = GetConnectedLsn("Multiple locks are connected.", True)
            Dim rs As New ADORecordset
            Dim msgstr As String = ""

            If sn = "" Then
                _errNum = 3
                Throw New Exception("Failed to get lock SN!")
            End If

            ' Get last PollTime for this lock before test
            dt2 = GetLastPollTime(sn)

            ' The first PollTime is already in dt2. This modal box blocks until OK, so the second
            ' query below runs only after the user has finished the steps.
            msgstr = String.Format("We will now test the lock's ability to access the system database.{0}{0}<b>DO NOT CLICK 'OK' UNTIL ALL STEPS BELOW ARE COMPLETED</b>{0}{0}" & _
                                   "1 - Disconnect the USB cable from the lock unit{0}", "<br>")

            ' The same ConnectedLockType bit as in BeginTesting picks which keypad or display
            ' steps the user is told to follow.
            If (ConnectedLockType And 4) = 0 Then
                msgstr = msgstr & String.Format("2 - Press the 'Network' button on the lock keypad{0}3 - Wait until the blue network lamp is no longer solidly lit or flashing{0}", "<br>")
            Else
                msgstr = msgstr & String.Format("2 - Look for the 'ACCESS' indicator on the lock display; if it does not appear press the UP arrow{0}3 - Wait for the 'ACCESS' indicator to extinguish{0}{0}", "<br>")
            End If

            msgstr = msgstr & "After steps 1-3 are completed, click the 'OK' button below"
            FormHelper.ModalMsgInfo(msgstr)

            ' Single quotes in the serial number are doubled so it stays one SQL string literal.
            ' Only rows with RecordType = 1 are read.
            Dim sql As String = String.Format("SELECT PollTime FROM lsLocks WHERE LockSN = '{0}' AND RecordType = 1", sn.Replace("'", "''"))
            rs = db.ExecuteQuery(sql)

            FormHelper.ModalMsgInfo("You may now reconnect the USB cable to the lock.")

            ' No matching row means the database has no record for this lock, which gives code 2.
            If rs.EOF Then
                _errNum = 2
                Throw New Exception("Failed to obtain PollTimeAfter from database.")
            End If

            dt1 = CType(rs.Fields(0).Value, Date)
            ' An unchanged PollTime means the lock did not call in during the steps, which gives
            ' code 1. Any change passes, whatever its direction.
            If dt2 = dt1 Then
                _errNum = 1
                Throw New Exception("The lock did not check in to the system database.")
            End If

            lblTest(9).Caption = MsgPass
            Return True

        Catch ex As Exception

            ' The error text goes to a modal box, and the status line is cleared. The red color
            ' set here applies to the next message written to it.
            Call FormHelper.ModalMsgError(ex)
            lblStatus.ForeColor = Color.Red
            lblStatus.Caption = ""
            lblTest(9).ForeColor = Color.Red
            lblTest(9).Caption = MsgFail
            cmdAnalyze.Visible = True
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Reads the server IP and port from the module's Tcp block instead of the stored setting. Any
    ''' read error, or an empty IP or port, throws, so TestNorviRel ends through its Catch.
    ''' </summary>
    Private Sub FillServIpPortRP()

        Dim resp As String
        SendStatus("Get Server Definition...")
        Call SetPBar(-91)

        resp = GetBlock(Me, FwBlock.Tcp)

        If RpResponseErrorNum(resp) = 0 Then

            Dim ip As String = GetCmdBlockParam(resp, 1)
            ' Parameter 1 is taken as the IP and parameter 2 as the port. Both must be non-empty
            ' before either text box is changed.
            Dim port As String = GetCmdBlockParam(resp, 2)   'this is really the port number

            If Len(ip) > 0 And Len(port) > 0 Then
                txtPort.Text = port
                txtSIP.Text = ip
            Else
                Throw New Exception("Invalid Server IP configuration: " & resp)
            End If

        Else
            Throw New Exception("Unable to read Server parameters")
        End If

    End Sub


    ''' <summary>
    ''' Fills the server fields from the stored "MRUIpPort" setting. Both boxes are emptied first,
    ''' so callers can treat an empty txtSIP as "not defined".
    ''' </summary>
    Private Sub FillServIpPort()

        Dim Response As String = ""
        Dim i As Short

        txtPort.Text = ""
        txtSIP.Text = ""

        Response = SettingsHelper.DbGet("MRUIpPort", "")
        ' Splits at the first colon. For example, a 9-character IP followed by ":" and a port
        ' gives i = 10, so the IP is the first 9 characters and the port is everything after
        ' position 10.
        i = InStr(1, Response, ":")
        If i = 0 Then
            lblStatus.ForeColor = Color.Red
            lblStatus.Caption = "Server IP and Port are undefined."
            Exit Sub
        End If

        txtPort.Text = Mid(Response, i + 1)
        txtSIP.Text = Strings.Left(Response, i - 1)

    End Sub


End Class
