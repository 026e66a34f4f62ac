' Reads and writes a lock network module's settings through this form. Saving first confirms that
' exactly one lock is connected. It then takes one of three paths: a LanxV1 Ethernet save, a
' ConnOne command-array save over the wireless link, or a wireless save that either goes through
' SaveSettingsToNorviRel or uploads certificates and sends a security command array. Whichever
' link it opened is closed afterwards. The Show routines run request/response exchanges, read each
' accepted reply from the form's Tag, and fill the octet text-box arrays through FillIp or
' ShowSubMaskFromBitCnt. ResetForm clears the form before each display, and EnableForm toggles the
' controls and the shared busy flag.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library

Partial Friend Class frmNetwModuleConfig
    Inherits VB6Form

#Region "Member Variables"

#End Region

    ' save new network settings
    Private Sub cmdSave_Click() Handles cmdSave.Click


        ' The wait cursor is set before the Try, and the Finally block always restores the cursor,
        ' closes the progress bar and re-enables the form, even when a check below throws.
        Cursor = Cursors.WaitCursor

        ' These flags become True only after a connection succeeds, so the Finally block
        ' disconnects only a link that was actually opened.
        Dim isConnectedToWireless = False
        Dim isConnectedToLanxV1Ethernet = False

        Try
            Dim moduleConnectFailMsg = $"Failed to connect to {_moduleType} module"
            Dim connectedLockSerialNum = ModTCP.GetConnectedLsn("Multiple locks are connected.", True)

            EnableForm(False)
            lblDisplayInfo.Text = ""

            ' An empty serial number from GetConnectedLsn means no lock was found, so the user
            ' gets a modal error instead of a save attempt.
            If connectedLockSerialNum = "" Then Throw New Exception("Did not detect a connected lock. Please try again.")

            ' The SSID is validated before it is trimmed, so comma and quote checks run on the
            ' text exactly as typed.
            If Not SsidValidates(txtSSID.Text) Then Throw New Exception("Neither commas nor single quotes are acceptable in the SSID. Please try again.")

            txtSSID.Text = Trim(txtSSID.Text)

            If Not IsWirelessModule Then
                ' Bit value 4 of ConnectedLockType selects the LanxV1 Ethernet path. Otherwise the
                ' module is configured over the wireless connection using a ConnOne Ethernet
                ' command array.
                If (ModTCP.ConnectedLockType And 4) <> 0 Then
                    If ConnectToLanxV1Ethernet(Me, "") Then
                        isConnectedToLanxV1Ethernet = True
                        If SaveToLanxV1Ethernet() Then
                            DoSuccess()
                        Else
                            lblDisplayInfo.Text = SaveFailed
                        End If
                    Else
                        lblDisplayInfo.Text = moduleConnectFailMsg
                    End If
                Else
                    If ConnectToWirelessRadio(Me) Then
                        isConnectedToWireless = True
                        CreateConnOneEthernetCommandArray()
                        If SendCommandArrayToWireless() Then
                            DoSuccess()
                        Else
                            lblDisplayInfo.Text = SaveFailed
                        End If
                    Else
                        lblDisplayInfo.Text = moduleConnectFailMsg
                    End If
                End If
            Else
                If ConnectToWirelessRadio(Me) Then
                    isConnectedToWireless = True
                    ' Validation runs only after the wireless link is up. Its exception still
                    ' reaches the Finally block, which disconnects that link.
                    If Not ValidateForm() Then Throw New Exception("Validation errors.")
                    If IsNorviRelRadio() Then
                        If SaveSettingsToNorviRel(Me, _rp) Then
                            DoSuccess()
                        Else
                            lblDisplayInfo.Text = "ERROR - Save Failed (RP)"
                        End If
                    Else
                        ' A negative result means the certificate upload failed. Zero selects the
                        ' WSEC command array, and any positive value selects the WST array.
                        Dim securityTypeFromSaveToCert = SaveCertsToModule(GetSelectedOptionIndex(optSecuritytype))

                        If securityTypeFromSaveToCert < 0 Then
                            lblDisplayInfo.Text = SaveFailed
                        Else
                            If securityTypeFromSaveToCert = 0 Then
                                CreateWSECCommandArray()
                            Else
                                CreateWSTCommandArray()
                            End If
                            ' When SelectedIdx is zero the command array is not sent, and the user
                            ' is told nothing was saved.
                            If SelectedIdx = 0 Then
                                lblDisplayInfo.Text = "Settings not saved!"
                            ElseIf SendCommandArrayToWireless() Then
                                DoSuccess()
                            Else
                                lblDisplayInfo.Text = SaveFailed
                            End If
                        End If
                    End If
                Else
                    lblDisplayInfo.Text = moduleConnectFailMsg
                End If
            End If

        Catch ex As Exception
            lblDisplayInfo.Text = "Save Settings ERROR"
            Helpers.FormHelper.ModalMsgError(ex)
        Finally
            If isConnectedToWireless Then
                DisconnectFromWireless(Me)
            ElseIf isConnectedToLanxV1Ethernet Then
                DisconnectFromEthernet()
            End If
            ClosePBar()
            Cursor = Cursors.Default
            EnableForm()
        End Try

    End Sub

    ''' <summary>
    ''' With no argument this re-enables everything. _frmNetwBusy always holds the opposite of the
    ''' enabled state, so other code can tell an operation is running.
    ''' </summary>
    Private Sub EnableForm(Optional ByVal enable As Boolean = True)

        _frmNetwBusy = Not enable

        cmdFW.Enabled = enable
        cmdGetRecent.Enabled = enable
        cmdTest.Enabled = enable
        cmdGetModule.Enabled = enable
        cmdSave.Enabled = enable
        cmdCancel.Enabled = enable
        chkGateway.Enabled = enable
        chkSubnet.Enabled = enable
        fraEnterprise.Enabled = enable
        fraGateway.Enabled = enable
        fraSubnet.Enabled = enable
        fraConnectParams.Enabled = enable
        fraSecurity.Enabled = enable

    End Sub

    Private Sub FillIp(ByVal ip As String, ByRef where As String)

        Dim pos As Short
        Dim segment As String = ""

        where = UCase(where)
        For c As Short = 1 To 4
            pos = InStr(1, ip, ".")
            If pos > 0 Then
                segment = Strings.Left(ip, pos - 1)
                ip = Mid(ip, pos + 1)
            Else
                segment = ip
            End If
            Select Case where
                Case "LOCK"
                    txtIP(c).Text = segment
                Case "SERV"
                    If c < 4 Then
                        txtSIP(c).Text = segment
                    Else
                        pos = InStr(1, segment, ":")
                        If pos > 0 Then
                            txtSIP(c).Text = Strings.Left(segment, pos - 1)
                            txtPort.Text = Mid(segment, pos + 1)
                        Else
                            txtSIP(4).Text = ip
                        End If
                    End If
                Case "GATE"
                    txtGIP(c).Text = segment
                Case "SUBNET"
                    txtSubIP(c).Text = segment
                Case Else
                    ' Do nothing
            End Select
        Next c

    End Sub

    Private Sub ResetForm()

        Dim i As Short

        fraSecurity.Visible = False
        chkGateway.Checked = False
        chkGateway.Visible = False
        fraGateway.Visible = False
        chkSubnet.Checked = False
        chkSubnet.Visible = False
        fraSubnet.Visible = False

        ' The certificate text boxes and their backing fields are cleared together so both stay in
        ' step.
        ClearRadiusControls()

        lblStatus.Caption = ""

        optLockIP(0).Value = True
        optSecuritytype(0).Value = True
        txtSSID.Text = ""
        txtPSK.Text = ""
        txtPSK.PasswordChar = "*"

        For i = 1 To 4
            txtSIP(i).Text = ""
            txtIP(i).Text = ""
            txtGIP(i).Text = ""
            If i < 4 Then
                txtSubIP(i).Text = "255"
            Else
                txtSubIP(i).Text = "0"
            End If
        Next i

        For i = 0 To 12
            txtWEPKey(i).Text = ""
            txtWEPKey(i).PasswordChar = "*"
        Next i

        ' The security frame is hidden above and shown again only for a wireless module.
        If IsWirelessModule Then fraSecurity.Visible = True

        If IsDortaTroSystem Then optBand_01.Visible = False : optBand_02.Visible = False
    End Sub

    ''' <summary>
    ''' Clears each RADIUS and client-certificate text box and, where one exists, the matching
    ''' private field.
    ''' </summary>
    Public Sub ClearRadiusControls()

        txtRadiusCA.Text = ""
        _radiusCa = ""

        txtRadiusUname.Text = ""
        txtRadiusUPW.Text = ""

        txtClientCA.Text = ""
        _clientCa = ""

        txtClientCA2.Text = ""
        _clientCa2 = ""

        txtClientPrivKey.Text = ""
        _clientPrivKey = ""
    End Sub

    ''' <summary>
    ''' Returns True only if three steps all pass. The fixed command must be sent and answered with
    ''' the "%Z" prefix within 15. GoodResponse must then accept the reply, checked for seeking with
    ''' limit 70. Finally, characters 6–7 of the form's Tag must read "FE". Any failure returns
    ''' False without throwing.
    ''' </summary>
    Private Function SendEnter(Optional ByVal seeking As String = "") As Boolean

        Dim whatLoc As String
        Dim szResp As String
        Dim CsBfr_Renamed As ZenteBex.VB6Winsock.Winsock = Nothing

        Const waitFor = 15

        'issue one carriage return and get response
        'returns false if failure; true if success
        SetPBar(-91)
        whatLoc = "Z:B27E00000505500A0D"
        szResp = "%Z"
        If Not ModTCP.SendTCPmsg(whatLoc, szResp, CsBfr_Renamed, waitFor) Then
            Return False
        End If

        If Not GoodResponse(Me, seeking, 70) Then
            Return False
        End If

        If Mid(Tag, 6, 2) <> "FE" Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Walks the module's menu one prompt at a time, each SendEnter advancing to the next prompt.
    ''' Values are parsed from the text in parentheses. Lock IP, gateway and netmask come first,
    ''' then a second menu with server address and port. Any exception is shown in lblDisplayInfo
    ''' and logged rather than rethrown.
    ''' </summary>
    Private Sub ShowLanxV1EthernetSettings()
        Dim tmp As String = ""
        Dim pos As Short
        Dim i As Short
        Dim noIP As Boolean
        Dim errMsg As Boolean
        Dim CsBfr_Renamed As ZenteBex.VB6Winsock.Winsock = Nothing

        Const waitFor = 15

        Try
            InitPBar(24, "")
            lblStatus.Caption = "Retrieving settings from module..."
            Call ModTCP.SendTCPmsg("Z:B27E0000050A500A300D", "%Z", CsBfr_Renamed, waitFor)
            If Not GoodResponse(Me, "IP", 70) Then Throw New Exception("ERROR Retrieving Settings (0)")
            ResetForm()
            ' noIP stays True only if octets 1, 2 and 4 read "0". Octet 3 is excluded here and
            ' tested separately below.
            noIP = True
            For i = 1 To 4
                tmp = FormatTag(Tag)
                pos = InStr(1, tmp, "(")
                ' Up to three characters after "(" go through Val, so a reply holding "(010)"
                ' becomes "10".
                tmp = Mid(tmp, pos + 1, 3)
                txtIP(i).Text = Val(tmp)
                If txtIP(i).Text <> "0" And i <> 3 Then
                    noIP = False
                End If
                If i < 4 Then
                    If Not SendEnter("(") Then errMsg = True
                Else
                    If Not SendEnter("Gateway") Then errMsg = True
                End If
                If errMsg Then Throw New Exception("ERROR getting IP address")
            Next i
            ' An all-zero address whose third octet is 0, 1, 4 or 5 is shown as the first IP
            ' option, with octet 3 reset to "0". Every other result selects the second option.
            If noIP And (txtIP(3).Text = "0" Or txtIP(3).Text = "1" Or txtIP(3).Text = "4" Or txtIP(3).Text = "5") Then
                optLockIP(0).Value = True
                txtIP(3).Text = "0"
            Else
                optLockIP(1).Value = True
            End If
            tmp = FormatTag(Tag)
            pos = InStr(1, tmp, "(")
            ' "Y" right after "(" means the gateway prompt is enabled, and only then are four
            ' gateway octets read.
            If Mid(tmp, pos + 1, 1) = "Y" Then
                chkGateway.Checked = True
                Call SendEnter("")
                For i = 1 To 4
                    tmp = FormatTag(Tag)
                    pos = InStr(1, tmp, "(")
                    tmp = Mid(tmp, pos + 1, 3)
                    txtGIP(i).Text = Val(tmp)
                    If i < 4 Then
                        Call SendEnter("")
                    End If
                Next i
            Else
                chkGateway.Checked = False
            End If
            If Not SendEnter("Netmask") Then
                Throw New Exception("ERROR getting Netmask")
            End If
            tmp = FormatTag(Tag)
            ' The last "(" is used and the final character dropped, leaving the netmask bit count
            ' for ShowSubMaskFromBitCnt.
            pos = InStrRev(tmp, "(")
            tmp = Mid(tmp, pos + 1)
            tmp = Strings.Left(tmp, DorteTia.VB6Library.VB6Methods.Len6(tmp) - 1)
            Call ShowSubMaskFromBitCnt(CShort(Val(tmp)))
            Call SendEnter()
            Call SendEnter("")
            ' An all-zero address adds one more prompt to step past before leaving this menu.
            If noIP Then
                Call SendEnter("")
            End If
            ' The socket variable is reset before each new SendTCPmsg command.
            CsBfr_Renamed = Nothing
            Call ModTCP.SendTCPmsg("Z:B27E0000050A500A310D", "%Z", CsBfr_Renamed, waitFor)
            If Not GoodResponse(Me, "Baud", 70) Then Throw New Exception("No response to 'Select Submenu 1'")
            ' The eight prompts after the "Baud" reply are skipped. The next five replies supply
            ' four server octets and then the port, each taken between "(" and ")".
            For i = 1 To 8
                Call SendEnter("")
            Next i
            For i = 1 To 5
                tmp = FormatTag(Tag)
                pos = InStr(1, tmp, "(")
                tmp = Mid(tmp, pos + 1)
                pos = InStr(1, tmp, ")")
                tmp = Strings.Left(tmp, pos - 1)
                If i < 5 Then
                    txtSIP(i).Text = Val(tmp)
                Else
                    txtPort.Text = Val(tmp)
                End If
                Call SendEnter("")
            Next i
            lblDisplayInfo.Caption = "Displaying: Current Module Settings"
        Catch ex As Exception
            lblDisplayInfo.Caption = ex.Message
            LogThisIDE(ex)
        Finally
            ClosePBar()
        End Try
    End Sub

    Private Sub ShowSubMaskFromBitCnt(ByRef cnt As Short)

        Dim i As Short

        i = 4
        If cnt > 0 Then chkSubnet.Checked = True
        Do While cnt > 7
            txtSubIP(i).Text = "0"
            i = i - 1
            cnt = cnt - 8
        Loop
        txtSubIP(i).Text = 256 - 2 ^ cnt
        i = i - 1
        Do While i > 0
            txtSubIP(i).Text = "255"
            i = i - 1
        Loop
    End Sub

    ''' <summary>
    ''' Sends four queries in turn: lock IP, gateway, subnet and server. Failures are collected in
    ''' errMsg instead of ending the routine, so later queries still run and the user sees one
    ''' combined message.
    ''' </summary>
    Private Sub ShowConnOneEthernetSettings()

        Dim tmp As String = ""
        Dim cnt As Short
        Dim errMsg As String = ""

        Dim CsBfr_Renamed As ZenteBex.VB6Winsock.Winsock = Nothing

        Try

            ClearArrays()
            ResetForm()
            InitPBar(8, "")
            lblStatus.Caption = "Retrieving module settings..."
            ' SelectedIdx is captured before FillArray and then indexes aryParam, aryWaitFor and
            ' aryResponse for this query. Each reply wait is that entry's aryWaitFor plus 5.
            cnt = SelectedIdx
            Call FillArray("DIP", "")

            SetPBar(-91)
            DorteTia.VB6Library.VB6Methods.DoEvents6()
            If Not ModTCP.SendTCPmsg(AssembleWirelessCommand(cnt, True), "%Z", CsBfr_Renamed, 15) Then
                errMsg = errMsg & vbNewLine & "Failed to send command " & aryParam(cnt)
            Else
                If GoodResponse(Me, "I/O", CShort(CDbl(aryWaitFor(cnt)) + 5)) Then
                    tmp = modNetwModuleComm.FormatTag(Tag)
                    aryResponse(cnt) = tmp
                    If (InStr(1, tmp, "0.0.0.0") > 0) Then
                        optLockIP(0).Value = True
                    ElseIf InStr(6, tmp, ".") > 0 Then
                        optLockIP(1).Value = True
                        FillIp(tmp, "Lock")
                    End If
                Else
                    errMsg = errMsg & vbNewLine & "No response to command " & aryParam(cnt)
                End If
            End If

            cnt = SelectedIdx
            Call FillArray("IPG", "")

            SetPBar(-91)
            CsBfr_Renamed = Nothing
            If Not ModTCP.SendTCPmsg(AssembleWirelessCommand(cnt, True), "%Z", CsBfr_Renamed, 15) Then
                errMsg = errMsg & vbNewLine & "Failed to send command " & aryParam(cnt)
            Else
                If GoodResponse(Me, "I/O", CShort(CDbl(aryWaitFor(cnt)) + 5)) Then
                    tmp = modNetwModuleComm.FormatTag(Tag)
                    aryResponse(cnt) = tmp
                    ' The gateway box is unchecked for an all-zero reply or when the first IP
                    ' option was chosen above. The octets are filled either way.
                    If InStr(1, tmp, "0.0.0.0") > 0 Or optLockIP(0).Value Then
                        chkGateway.Checked = False
                    ElseIf InStr(6, tmp, ".") > 0 Then
                        chkGateway.Checked = True
                    End If
                    FillIp(tmp, "Gate")
                Else
                    errMsg = errMsg & vbNewLine & "No response to command " & aryParam(cnt)
                End If
            End If

            cnt = SelectedIdx
            Call FillArray("SNET", "")

            SetPBar(-91)
            CsBfr_Renamed = Nothing
            If Not ModTCP.SendTCPmsg(AssembleWirelessCommand(cnt, True), "%Z", CsBfr_Renamed, 15) Then
                errMsg = errMsg & vbNewLine & "Failed to send command " & aryParam(cnt)
            Else
                If GoodResponse(Me, "I/O", CShort(CDbl(aryWaitFor(cnt)) + 5)) Then
                    tmp = modNetwModuleComm.FormatTag(Tag)
                    aryResponse(cnt) = tmp
                    If InStr(1, tmp, "255.255.255.0") > 0 Or InStr(1, tmp, "0.0.0.0") > 0 Or optLockIP(0).Value Then
                        chkSubnet.Checked = False
                    ElseIf InStr(6, tmp, ".") > 0 Then
                        chkSubnet.Checked = True
                    End If
                    FillIp(tmp, "Subnet")
                Else
                    errMsg = errMsg & vbNewLine & "No response to command " & aryParam(cnt)
                End If
            End If

            cnt = SelectedIdx
            Call FillArray("HSRV", "")

            SetPBar(-91)
            CsBfr_Renamed = Nothing
            If Not ModTCP.SendTCPmsg(AssembleWirelessCommand(cnt, True), "%Z", CsBfr_Renamed, 15) Then
                errMsg = errMsg & vbNewLine & "Failed to send command " & aryParam(cnt)
            Else
                If GoodResponse(Me, "I/O", CShort(CDbl(aryWaitFor(cnt)) + 5)) Then
                    tmp = modNetwModuleComm.FormatTag(Tag)
                    aryResponse(cnt) = tmp
                    ' FillIp's server mode splits the port from the last octet at ":".
                    FillIp(tmp, "Serv")
                Else
                    errMsg = errMsg & vbNewLine & "No response to command " & aryParam(cnt)
                End If
            End If

            If errMsg <> "" Then

                lblDisplayInfo.Caption = "Error Retrieving Module Settings"
                Helpers.FormHelper.ModalMsgError(errMsg)

            Else
                lblDisplayInfo.Caption = "Displaying: Current Module Settings"
                lblWarnKey.Visible = True
                lblWarnKeys.Visible = True
            End If

            lblStatus.Caption = "Ready"

        Catch ex As Exception
            lblStatus.Caption = "Error"
            Helpers.FormHelper.ModalMsgError(ex)
        Finally
            ClosePBar()
        End Try

    End Sub

    ''' <summary>
    ''' Maps a firmware security value to an option index. Values below 9 pass through, 105 gives 9,
    ''' 106 gives 10, and anything else falls back to 0.
    ''' </summary>
    Private Function GetOptSecIdxFromWSTval(ByVal val As Short) As Short

        ' This matches the option list as presented at the top of form load
        ' with return values used by the module and radio firmware

        Dim ret As Short

        If val < 9 Then
            ret = val
        ElseIf val = 105 Then
            ret = 9
        ElseIf val = 106 Then
            ret = 10
        Else
            ret = 0
        End If

        GetOptSecIdxFromWSTval = ret

    End Function

    ''' <summary>
    ''' Reads the IP block. Parameter 1 of "1" selects the first IP option with gateway and subnet
    ''' off. Parameter 1 of "0" selects the second option and fills the lock, subnet and gateway
    ''' boxes from parameters 2, 3 and 4. Other values, or a nonzero error number, throw to the
    ''' caller.
    ''' </summary>
    Private Sub ShowRpIp()

        Dim response As String

        SendStatus("Determine IP type...")
        SetPBar(-91)
        response = GetBlock(Me, FwBlock.IpConf)

        If RpResponseErrorNum(response) = 0 Then

            If GetCmdBlockParam(response, 1) = "1" Then
                optLockIP(0).Value = True
                chkGateway.Checked = False
                chkSubnet.Checked = False
            ElseIf GetCmdBlockParam(response, 1) = "0" Then
                optLockIP(1).Value = True
                FillIp(GetCmdBlockParam(response, 2), "Lock")
                chkGateway.Checked = True
                FillIp(GetCmdBlockParam(response, 4), "Gate")
                chkSubnet.Checked = True
                FillIp(GetCmdBlockParam(response, 3), "Subnet")
            Else
                Throw New Exception("Invalid IP configuration: " & response)
            End If

        Else
            Throw New Exception("Unable to read lock's IP configuration")
        End If

    End Sub

    ''' <summary>
    ''' Parameter 1 of the band block is passed to SelectBand through CLng, which throws if the text
    ''' isn't numeric. A nonzero error number also throws.
    ''' </summary>
    Private Sub ShowRpBand()
        Dim response As String

        SendStatus("Determine Frequency Band...")
        SetPBar(-91)

        response = GetBlock(Me, FwBlock.Band)
        If RpResponseErrorNum(response) = 0 Then
            SelectBand(CLng(GetCmdBlockParam(response, 1)))
        Else
            Throw New Exception("Unable to read lock's frequency band configuration")
        End If
    End Sub

    ''' <summary>
    ''' An empty SSID parameter is treated as invalid and throws, like a nonzero error number.
    ''' </summary>
    Private Sub ShowRpSsid()

        Dim response As String

        SendStatus("Determine SSID...")
        SetPBar(-91)

        response = modNorviRel.GetBlock(Me, modNorviRel.FwBlock.Join)
        If modNorviRel.RpResponseErrorNum(response) = 0 Then
            response = modNorviRel.GetCmdBlockParam(response, 1)
            If Len(response) > 0 Then
                txtSSID.Text = response
            Else
                Throw New Exception("Invalid SSID configuration: " & response)
            End If
        Else
            Throw New Exception("Unable to read lock's SSID configuration")
        End If

    End Sub

    Private Sub ShowRpsIp()

        Dim response As String
        Dim addr As String
        Dim port As String

        SendStatus("Get Server Definition...")
        SetPBar(-91)
        response = GetBlock(Me, FwBlock.Tcp)

        If RpResponseErrorNum(response) = 0 Then

            addr = modNorviRel.GetCmdBlockParam(response, 1)
            port = modNorviRel.GetCmdBlockParam(response, 2)

            If Len(addr) > 0 And Len(port) > 0 Then
                FillIp(addr & ":" & port, "Serv")
            Else
                Throw New Exception("Invalid server IP configuration: " & response)
            End If
        Else
            Throw New Exception("Unable to read server parameters")
        End If

    End Sub


End Class
