' Configures a network module on a lock and upgrades its firmware: it reads the module's settings,
' reloads the most recently saved settings from the LANMRU table, and sends new settings or
' upgrade commands. Commands are first queued into shared arrays (aryParam, aryWaitFor,
' aryResponse) by ClearArrays with FillArray or FillFWArray, and then a sender walks those arrays
' in order. Each reply is checked with GoodResponse, and the raw reply is read back from the
' form's Tag. Saving to a LanxV1 ethernet module runs two menu passes in sequence, and DoSuccess
' then records the result and masks the key boxes.
Imports DorteTia.LightODBC.modADOInterop
Imports DorteTia.VBLibrary
Imports DorteTia.VBPowerPack
Imports DorteTia.VBPowerPack.Splitter2
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports DorteTia.Print

Imports ZenteBex.LockView.Helpers
Imports ZenteBex.VB6Winsock.vb6WinsockConsts
Imports ZenteBex.JColDLL

Partial Friend Class frmNetwModuleConfig
    Inherits VB6Form

#Region "Constants"
#End Region

#Region "norvirel"

    ''' <summary>
    ''' Sends every queued command to the wireless module and returns True once the list is
    ''' finished, or when the module reports that no firmware is available. It returns False on a
    ''' failed send, a bad reply, an error level, or any runtime error, because On Error jumps to
    ''' L5. The RFU entry is handled differently: its reply is rated, the module is polled until the
    ''' update ends, and the loop then resumes at L2.
    ''' </summary>
    Public Function SendFWCommandArrayToWireless() As Boolean
        ' Holds the highest level that SetRfuLevel gives to any line of the RFU reply; the polling
        ' loop later uses it to decide whether an I/OK means the update is finished.
        Dim iRfuResponseLevel As Short 'set in accord with the responses to the RFU command
        Dim bFWup_Status As Boolean
        On Error GoTo L5
        Dim sVersion As String = ""
        Dim iLooper As Short
        Dim iUpdateTimeout As Short
        Dim sRFUresponse As String = ""

        'Send an array of upgrade cmds
        lblStatus.Caption = "Uploading data to network module..."
        modGlobal.InitPBar(SelectedIdx, "")
        ' iLooper indexes aryParam and aryWaitFor from 0 up to SelectedIdx minus 1.
        While iLooper < SelectedIdx
            LogThis("Sending: " & aryParam(iLooper))
            ' A failed send ends the whole run through L5, whose message names aryParam(iLooper).
            If Not SendTCPmsg(AssembleWirelessCommand(iLooper, False), "%Z", Nothing, 15) Then
                GoTo L5
            Else
                If aryParam(iLooper) = "RFU" Then
                    SendStatus("UPGRADE command (RFU) sent")
                    ' If no good reply arrives in time, control goes to L1, which still moves on
                    ' to the polling at L0 instead of failing.
                    If Not GoodResponse(Me, "AT+i", CShort(aryWaitFor(iLooper) + 55)) Then 'should take about 50 seconds
                        GoTo L1
                    End If
                    ' The reply is taken from the form's Tag, starting at character 20, and
                    ' converted from hex to text.
                    sRFUresponse = HexToString(Mid(Me.Tag, 20))
                    sRFUresponse = Replace(sRFUresponse, vbCr, ",")
                    sRFUresponse = Replace(sRFUresponse, vbLf, ",")
                    ' Example: "I/OK" CR LF "I/UPDATE" CR LF becomes "I/OK,,I/UPDATE,," and then
                    ' "I/OK,I/UPDATE,". This splits into "I/OK", "I/UPDATE" and "", which rate 1,
                    ' 3 and 0, so the kept level is 3.
                    sRFUresponse = Replace(sRFUresponse, ",,", ",") 'remove null results between cr-lf pairs
                    LogThis(" Init response to RFU: " & sRFUresponse)
                    Dim sSplit() As String = Split6(sRFUresponse, ",")
                    Dim iLast As Short = CShort(UBound6(sSplit))
                    Dim iCount As Short
                    ' If the split gives no element, the level keeps the value it already had.
                    If iLast >= 0 Then 'save greatest response level
                        iCount = 0
                        iRfuResponseLevel = 0
                        ' Each line is rated on its own and the greatest level is kept. Lines
                        ' SetRfuLevel does not recognise rate 0.
                        While iCount <= iLast
                            Dim iLineLevel As Short = 0
                            Call SetRfuLevel(sSplit(iCount), iLineLevel)
                            If iLineLevel > iRfuResponseLevel Then iRfuResponseLevel = iLineLevel
                            iCount += 1
                        End While
                        LogThis("   iRfuResponseLevel set to " & iRfuResponseLevel)
                        ' Level 3 (I/UPDATE) has no case of its own, so like 0 and 1 it falls
                        ' through to L0 and the update poll.
                        Select Case iRfuResponseLevel
                            Case 0  'no response? Just move on
                            Case 1  '"I/OK", "I/ERROR (105)": this module is same firmware as available on server
                            Case 2  '"I/ONLINE"
                                'no firmware available for this module (possibly no available module programming)
                                MsgBox6("   No firmware upgrade is available for this module.", MsgBoxStyle.Information, "Process Complete")
                                ' L3 is the success exit, so this branch returns True after
                                ' showing the message.
                                GoTo L3 'no error, but method has failed
                            Case 8
                                LogThis("   I/ERROR (507): Firmware server not found")
                                GoTo L5
                            Case 9
                                LogThis("   RFU request generated ERROR: Aborting Procedure")
                                GoTo L5
                        End Select
                    End If
L0:
                    LogThis(" FW UPDATE level " & iRfuResponseLevel & " has begun")
                    SendStatus("UPDATING; Be Patient...")
                    modGlobal.InitPBar(10, "PLEASE WAIT, update may take several minutes...") 'I/nS every 10 seconds, its WILL take time

                    'clear arys; load upgrade cmd info
                    Call ClearArrays()
                    ' These calls replace the queued commands. From here on, entry 0 of the arrays
                    ' is what gets polled, and aryParam(iLooper) in any later message reads from
                    ' the reloaded arrays.
                    Call FillFWArray("", "")
                    iUpdateTimeout = 0
                    bFWup_Status = False
                    ' Polls at most 35 times. Each pass counts whether or not a reply arrives, so
                    ' the total wait is bounded by 35 send and response timeouts.
                    While iUpdateTimeout < 35 And Not bFWup_Status
                        SendTCPmsg(AssembleWirelessCommand(0, False), "%Z", Nothing, 15)
                        If GoodResponse(Me, "I/", CShort(aryWaitFor(0))) Then
                            sRFUresponse = HexToString(Mid(Me.Tag, 20))
                            LogThis("   Response #" & iUpdateTimeout & " to %Z: " & sRFUresponse)
                            If InStr(1, sRFUresponse, "I/ONLINE") > 0 Then
                                bFWup_Status = True
                                LogThis("   FW UPDATE SUCCESS!")
                            ElseIf InStr(1, sRFUresponse, "I/OK") > 0 Then
                                ' When the RFU reply rated 0, the first I/OK only raises the level
                                ' to 1, so a second I/OK is needed to end the poll. At any higher
                                ' level, one I/OK counts as success.
                                If iRfuResponseLevel = 0 Then
                                    iRfuResponseLevel = 1
                                Else 'upgrade has completed (I/OK), but LCD hangs on ONLINE
                                    bFWup_Status = True
                                    LogThis("   FW UPDATE SUCCESS? (Rcvd OK instead of ONLINE)")
                                End If
                            ElseIf InStr(1, sRFUresponse, "I/E") > 0 And sRFUresponse <> "I/ERROR (105)" Then
                                LogThis(" WLAN Module returned unexpected error during FW update: " & sRFUresponse)
                                GoTo L5
                            Else 'Not I/ONLINE, I/OK, or I/ERROR: no worries; keep checking
                            End If
                        End If
                        iUpdateTimeout = iUpdateTimeout + 1
                        modGlobal.SetPBar(iUpdateTimeout) '"I/1", "I/UPDATE" received, LCD counts down
                    End While
                    ' After 35 passes without success the run fails. On success, L2 moves iLooper
                    ' past the RFU entry.
                    If Not bFWup_Status Then
                        GoTo L5
                    Else
                        GoTo L2
                    End If
' Reached only when the RFU command got no good reply.
L1:
                    LogThis("   In Limbo... CantQuitNow... NO Response to RFU command? Tag: " & Me.Tag)
                    GoTo L0
                End If
            End If

            'TEST RESPONSE
            If Not GoodResponse(Me, "I/OK", CShort(aryWaitFor(iLooper) + 5)) Then
                LogThis(" BAD or NO Response to " & aryParam(iLooper) & " : " & aryResponse(iLooper))
                'check for timeout, as RPradio often goes offline and takes 10nS to reinitialize
                GoTo L5
            End If

L2:
            iLooper = iLooper + 1
            SetPBar(-91)
        End While


        ' The new version is read back from the module only after every entry has passed.
        sVersion = GetConnOneFwVersion()
        MsgBox6("New firmware version: " & sVersion, MsgBoxStyle.OkOnly, "Firmware Update Successful")

L3:
        ClosePBar()
        LogThis("   Success in SendFWCommandArrayToWireless" & vbCrLf & "New firmware version: " & sVersion)

        SaveLog("WLANFWUpgrade")


        Return True

' Common failure exit: it closes the progress bar and saves the log just as the success path does.
L5:
        MsgBox6("Issue sending parameter " & aryParam(iLooper), MsgBoxStyle.Exclamation, _
             "Upgrade Process Failed")
        LogThis("Failed on parameter " & aryParam(iLooper))
        ClosePBar()

        SaveLog("WLANFWUpgrade")

        Return False

    End Function


    ''' <summary>
    ''' Rates one reply line. Exact matches are checked before the RpError substring test, so an
    ''' exact match wins. When nothing matches, iOut is left unchanged, which is why the caller sets
    ''' it to 0 first.
    ''' </summary>
    Private Sub SetRfuLevel(ByVal sIn As String, ByRef iOut As Short)
        If sIn = "I/OK" Then
            iOut = 1
        ElseIf sIn = "I/ERROR (105)" Then
            iOut = 1
        ElseIf sIn = "I/ONLINE" Then
            iOut = 2
        ElseIf sIn = "I/UPDATE" Then
            iOut = 3
        ElseIf sIn = "I/ERROR (507)" Then
            iOut = 8
        ElseIf InStr(1, sIn, RpError) Then
            iOut = 9
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Connects to the kind of module in use, shows its settings, and disconnects. The form stays
    ''' disabled while this runs.
    ''' </summary>
    Private Sub cmdGetModule_Click() Handles cmdGetModule.Click
        EnableForm(False)
        lblDisplayInfo.Text = ""

        LogThisIDE("Attempt to show module settings...", "", True, "ERROR")


        If IsWirelessModule Then
            If ConnectToWirelessRadio(Me) Then
                If IsNorviRelRadio() Then
                    ShowNorviRelSettings()
                Else
                    ShowWirelessSettings()
                End If
            Else
                lblDisplayInfo.Caption = "Failed to connect to LAN module"
            End If
            ' Disconnect runs even when the connect failed.
            DisconnectFromWireless(Me)
        Else
            ' The 4 bit of ConnectedLockType selects the LanxV1 ethernet path. Otherwise the
            ' module is treated as a ConnOne radio, which uses the same wireless connect and
            ' disconnect pair.
            If (ConnectedLockType And 4) <> 0 Then
                If ConnectToLanxV1Ethernet(Me, "") Then
                    ShowLanxV1EthernetSettings()
                Else
                    lblDisplayInfo.Caption = "Failed to connect to ethernet module"
                End If
                DisconnectFromEthernet()
            Else
                If ConnectToConnOneRadio(Me) Then
                    ShowConnOneEthernetSettings()
                Else
                    lblDisplayInfo.Caption = "Failed to connect to ethernet module"
                End If
                DisconnectFromWireless(Me)
            End If
        End If
        EnableForm(True)
        ClosePBar()
    End Sub

    ''' <summary>
    ''' On a DortaTro system, band 0 is forced whatever idx is. Otherwise 1 and 2 select their own
    ''' option, and any other value falls back to band 0.
    ''' </summary>
    Private Sub SelectBand(ByVal idx As Long)
        If modGlobal.IsDortaTroSystem Then
            optBand_00.Checked = True
        Else
            Select Case idx
                Case 1
                    optBand_01.Checked = True
                Case 2
                    optBand_02.Checked = True
                Case Else
                    optBand_00.Checked = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Any value outside 0 to 3 falls back to EAP type 0.
    ''' </summary>
    Private Sub SelectEapType(ByVal idx As Long)

        Select Case idx
            Case 0
                optEAPType_00.Checked = True
            Case 1
                optEAPType_01.Checked = True
            Case 2
                optEAPType_02.Checked = True
            Case 3
                optEAPType_03.Checked = True
            Case Else
                optEAPType_00.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Fills the form from the LANMRU row whose RecordType equals _mruRecType. The cmdGetRecent
    ''' button is shown only when that row exists.
    ''' </summary>
    Private Sub ShowMostRecentConfig()
        Dim rs As New ADORecordset
        Try
            Dim sSecurityType As String = ""
            Dim iIdx As Short
            Dim jcol As New jCollection

            Me.lblDisplayInfo.Caption = vbNullString
            lblWarnKey.Visible = False : lblWarnKeys.Visible = False

            EnableForm(False)
            ResetForm()


            ' Single quotes in the record type are doubled so they stay inside the SQL string
            ' literal.
            rs.Open("SELECT * FROM LANMRU WHERE RecordType='" & Replace(_mruRecType, "'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)

            ' When no row is found, Exit Sub still runs the Finally block, so the recordset is
            ' closed and the form is enabled again.
            If rs.EOF Then
                Me.cmdGetRecent.Visible = False
                EnableForm(True)
                Exit Sub
            Else
                Me.cmdGetRecent.Visible = True
            End If

            '' process EAP related cells

            jcol.importString(rs.Fields.Item("SharedSecretENC").Value & vbNullString)

            SelectBand(jcol.qi("band").ii())
            chkAllinOne.Checked = (jcol.qi("AllInOne").ii() = 1)
            SelectEapType(jcol.qi("eapType").ii())

            '' lock IP & service IP: these fields are mandatory
            sSecurityType = rs.Fields.Item("LockIP").Value

            If sSecurityType = "0.0.0.0" Then
                optLockIP(0).Value = True
            Else
                optLockIP(1).Value = True
                FillIp(sSecurityType, "Lock")
            End If

            txtSSID.Text = rs.Fields.Item("SSID").Value
            FillIp(rs.Fields.Item("ServerIP").Value & vbNullString, "Serv")

            ' When WEPtype is "9", WPAtype holds a WST value that GetOptSecIdxFromWSTval turns
            ' into the security option index. Any other WEPtype is read with the older mapping in
            ' the Else branch.
            If rs.Fields.Item("WEPtype").Value = "9" Then
                '' 9 instead of 0/1/2: the setting value is WSTboxValue 
                '' it is not CONST WEP type = 0,1,2; 1 = shared key; 0 = NONE.
                iIdx = GetOptSecIdxFromWSTval(CShort(rs.Fields.Item("WPAtype").Value))
                optSecuritytype(iIdx).Value = True
                Select Case iIdx
                    Case 1, 2   'WEP modes
                        FillWEPkey(decodeString(rs.Fields.Item("WEPkey").Value & vbNullString))
                    Case 3, 4   'PSK modes (plain text)
                        txtPSK.Text = decodeString(rs.Fields.Item("psk").Value & vbNullString)
                    Case 5, 6, 9, 10 'EAP modes
                        '' RadiusUname could contain a doman attached to the username with a backslash
                        '' username like domain\administrator
                        If rs.Fields.Item("RadiusDomain").Value = "" Then
                            txtRadiusUname.Text = rs.Fields.Item("RadiusUname").Value & vbNullString
                        Else
                            db.ExecuteSqlNonQuery("UPDATE LANMRU SET RadiusDomain='' WHERE RecordType='" & Replace(_mruRecType, "'", "''") & "'")
                            txtRadiusUname.Text = (rs.Fields.Item("RadiusDomain").Value & "\" & rs.Fields.Item("RadiusUname").Value)
                        End If
                        txtRadiusUPW.Text = decodeString(rs.Fields.Item("RadiusUPW").Value & vbNullString)
                        'When the radius authentication connection spans across ethernet cable, then you need a valid certificate loading on the Lock.
                        txtRadiusCA.Text = rs.Fields.Item("RCAfilename").Value & vbNullString 'radius server CA name
                        txtClientCA.Text = rs.Fields.Item("CCAfilename").Value & vbNullString 'user's CA name
                        txtClientPrivKey.Text = rs.Fields.Item("CPKfilename").Value & vbNullString 'user's prv key name
                        ' The certificate and key contents go into fields rather than controls;
                        ' the text boxes show only the file names.
                        _radiusCa = rs.Fields.Item("RadiusCA").Value & vbNullString
                        _clientCa = rs.Fields.Item("ClientCA").Value & vbNullString
                        _clientPrivKey = decodeString(rs.Fields.Item("ClientPrivKeyENC").Value & vbNullString)
                    Case Else
                        '' radius key is unknown. Due to bandwidth limitations, this key is not stored on eeprom
                End Select
            Else
                ' Older mapping: WEPtype "0" with a PSK gives option 3 if WPAtype is "0" and
                ' option 4 otherwise, while no PSK gives option 0. WEPtype "1" gives option 1, and
                ' any other value gives option 2; both of these also fill the WEP key.
                If rs.Fields.Item("WEPtype").Value = "0" Then
                    If rs.Fields.Item("psk").Value <> "" Then
                        '' WSTboxValue = WPA2-AES = 2 or #4
                        txtPSK.Text = decodeString(rs.Fields.Item("psk").Value & vbNullString)
                        If rs.Fields.Item("WPAtype").Value = "0" Then
                            '' WSTboxValue = Open = 3 or #3
                            optSecuritytype(3).Value = True
                        Else
                            '' WSTboxValue = WPA2-TKIP = 1 or #4
                            optSecuritytype(4).Value = True
                        End If
                    Else '' this is  WSTboxValue = Open = 3, idx = 0
                        optSecuritytype(0).Value = True
                    End If
                Else
                    If rs.Fields.Item("WEPtype").Value = "1" Then
                        '' WEPtype = shared = 1
                        optSecuritytype(1).Value = True
                        FillWEPkey(decodeString(rs.Fields.Item("WEPkey").Value & vbNullString))
                    Else
                        '' WEPtype = Open/NONE = 0
                        optSecuritytype(2).Value = True
                        FillWEPkey(decodeString(rs.Fields.Item("WEPkey").Value & vbNullString))
                    End If
                End If

            End If

            ' Gateway and subnet are restored only for a static lock IP, and only when the stored
            ' value is not 0.0.0.0.
            If optLockIP(1).Value = True Then
                If rs.Fields.Item("GatewayIP").Value <> "0.0.0.0" Then
                    chkGateway.Checked = True
                    FillIp(rs.Fields.Item("GatewayIP").Value, "GATE")
                End If
                If rs.Fields.Item("SubnetMask").Value <> "0.0.0.0" Then
                    chkSubnet.Checked = True
                    FillIp(rs.Fields.Item("SubnetMask").Value, "SUBNET")
                End If
            End If

            lblDisplayInfo.Caption = "Displaying: Most Recently Saved Settings"

        Catch ex As Exception
            lblDisplayInfo.Caption = "ERROR Retrieving Settings"
            ' Any failure while reading leaves whatever fields were already filled and reports the
            ' exception in a modal message.
            FormHelper.ModalMsgError(ex)
        Finally
            If rs.State <> 0 Then rs.Close()
            EnableForm(True)
        End Try
    End Sub

    Private Sub cmdGetRecent_Click() Handles cmdGetRecent.Click
        ShowMostRecentConfig()
    End Sub

    Private Function GetSubMaskBitCount() As String 'string representing an 8 bit int
        Dim iCount As Short = 4
        Dim bJustMoreThanZero As Boolean
        Dim iThisVal As Short
        Dim iOctetTotalBitCount As Short

        ' Scans from txtSubIP(4) back toward txtSubIP(1), adding 8 for each zero octet and
        ' stopping at the first octet that is not zero.
        While iCount > 0 And Not bJustMoreThanZero
            iThisVal = CShort(Val(txtSubIP(iCount).Text))
            If iThisVal > 0 Then
                bJustMoreThanZero = True
            Else
                iOctetTotalBitCount = iOctetTotalBitCount + 8
                iCount = iCount - 1
            End If
        End While

        Dim iMaxBinVal As Short = 256
        Dim iDCount As Short
        ' Counts the zero bits in the last nonzero octet. For 192 the test passes against 255,
        ' 254, 252, 248, 240 and 224 and fails at 192, so the count is 6. An all-zero mask gives
        ' 32 from the scan, plus 8 here because the value read is 0, for a total of 40.
        While iThisVal < iMaxBinVal - 2 ^ iDCount
            iDCount = iDCount + 1
        End While

        GetSubMaskBitCount = CStr(iOctetTotalBitCount + iDCount)

    End Function

    ''' <summary>
    ''' Queues the answers for the first LanxV1 setup menu (lock IP, gateway, netmask, password and
    ''' hostname) and sends them. The order of the FillArray calls is the order in which they are
    ''' sent.
    ''' </summary>
    Private Function SaveMenu0() As Boolean

        '' Save to parameter array:
        ClearArrays()
        FillArray("7" & vbCr, "?")
        FillArray("0" & vbCr, ")")

        If optLockIP(0).Value = True Then
            ' For DHCP, the four octet entries are replaced by 0, 0, 5 and 0.
            FillArray("0" & vbCr, ")")
            FillArray("0" & vbCr, ")")
            FillArray("5" & vbCr, ")") 'for dhcp transmit hostname
            FillArray("0" & vbCr, "Set") ' /* assigned random hostname
        Else
            FillArray(txtIP(1).Text & vbCr, ")")
            FillArray(txtIP(2).Text & vbCr, ")")
            FillArray(txtIP(3).Text & vbCr, ")")
            FillArray(txtIP(4).Text & vbCr, "Set")
        End If
        If chkGateway.Checked Then
            FillArray("Y", ")")
            FillArray(txtGIP(1).Text & vbCr, ")")
            FillArray(txtGIP(2).Text & vbCr, ")")
            FillArray(txtGIP(3).Text & vbCr, ")")
            FillArray(txtGIP(4).Text & vbCr, "Netmask")
        Else
            FillArray("N", "Netmask")
        End If
        If chkSubnet.Checked = False Then
            FillArray("0" & vbCr, "password")
        Else
            ' The netmask is sent as the host-bit count from GetSubMaskBitCount, or as 0 when the
            ' subnet box is unchecked.
            FillArray(GetSubMaskBitCount & vbCr, "password")
        End If

        FillArray("Y", "Password")
        ' DHCP adds an "N" answer after the hostname; a static address sends the hostname alone.
        If optLockIP(0).Value = True Then
            'THIS TEST WORKS EVERY TIME
            'PROVIDE BLANK ANSWER TO 'Host name? 
            'Interrupts Assignment of Random Hostname (/)
            'when transmit hostname = yes
            FillArray("fred", "DHCP")
            FillArray("N", "Setup:") 'DHCP set save and quit
        Else 'when name is static, hostname query is suppressed; Set Saves and Quits
            FillArray("fred", "Setup:")
        End If

        If SendCommandArrayToLanxV1Ethernet() = True Then
            SaveMenu0 = True
        Else
            LogThisIDE("Failed to SendCommandArrayToLanxV1Ethernet in SaveMenu0", "", True, "ERROR")
            SaveMenu0 = False
        End If

    End Function

    ''' <summary>
    ''' Queues and sends the second menu: serial settings at 115200, then the remote server IP from
    ''' txtSIP and the port from txtPort. It then sends a fixed save-and-exit message and waits up
    ''' to 70 for a reply containing "Parameters".
    ''' </summary>
    Private Function SaveMenu1() As Boolean

        Try
            ClearArrays()


            FillArray("1" & vbCr, "Baudrate")
            FillArray("115200" & vbCr, "I/F")
            FillArray(vbCr, "Flow")
            FillArray(vbCr, "Port")
            FillArray(vbCr, "ConnectMode")
            FillArray("11" & vbCr, "Send")
            FillArray(vbCr, "Show")
            FillArray(vbCr, "Auto")
            FillArray("Y", "Remote IP")
            FillArray(txtSIP(1).Text & vbCr, ")")
            FillArray(txtSIP(2).Text & vbCr, ")")
            FillArray(txtSIP(3).Text & vbCr, ")")
            FillArray(txtSIP(4).Text & vbCr, "Remote Port")
            FillArray(txtPort.Text & vbCr, "DisConn")
            FillArray("0" & vbCr, "Flush")
            FillArray(vbCr, "DisConn")
            FillArray(vbCr, ":") 'numeric hostname not supported; not activated
            FillArray(vbCr, "Char 1")
            FillArray(vbCr, "Char 2")
            FillArray(vbCr, "Setup:") 'finalize


            If Not SendCommandArrayToLanxV1Ethernet() Then
                Throw New Exception("Failed to SendCommandArrayToLanxV1Ethernet")
            End If

            If Not SendTCPmsg("Z:B27E0000050B500A390D", "%Z", Nothing, 15) Then
                Throw New Exception("Failed to 'Save and Exit'")
            Else
                If Not GoodResponse(Me, "Parameters", 70) Then 'end of save returns full parameter list
                    Throw New Exception("Failed to get GoodResponse")
                Else
                    SaveMenu1 = True
                End If
            End If

        Catch ex As Exception
            LogThisIDE(ex)
            ' Any exception thrown above is logged and the function returns False through DoFail.
            ' The success path leaves at Exit Function with SaveMenu1 set to True.
            GoTo DoFail
        End Try
        Exit Function

DoFail:
        SaveMenu1 = False

    End Function

    Private Function SaveToLanxV1Ethernet() As Boolean
        Try
            ' Because AndAlso is used, SaveMenu1 runs only if SaveMenu0 succeeded; any exception
            ' is logged and the result is False.
            If SaveMenu0() AndAlso SaveMenu1() Then
                Return True
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs after a successful save. It calls FillTableLANMRU, masks the PSK box and the thirteen
    ''' WEP key boxes at indices 0 to 12, and shows the cmdGetRecent button.
    ''' </summary>
    Private Sub DoSuccess()
        FillTableLANMRU()
        Me.txtPSK.PasswordChar = "*"
        For i As Int16 = 0 To 12
            Me.txtWEPKey.Item(i).PasswordChar = "*"
        Next
        Me.cmdGetRecent.Visible = True
        Me.lblStatus.Caption = "Successful save"
        lblDisplayInfo.Text = "Displaying: Current Module Settings"
        Exit Sub

    End Sub

End Class
