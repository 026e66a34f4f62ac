' Collects network module settings from the form (lock IP, gateway, subnet, server address and
' port, SSID, and WEP, PSK or RADIUS credentials) and turns them into parameter/value entries
' through modNetwModuleComm.FillArray. SendCommandArrayToWireless then walks those entries in
' index order, sending each assembled command over TCP and storing the module's reply in
' aryResponse. Activation reads the form's Tag to choose wireless or ethernet mode and the MRU
' record type before showing the most recent configuration. Load and unload bracket the
' NetwConfigOpen flag and the USB-update prohibition counter, and unload disconnects a connected
' module. Almost every edit handler marks lblDisplayInfo as showing edited settings.
Option Strict On
Option Explicit On
Imports DorteTia.VB6Library
Imports System.IO
Imports DorteTia.VBLibrary
Imports EvveRex
Imports ZenteBex.VB6Winsock
Imports ZenteBex.LockView.Helpers


Partial Friend Class frmNetwModuleConfig
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Backing value for txtClientCA; cmdClearCCA empties both together.
    ''' </summary>
    Public _clientCa As String = ""
    ''' <summary>
    ''' Backing value for txtClientPrivKey; cmdClearCPK empties both together.
    ''' </summary>
    Public _clientPrivKey As String = ""
    ''' <summary>
    ''' Set once in FormActivate to "Wireless" or "Ethernet"; while it is still empty, activation
    ''' runs its one-time setup. It is also handed to frmConnStat through that form's Tag.
    ''' </summary>
    Public _moduleType As String = "" 'wireless vs. ethernet
    ''' <summary>
    ''' Taken from the second comma-separated field of the form's Tag, falling back to _moduleType
    ''' when that field is missing or empty.
    ''' </summary>
    Public _mruRecType As String = "" 'type of MRU record (Settings) to select
    ''' <summary>
    ''' Backing value for txtRadiusCA; cmdClearRCA empties both together.
    ''' </summary>
    Public _radiusCa As String = ""

    ''' <summary>
    ''' Runs before any instance exists, so the VB6 support library is initialized before
    ''' InitializeComponents touches VB6 controls.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub


    ''' <summary>
    ''' Sends entries 0 through SelectedIdx-1 one at a time, so one of the Create...CommandArray
    ''' builders must have filled the arrays first. It returns True only when every entry is
    ''' acknowledged or is an accepted reboot command. Any failure throws an empty exception that
    ''' ModalMsgError reports, and the function then returns False. The progress bar is closed in
    ''' Finally either way.
    ''' </summary>
    Public Function SendCommandArrayToWireless() As Boolean

        Try
            Dim currCommand As Short = 0, respWait As Short = 0

            lblStatus.Caption = "Upload settings to network module..."
            ' The progress bar is sized to the number of commands that will be sent.
            InitPBar(modNetwModuleComm.SelectedIdx, "")

            Do While currCommand < modNetwModuleComm.SelectedIdx

                XLog("Sending " & modNetwModuleComm.aryParam(currCommand), "", "DEBUG")

                'assemble the commands in a loop
                Dim networkCommand As String = modNetwModuleComm.AssembleWirelessCommand(currCommand, False)

                'then send the commands
                Dim localPort As String = "%Z", tcpSock As Winsock = Nothing
                ' Each command gets a fresh local port string and a Nothing socket reference. A
                ' failed send aborts the whole upload through the Catch block, and no later
                ' commands are sent.
                If Not modTCP.SendTCPmsg(networkCommand, localPort, tcpSock, 15) Then Throw New Exception("")

                'wait for a big chunk of the set command to finish
                respWait = CShort(15 + Val(modNetwModuleComm.aryWaitFor(currCommand)))
                ' After an accepted reply, the reply text is read back from Me.Tag and formatted
                ' into aryResponse for this entry.
                If modNorviRel.GoodResponse(Me, "I/OK", respWait) Then
                    modNetwModuleComm.aryResponse(currCommand) = modNetwModuleComm.FormatTag(CStr(Me.Tag))
                    ' DOWN is given a second, longer wait for any reply beginning with "I/". For
                    ' example, 35 becomes 45. If that second wait fails, the first response stays
                    ' stored and the loop continues.
                    If modNetwModuleComm.aryParam(currCommand) = "DOWN" Then
                        respWait = CShort(respWait + 10)
                        If modNorviRel.GoodResponse(Me, "I/", respWait) Then
                            modNetwModuleComm.aryResponse(currCommand) = modNetwModuleComm.FormatTag(CStr(Me.Tag))
                        End If
                    End If
                ElseIf modNetwModuleComm.aryParam(currCommand) = CoPsk Then
                    If modNorviRel.GoodResponse(Me, "I/OK", 15) Then
                        modNetwModuleComm.aryResponse(currCommand) = modNetwModuleComm.FormatTag(CStr(Me.Tag))
                    Else
                        Throw New Exception("")
                    End If
                ElseIf modNetwModuleComm.aryParam(currCommand) = "HIF" Or modNetwModuleComm.aryParam(currCommand) = "UP:0" Then
                    'some kind of reboot
                Else
                    ' Any other entry without an "I/OK" reply stops the upload.
                    Throw New Exception("")
                End If

                currCommand = CShort(currCommand + 1)
                SetPBar(-91)
            Loop

            Return True

        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            ClosePBar()
        End Try

        ' Reached only after the Catch block has reported an error.
        Return False

    End Function


    ''' <summary>
    ''' Builds the ethernet command set: fixed parameters first, then lock IP, gateway, subnet and
    ''' server, with HIF last. HIF is one of the entries SendCommandArrayToWireless accepts without
    ''' a reply.
    ''' </summary>
    Private Sub CreateConnOneEthernetCommandArray()

        ' The arrays are cleared first so that entries from an earlier build are not sent again.
        modNetwModuleComm.ClearArrays()

        ' Fixed values written on every ethernet configuration, whatever the form's inputs are.
        modNetwModuleComm.FillArray("FD", "")
        modNetwModuleComm.FillArray("BDRF", "9")
        modNetwModuleComm.FillArray("DSTR:", "\x1C")
        modNetwModuleComm.FillArray("LATI", "5440")
        modNetwModuleComm.FillArray("AWS", "0")
        modNetwModuleComm.FillArray("MTTF", "1")
        modNetwModuleComm.FillArray("FCHR", "\xFF")
        modNetwModuleComm.FillArray("SNSI", "9")
        modNetwModuleComm.FillArray("FLW", "1")

        ' When the first lock IP option is selected, the visible IP boxes are overwritten with
        ' zeros so that DIP goes out as 0.0.0.0.
        If optLockIP(0).Value = True Then
            txtIP(1).Text = "0"
            txtIP(2).Text = "0"
            txtIP(3).Text = "0"
            txtIP(4).Text = "0"
        End If
        ' The octets are joined without validation, so an empty box yields text like "192..1.5".
        modNetwModuleComm.FillArray("DIP", txtIP(1).Text & "." & txtIP(2).Text & "." & txtIP(3).Text & "." & txtIP(4).Text)

        'these are not optional -- 0.0.0.0 if not set
        If chkGateway.Checked Then
            modNetwModuleComm.FillArray("IPG", txtGIP(1).Text & "." & txtGIP(2).Text & "." & txtGIP(3).Text & "." & txtGIP(4).Text)
        Else
            modNetwModuleComm.FillArray("IPG", "0.0.0.0")
        End If
        If chkSubnet.Checked Then
            modNetwModuleComm.FillArray("SNET", txtSubIP(1).Text & "." & txtSubIP(2).Text & "." & txtSubIP(3).Text & "." & txtSubIP(4).Text)
        Else
            modNetwModuleComm.FillArray("SNET", "0.0.0.0")
        End If

        modNetwModuleComm.FillArray("HSRV", txtSIP(1).Text & "." & txtSIP(2).Text & "." & txtSIP(3).Text & "." & txtSIP(4).Text & ":" & txtPort.Text)

        modNetwModuleComm.FillArray("HIF", "1") ' reset lock and network modules on startup

    End Sub

    ''' <summary>
    ''' Returns True for an empty string or for any string containing at least one character other
    ''' than "*". It returns False only for a non-empty string made entirely of asterisks. The loop
    ''' stops at the first non-asterisk, so "**19**" returns True at position 3, while "*****"
    ''' returns False.
    ''' </summary>
    Private Function NotAllAsterisks(ByVal str As String) As Boolean

        If str = "" Then Return True

        Dim i As Short = 1
        Dim ret As Boolean
        Dim strLen As Short = CShort(Len6(str))

        Do While i <= strLen And Not ret 'IE *****19**
            If Mid(str, i, 1) <> "*" Then
                ret = True
            End If
            i = CShort(i + 1)
        Loop

        Return ret

    End Function
    ''' <summary>
    ''' Starts with the common WLAN entries, adds the key entries that match the selected WST value,
    ''' and always ends with WST0. A value of 3 or 4 adds an escaped PSK wrapped in single quotes. A
    ''' value of 1 joins WEP boxes 0 to 4, a value of 2 joins boxes 0 to 12, and values above 4 add
    ''' EUSN and EPSW. Any other value adds only WST0.
    ''' </summary>
    Private Sub CreateWSTCommandArray()

        'security type is  optSecurityType(1 to 10).Value = True -- off, WEP64, WEP128, TKIP, AES, ...
        Dim i As Short, keys As String = ""

        'start with the ssid, security, etc. commands
        CreateCommonWLANCommandArray()

        'now add the optional commands (most of the commands are the same for all versions)

        Dim wstInt As Short = GetWSTValFromSelected()

        If wstInt = 3 Or wstInt = 4 Then
            ' A PSK box holding only asterisks is left out, so no CoPsk entry is built.
            If NotAllAsterisks(Me.txtPSK.Text) Then
                modNetwModuleComm.FillArray(CoPsk, "'" & modNetwModuleComm.EscapeSpecialChars(Me.txtPSK.Text) & "'")
            End If
        ElseIf wstInt = 1 Then
            ' Only box 1 is checked for an asterisk. If it contains one, no CoWepKey entry is
            ' added at all.
            If InStr(1, txtWEPKey(1).Text, "*") = 0 Then
                keys = ""
                For i = 0 To 4
                    keys = keys & txtWEPKey(i).Text
                Next
                modNetwModuleComm.FillArray(CoWepKey, keys)
            End If
        ElseIf wstInt = 2 Then
            If InStr(1, txtWEPKey(1).Text, "*") = 0 Then
                keys = ""
                For i = 0 To 12
                    keys = keys & txtWEPKey(i).Text
                Next
                modNetwModuleComm.FillArray(CoWepKey, keys)
            End If
        ElseIf wstInt > 4 Then
            ' An empty username is sent as two single quotes. A value for which
            ' ContainsConnOneDelim is true is wrapped in double quotes; any other value is sent
            ' unchanged.
            If txtRadiusUname.Text = "" Then
                keys = "''"
            Else
                If ContainsConnOneDelim(txtRadiusUname.Text) Then
                    keys = """" & txtRadiusUname.Text & """" 'double-quotes
                Else
                    keys = txtRadiusUname.Text
                End If
            End If
            modNetwModuleComm.FillArray("EUSN", keys)
            ' The password follows the same quoting rules as the username.
            If txtRadiusUPW.Text = "" Then
                keys = "''"
            Else
                If ContainsConnOneDelim(txtRadiusUPW.Text) Then
                    keys = """" & txtRadiusUPW.Text & """" 'double-quotes
                Else
                    keys = txtRadiusUPW.Text
                End If
            End If
            modNetwModuleComm.FillArray("EPSW", keys)
        End If
        ' Appended last, holding the numeric security value. For example, a selection that yields
        ' 4 sends "4".
        modNetwModuleComm.FillArray("WST0", CStr(wstInt))

    End Sub

    ''' <summary>
    ''' Shared by both WLAN builders, which call it first so that the common entries come before the
    ''' security entries. The array is created in one mode for WST values above 4 and in the other
    ''' mode for all lower values.
    ''' </summary>
    Private Sub CreateCommonWLANCommandArray()

        If GetWSTValFromSelected() > 4 Then
            modNetwModuleComm.CreateCommArray(False)
        Else
            modNetwModuleComm.CreateCommArray(True)
        End If

        'these two are optional
        If optLockIP(0).Value = True Then
            txtIP(1).Text = "0"
            txtIP(2).Text = "0"
            txtIP(3).Text = "0"
            txtIP(4).Text = "0"
        End If
        modNetwModuleComm.FillArray("DIP", txtIP(1).Text & "." & txtIP(2).Text & "." & txtIP(3).Text & "." & txtIP(4).Text)

        ' An empty SSID is sent as two single quotes.
        If txtSSID.Text = "" Then
            modNetwModuleComm.FillArray("WLSI", "''")
        Else
            modNetwModuleComm.FillArray("WLSI", txtSSID.Text)
        End If


        'these are not optional -- 0.0.0.0 if not set
        If chkGateway.Checked Then
            modNetwModuleComm.FillArray("IPG", txtGIP(1).Text & "." & txtGIP(2).Text & "." & txtGIP(3).Text & "." & txtGIP(4).Text)
        Else
            modNetwModuleComm.FillArray("IPG", "0.0.0.0")
        End If
        If chkSubnet.Checked Then
            modNetwModuleComm.FillArray("SNET", txtSubIP(1).Text & "." & txtSubIP(2).Text & "." & txtSubIP(3).Text & "." & txtSubIP(4).Text)
        Else
            modNetwModuleComm.FillArray("SNET", "0.0.0.0")
        End If

        modNetwModuleComm.FillArray("HSRV", txtSIP(1).Text & "." & txtSIP(2).Text & "." & txtSIP(3).Text & "." & txtSIP(4).Text & ":" & txtPort.Text)

    End Sub

    ''' <summary>
    ''' Maps the selected optSecuritytype index to CoWepType and CoWpaType values. Index 3 gives
    ''' 0/0, index 4 gives 0/1, index 1 gives WEP type 1, and index 2 gives WEP type 2. Anything
    ''' else, including no selection, gives WEP type 0 and an empty PSK. Unlike
    ''' CreateWSTCommandArray, this builder sends the PSK without escaping or quotes.
    ''' </summary>
    Private Sub CreateWSECCommandArray()

        'security type is  optSecuritytype(1 to 7).Value = True -- off, WEP64, WEP128, (WPA)TKIP, (WPA2)AES, (802.1X)TKIP, (802.1X)AES
        Dim i As Short, keys As String = ""

        'start with the ssid, security, etc. commands
        CreateCommonWLANCommandArray()

        'now add the optional commands (most of the commands are the same for all versions)

        If optSecuritytype(3).Value = True Then
            modNetwModuleComm.FillArray(CoWepType, "0")
            modNetwModuleComm.FillArray(CoWpaType, "0")
            ' A PSK containing an asterisk anywhere is left out, so no CoPsk entry is added.
            If InStr(1, Me.txtPSK.Text, "*") = 0 Then
                modNetwModuleComm.FillArray(CoPsk, Me.txtPSK.Text)
            End If
        ElseIf optSecuritytype(4).Value = True Then
            modNetwModuleComm.FillArray(CoWepType, "0")
            modNetwModuleComm.FillArray(CoWpaType, "1")
            If InStr(1, Me.txtPSK.Text, "*") = 0 Then
                modNetwModuleComm.FillArray(CoPsk, Me.txtPSK.Text)
            End If
        ElseIf optSecuritytype(1).Value = True Then
            modNetwModuleComm.FillArray(CoWepType, "1")
            ' In the WEP modes, the PSK is sent as two single quotes.
            modNetwModuleComm.FillArray(CoPsk, "''")
            If InStr(1, txtWEPKey(1).Text, "*") = 0 Then
                keys = ""
                For i = 0 To 4
                    keys = keys & txtWEPKey(i).Text
                Next
                modNetwModuleComm.FillArray(CoWepKey, keys)
            End If
        ElseIf optSecuritytype(2).Value = True Then
            modNetwModuleComm.FillArray(CoWepType, "2")
            modNetwModuleComm.FillArray(CoPsk, "''")
            If InStr(1, txtWEPKey(1).Text, "*") = 0 Then
                keys = ""
                For i = 0 To 12
                    keys = keys & txtWEPKey(i).Text
                Next
                modNetwModuleComm.FillArray(CoWepKey, keys)
            End If
        Else
            modNetwModuleComm.FillArray(CoWepType, "0")
            modNetwModuleComm.FillArray(CoPsk, "''")
        End If

    End Sub
    ''' <summary>
    ''' The form is disabled while the SSID list is shown modally, and it is re-enabled once that
    ''' window closes.
    ''' </summary>
    Private Sub cmdSSID_Click() Handles cmdSSID.Click

        LogThisIDE("Attempt to list SSID...", "", True, "ERROR")

        EnableForm(False)
        My.Forms.frmSSIDlist.Show(1)
        EnableForm(True)

    End Sub

    ''' <summary>
    ''' Finds the serial of the connected lock, where an empty result means no lock or a busy one,
    ''' and reads its feature byte. A ConnOne radio goes straight to the connection status window.
    ''' Any other module opens that window only when ProgramSuccessTrue succeeds.
    ''' </summary>
    Private Sub cmdTest_Click() Handles cmdTest.Click

        Dim lsn As String = ModTCP.GetConnectedLsn("Multiple locks are connected.", True)

        If lsn = "" Then
            ModalMsgInfo("The lock is either not connected or it is busy. Please try again.")
            Exit Sub
        End If

        ' The feature byte is stored before IsConnOneRadio runs, because the radio check is made
        ' right after it.
        modNorviRel.FeatureByte = modNorviRel.GetFeatureByte(lsn)

        Dim abort As Boolean
        If modNorviRel.IsConnOneRadio() Then
            abort = True

        Else
            'turn the lock green for signal quality w/o fw update
            If ProgramSuccessTrue(True, True, lsn) Then
                abort = True
            End If

        End If

        If abort = True Then
            ' The Test button stays disabled while the modal status window is open, which prevents
            ' a second window from being launched.
            Me.cmdTest.Enabled = False
            Dim frm As frmConnStat = My.Forms.frmConnStat
            frm.Tag = _moduleType
            frm.Show(1)
            Me.cmdTest.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs on every activation. Setup happens only once, while _moduleType is still empty. For
    ''' example, a Tag of "Wireless,Office" gives wireless mode with MRU type Office. A Tag of
    ''' "Ethernet" or "Wireless," uses the module type as the MRU type. Any first field other than
    ''' "Wireless" is treated as Ethernet.
    ''' </summary>
    Private Sub FormActivate() Handles MyBase.Activate

        ' The height is reset on every activation, not only the first one.
        Me.Height = 9870 'default to smallest size -- others will be too small (password, etc.)
        ' _abort is set when FormLoad fails, and in that case the form is unloaded instead of
        ' being set up.
        If _abort Then
            Unload6(Me)

        ElseIf _moduleType = "" Then

            ' The EAP text defaults to TLS before ShowMostRecentConfig fills the controls,
            ' matching optEAPType_00.
            EapText = "TLS"

            Dim arr() As String = Split6(CStr(Me.Tag), ",")

            If arr.Length > 0 AndAlso arr(0) = "Wireless" Then
                _moduleType = "Wireless"
                modNetwModuleComm.IsWirelessModule = True
            Else
                ' The firmware button is hidden in ethernet mode.
                Me.cmdFW.Visible = False
                _moduleType = "Ethernet"
                modNetwModuleComm.IsWirelessModule = False
            End If

            If arr.Length > 1 Then
                If arr(1) <> "" Then
                    _mruRecType = arr(1)
                Else
                    _mruRecType = _moduleType
                End If
            Else
                _mruRecType = _moduleType
            End If

            Me.Caption = _moduleType & " Module Configuration"
            ShowMostRecentConfig()

        End If

    End Sub

    ''' <summary>
    ''' Marks the configuration window as open and increments the USB-update prohibition.
    ''' Form_Unload decrements it, so the two calls pair up. The WEP and WPA frames are moved onto
    ''' the Enterprise frame's position, so the three overlap and optSecurityType_Click shows just
    ''' one of them.
    ''' </summary>
    Private Sub FormLoad() Handles MyBase.Load

        NetwConfigOpen = True

        'nothing to send to the lock yet
        modNetwModuleComm.IsModuleConnected = False

        'set port from global vars
        txtPort.Text = LsPort

        IncrProhibitUsbUpdate()

        IsLongWait = False

        Try
            fraWEP.Location = fraEnterprise.Location
            fraWPA.Location = fraEnterprise.Location
            _rp = New NorviRel()

        Catch ex As Exception
            ' A failure here sets _abort, and FormActivate then unloads the form.
            _abort = True 'go no further
            LogThisIDE(ex)
        End Try


    End Sub

    ''' <summary>
    ''' While _frmNetwBusy is set, the unload is cancelled and the method returns early. In that
    ''' case the prohibition counter and NetwConfigOpen stay set until a later unload succeeds. The
    ''' disconnect routine is chosen by the mode that FormActivate recorded.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload

        'only cancel if pressing a button on the connect screen
        'fw update will finish, etc.
        If _frmNetwBusy Then
            Cancel = 1
            Exit Sub
        End If

        If modNetwModuleComm.IsModuleConnected Then
            If modNetwModuleComm.IsWirelessModule Then
                modNetwModuleComm.DisconnectFromWireless(Me)
            Else
                modNetwModuleComm.DisconnectFromEthernet()
            End If
        End If

        DecrProhibitUsbUpdate()

        NetwConfigOpen = False

    End Sub

    Private Sub optLockIP_Click(ByRef idx As Short)

        If idx = 0 Then
            Me.fraLockIP.Visible = False
            Me.chkGateway.Checked = False
            Me.chkGateway.Visible = False
            Me.chkSubnet.Checked = False
            Me.chkSubnet.Visible = False
        Else
            Me.fraLockIP.Visible = True
            Me.chkGateway.Visible = True
            Me.chkSubnet.Visible = True
        End If
        Me.lblDisplayInfo.Caption = DisplayingEditedSettings

    End Sub

    Private Sub optBand_00_CheckedChanged(sender As Object, e As EventArgs) Handles optBand_00.CheckedChanged

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings

    End Sub
    Private Sub optBand_01_CheckedChanged(sender As Object, e As EventArgs) Handles optBand_01.CheckedChanged

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings

    End Sub
    Private Sub optBand_02_CheckedChanged(sender As Object, e As EventArgs) Handles optBand_02.CheckedChanged

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings

    End Sub

    ''' <summary>
    ''' Hides all three security frames, then shows the one that fits the index. The counter starts
    ''' at 0, so WEP64 shows boxes 0 to 4 and hides 5 to 12, while WEP128 shows all 13. Indices 5
    ''' and 6 show the RADIUS CA controls, and 9 and 10 hide them. Any other index leaves every
    ''' frame hidden.
    ''' </summary>
    Private Sub optSecurityType_Click(ByRef idx As Short)
        Dim i As Short

        Me.fraWEP.Visible = False
        Me.fraWPA.Visible = False
        Me.fraEnterprise.Visible = False

        Select Case idx
            Case 1
                fraWEP.Caption = "WEP64 Keys"
                While i <= 12
                    If i < 5 Then
                        txtWEPKey(i).Visible = True
                    Else
                        txtWEPKey(i).Visible = False
                    End If
                    i = CShort(i + 1)
                End While
                fraWEP.Visible = True
            Case 2
                fraWEP.Caption = "WEP128 Keys"
                While i <= 12
                    txtWEPKey(i).Visible = True
                    i = CShort(i + 1)
                End While
                fraWEP.Visible = True
            Case 3
                fraWPA.Caption = "WPA PSK (TKIP) Settings"
                fraWPA.Visible = True
            Case 4
                fraWPA.Caption = "WPA2 PSK (AES) Settings"
                fraWPA.Visible = True
            Case 5
                txtRadiusCA.Visible = True
                lblRadiusCA.Visible = True
                cmdClearRCA.Visible = True
                cmdBrowseRadCA.Visible = True
                fraEnterprise.Caption = "WPA RADIUS (TKIP) Settings"
                fraEnterprise.Visible = True
            Case 6
                txtRadiusCA.Visible = True
                lblRadiusCA.Visible = True
                cmdClearRCA.Visible = True
                cmdBrowseRadCA.Visible = True
                fraEnterprise.Caption = "WPA2 RADIUS (AES) Settings"
                fraEnterprise.Visible = True
            Case 9
                txtRadiusCA.Visible = False
                lblRadiusCA.Visible = False
                cmdClearRCA.Visible = False
                cmdBrowseRadCA.Visible = False
                fraEnterprise.Caption = "WPA RADIUS w/o CA Authentication Settings"
                fraEnterprise.Visible = True
            Case 10
                txtRadiusCA.Visible = False
                lblRadiusCA.Visible = False
                cmdClearRCA.Visible = False
                cmdBrowseRadCA.Visible = False
                fraEnterprise.Caption = "WPA2 RADIUS w/o CA Authentication Settings"
                fraEnterprise.Visible = True
        End Select

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings

    End Sub

    ''' <summary>
    ''' When a box from 1 to 3 reaches three characters, focus moves to the next box, but only if
    ''' that box is enabled and visible. Box 4 never advances.
    ''' </summary>
    Private Sub txtGIP_Change(ByRef Index As Short)

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings

        If Index < 4 And _
            Len6(Me.txtGIP(Index).Text) = 3 Then
            If Me.txtGIP(CShort(Index + 1)).Enabled And Me.txtGIP(CShort(Index + 1)).Visible Then Me.txtGIP(CShort(Index + 1)).SetFocus()
        End If
    End Sub
    Private Sub txtGIP_GotFocus(ByRef idx As Short)
        TxtSel(txtGIP(idx))
    End Sub
    ''' <summary>
    ''' Setting the key to 0 discards any keystroke that is not numeric.
    ''' </summary>
    Private Sub txtGIP_KeyPress(ByRef idx As Short, ByRef key As Short)
        If Not AscIsNumeric(key) Then key = 0
    End Sub

    Private Sub txtIP_Change(ByRef idx As Short)

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
        If idx < 4 And _
            Len6(Me.txtIP(idx).Text) = 3 Then
            If Me.txtIP(CShort(idx + 1)).Enabled And Me.txtIP(CShort(idx + 1)).Visible Then Me.txtIP(CShort(idx + 1)).SetFocus()
        End If
    End Sub
    Private Sub txtIP_GotFocus(ByRef Index As Short)
        TxtSel(Me.txtIP(Index))
    End Sub
    Private Sub txtIP_KeyPress(ByRef idx As Short, ByRef key As Short)
        If Not AscIsNumeric(key) Then key = 0
    End Sub
    Private Sub txtPort_KeyPress(ByRef key As Short) Handles txtPort.KeyPress
        If Not AscIsNumeric(key) Then key = 0
    End Sub

    Private Sub txtPSK_Change() Handles txtPSK.Change
        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
        Me.lblWarnKey.Visible = False
    End Sub
    ''' <summary>
    ''' The first keystroke into a masked PSK clears the box and removes the mask, so the user
    ''' retypes the whole key.
    ''' </summary>
    Private Sub txtPSK_KeyPress(ByRef key As Short) Handles txtPSK.KeyPress

        If Me.txtPSK.PasswordChar = "*" Then
            Me.txtPSK.Text = ""
            Me.txtPSK.PasswordChar = ""
            Me.lblDisplayInfo.Caption = DisplayingEditedSettings
            Me.lblWarnKey.Visible = False
        End If

    End Sub
    Private Sub txtPSK_GotFocus() Handles txtPSK.GotFocus
        TxtSel(txtPSK)
    End Sub
    ''' <summary>
    ''' Enables the box and selects all its text. A SetFocus error is ignored, for example when the
    ''' box cannot take focus.
    ''' </summary>
    Private Sub TxtSel(ByVal txtBox As VB6TextBox)

        txtBox.Enabled = True
        txtBox.SelStart = 0
        txtBox.SelLength = Len6(txtBox.Text)
        On Error Resume Next
        txtBox.SetFocus()
    End Sub

    Private Sub txtRadiusUname_Change()
        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub
    Private Sub txtRadiusUname_GotFocus()
        TxtSel(txtRadiusUname)
    End Sub
    ''' <summary>
    ''' Keystrokes that AscIsSQLsafe rejects are dropped.
    ''' </summary>
    Private Sub txtRadiusUname_KeyPress(ByRef key As Short)
        If Not AscIsSQLsafe(key) Then
            key = 0
        Else
            Me.lblDisplayInfo.Caption = DisplayingEditedSettings
        End If
    End Sub

    Private Sub txtRadiusUPW_Change()
        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub
    Private Sub txtRadiusUPW_GotFocus()
        TxtSel(txtRadiusUPW)
    End Sub
    Private Sub txtRadiusUPW_KeyPress(ByRef key As Short)
        If Not AscIsSQLsafe(key) Then
            key = 0
        Else
            Me.lblDisplayInfo.Caption = DisplayingEditedSettings
        End If
    End Sub

    Private Sub txtSIP_Change(ByRef idx As Short)

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
        If idx < 4 And _
            Len6(Me.txtSIP(idx).Text) = 3 Then
            If Me.txtSIP(CShort(idx + 1)).Enabled And Me.txtSIP(CShort(idx + 1)).Visible Then Me.txtSIP(CShort(idx + 1)).SetFocus()
        End If
    End Sub
    Private Sub txtSIP_GotFocus(ByRef idx As Short)
        TxtSel(Me.txtSIP(idx))
    End Sub
    Private Sub txtSIP_KeyPress(ByRef idx As Short, ByRef key As Short)
        If Not AscIsNumeric(key) Then key = 0
    End Sub
    Private Sub txtSSID_Change() Handles txtSSID.Change

        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub

    Private Sub txtSubIP_Change(ByRef idx As Short)
        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
        If idx < 4 And _
            Len6(Me.txtSubIP(idx).Text) = 3 Then
            If Me.txtSubIP(CShort(idx + 1)).Enabled And Me.txtSubIP(CShort(idx + 1)).Visible Then Me.txtSubIP(CShort(idx + 1)).SetFocus()
        End If
    End Sub
    Private Sub txtSubIP_GotFocus(ByRef idx As Short)
        TxtSel(Me.txtSubIP(idx))
    End Sub
    Private Sub txtSubIP_KeyPress(ByRef idx As Short, ByRef key As Short)
        If Not AscIsNumeric(key) Then key = 0
    End Sub

    ''' <summary>
    ''' WEP key boxes move focus on after two characters, up to box 12, which is the last box.
    ''' </summary>
    Private Sub txtWEPKey_Change(ByRef idx As Short)
        Me.lblDisplayInfo.Caption = DisplayingEditedSettings
        If idx < 12 And _
            Len(Me.txtWEPKey(idx).Text) = 2 Then
            If Me.txtWEPKey(CShort(idx + 1)).Enabled And Me.txtWEPKey(CShort(idx + 1)).Visible Then Me.txtWEPKey(CShort(idx + 1)).SetFocus()
        End If
        Me.lblWarnKeys.Visible = False
    End Sub
    Private Sub txtWEPKey_GotFocus(ByRef idx As Short)
        TxtSel(Me.txtWEPKey(idx))
    End Sub
    ''' <summary>
    ''' Accepts only hex keystrokes. The first accepted keystroke into a masked box clears and
    ''' unmasks it, the same way the PSK box behaves.
    ''' </summary>
    Private Sub txtWEPKey_KeyPress(ByRef idx As Short, ByRef key As Short)

        If Not AscIsHex(key) Then
            key = 0
        Else
            If Me.txtWEPKey(idx).PasswordChar = "*" Then
                Me.txtWEPKey(idx).Text = ""
                Me.txtWEPKey(idx).PasswordChar = ""
                Me.lblDisplayInfo.Caption = DisplayingEditedSettings
                Me.lblWarnKeys.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each Clear button empties both the text box and its backing field, so the two stay in step.
    ''' </summary>
    Private Sub cmdClearCCA_Click1() Handles cmdClearCCA.Click

        Me.txtClientCA.Text = ""
        _clientCa = ""
        Me.lblDisplayInfo.Text = DisplayingEditedSettings

    End Sub

    Private Sub cmdClearClientCA2_Click() Handles cmdClearClientCA2.Click

        Me.txtClientCA2.Text = ""
        _clientCa2 = ""
        Me.lblDisplayInfo.Text = DisplayingEditedSettings

    End Sub

    Private Sub cmdClearCPK_Click1() Handles cmdClearCPK.Click

        Me.txtClientPrivKey.Text = ""
        _clientPrivKey = ""
        Me.lblDisplayInfo.Text = DisplayingEditedSettings

    End Sub
    Private Sub cmdClearRCA_Click1() Handles cmdClearRCA.Click

        Me.txtRadiusCA.Text = ""
        _radiusCa = ""
        Me.lblDisplayInfo.Text = DisplayingEditedSettings

    End Sub

    Private Sub optEAPType_00_CheckedChanged(sender As Object, e As EventArgs) Handles optEAPType_00.CheckedChanged
        DoEapClick("TLS")
    End Sub

    Private Sub optEAPType_01_CheckedChanged(sender As Object, e As EventArgs) Handles optEAPType_01.CheckedChanged
        DoEapClick("TTLS")
    End Sub

    Private Sub optEAPType_02_CheckedChanged(sender As Object, e As EventArgs) Handles optEAPType_02.CheckedChanged
        DoEapClick("PEAP")
    End Sub

    ''' <summary>
    ''' TLS, TTLS and PEAP show the All-in-One option and refresh the certificate label and panel
    ''' before recording the EAP text.
    ''' </summary>
    Private Sub DoEapClick(txtEap As String)

        Me.chkAllinOne.Visible = True

        DoChkAllInOneClick()

        EapText = txtEap

    End Sub
    Private Sub optEAPType_03_CheckedChanged(sender As Object, e As EventArgs) Handles optEAPType_03.CheckedChanged

        ' Unchecking raises chkAllinOne_CheckedChanged, which sets the client-cert label and shows
        ' the panel. The two lines after it must come later so that they override those changes
        ' for FAST.
        Me.chkAllinOne.Checked = False
        Me.chkAllinOne.Visible = False
        Me.pnlShowLastCerts.Visible = False
        Me.lblClientCA.Text = "FAST (PAC file)"
        EapText = "FAST"

    End Sub

    ''' <summary>
    ''' Checked means a single All-in-One PEM with the last-certs panel hidden. Unchecked restores
    ''' the client-cert label and shows the panel.
    ''' </summary>
    Private Sub DoChkAllInOneClick()

        If Me.chkAllinOne.Checked Then
            Me.lblClientCA.Text = "All-in-One (PEM format)"
            Me.pnlShowLastCerts.Visible = False
        Else
            Me.lblClientCA.Text = "Client cert (PEM format)" 'must be these for pwd reset, etc.
            Me.pnlShowLastCerts.Visible = True
        End If

    End Sub

    Private Sub chkAllinOne_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllinOne.CheckedChanged
        DoChkAllInOneClick()
    End Sub
End Class
