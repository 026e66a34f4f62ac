' Saves this form's network settings to the LANMRU table and drives firmware upgrades for two
' kinds of wireless module. SaveConnOneLANMRU builds one column list through
' SqlDb.AddColValForInsertUpdate and then runs a single INSERT or UPDATE. For wireless modules the
' list comes from the aryParam/aryValue pairs; otherwise it comes from the IP text boxes.
' cmdFW_Click either starts DoUpgradeFW or sets DoAbort, which GotAsyncResponse polls. NorviRel
' radios go through JoinAp, a browser upload and an asynchronous handshake, while other modules
' get an FTP command list built by FillFWArray; the shared arrays and SelectedIdx are reset with
' ClearArrays before each list is filled.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers
Partial Friend Class frmNetwModuleConfig
    Inherits VB6Form

    ''' <summary>
    ''' Collects every setting into one field list and one value list for the row keyed by
    ''' _mruRecType. Any exception is only logged, so a failed save gives the user no message.
    ''' </summary>
    Private Sub SaveConnOneLANMRU()
        Try
            'SUBROUTINE ADDED TO SAVE ANY FIELD ON THIS FORM TO THE LANMRU TABLE.
            Dim iMru As Integer
            Dim sHold As String
            Dim SqlInsertFields As String = ""
            Dim sqlInsertValues As String = ""
            ' Single quotes in the record type are doubled before it goes into the SQL literal, so
            ' ab'c becomes ab''c. The UPDATE's WHERE clause escapes the same way, so both
            ' statements address the same row.
            Dim sSQL As String = $"SELECT COUNT(*) FROM LANMRU WHERE RecordType='{Replace(_mruRecType, "'", "''")}'"
            ' A zero count means no row exists yet for this record type. The flag goes to every
            ' AddColValForInsertUpdate call and also decides between INSERT and UPDATE at the end.
            Dim bIsInsert As Boolean = Utility.GetSqlScalar(sSQL) = 0

            If IsWirelessModule Then
                ' Only slots 0 to SelectedIdx - 1, the parameters already filled, are examined. A
                ' parameter that matches no Case adds no column.
                For iMru = 0 To SelectedIdx - 1
                    Select Case aryParam(iMru)
                        Case "EPSW"
                            ' A value of two single quotes marks an empty entry and is stored as
                            ' an empty string. Any other password value goes through encodeString
                            ' first.
                            If (aryValue(iMru) <> "''") Then
                                SqlDb.AddColValForInsertUpdate("RadiusUPW", encodeString(aryValue(iMru)), bIsInsert,
                                                         SqlInsertFields, sqlInsertValues)
                            Else
                                SqlDb.AddColValForInsertUpdate("RadiusUPW", "", bIsInsert, SqlInsertFields, sqlInsertValues)
                            End If

                        Case "EUSN"
                            If aryValue(iMru) = "''" Then
                                SqlDb.AddColValForInsertUpdate("RadiusUname", "", bIsInsert, SqlInsertFields, sqlInsertValues)
                            Else
                                SqlDb.AddColValForInsertUpdate("RadiusUname", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                         sqlInsertValues)
                            End If
                            ' Saving a user name also clears RadiusDomain in the same statement.
                            SqlDb.AddColValForInsertUpdate("RadiusDomain", "", bIsInsert, SqlInsertFields, sqlInsertValues)

                        Case CoPsk
                            sHold = aryValue(iMru)
                            ' Drops the first and last character. For example, a quoted abc of
                            ' five characters gives Mid(...,2,3) = abc, and a bare pair of quotes
                            ' gives "" and takes the empty branch.
                            sHold = Mid$(sHold, 2, Len(sHold) - 2) 'REMOVE QUOTES
                            If sHold = "" Then
                                SqlDb.AddColValForInsertUpdate("PSK", "", bIsInsert, SqlInsertFields, sqlInsertValues)
                            Else
                                ' Escape characters are removed before encoding. The WEP key
                                ' below, by contrast, is encoded exactly as held in aryValue.
                                SqlDb.AddColValForInsertUpdate("PSK", encodeString(RemoveEscapeChars(sHold)), bIsInsert,
                                                         SqlInsertFields, sqlInsertValues)
                            End If

                        Case CoWepKey
                            SqlDb.AddColValForInsertUpdate("WEPkey", encodeString(aryValue(iMru)), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)

                        Case CoWpaType
                            SqlDb.AddColValForInsertUpdate("WPAtype", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)

                        Case CoWepType
                            SqlDb.AddColValForInsertUpdate("WEPtype", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)

                        ' WST0 writes WPAtype and also sets WEPtype to the fixed value 9 in the
                        ' same record.
                        Case "WST0"
                            SqlDb.AddColValForInsertUpdate("WPAtype", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)
                            SqlDb.AddColValForInsertUpdate("WEPtype", "9", bIsInsert, SqlInsertFields, sqlInsertValues)

                        Case "WLSI"
                            If aryValue(iMru) = "''" Then
                                SqlDb.AddColValForInsertUpdate("SSID", "", bIsInsert, SqlInsertFields, sqlInsertValues)
                            Else
                                SqlDb.AddColValForInsertUpdate("SSID", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                         sqlInsertValues)
                            End If

                        Case "HSRV"
                            SqlDb.AddColValForInsertUpdate("ServerIP", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)

                        Case "DIP"
                            SqlDb.AddColValForInsertUpdate("LockIP", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)

                        Case "IPG"
                            SqlDb.AddColValForInsertUpdate("GatewayIP", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)

                        Case "SNET"
                            SqlDb.AddColValForInsertUpdate("SubnetMask", aryValue(iMru), bIsInsert, SqlInsertFields,
                                                     sqlInsertValues)
                    End Select
                Next iMru
            Else
                SqlDb.AddColValForInsertUpdate("ServerIP",
                                         txtSIP(1).Text & "." & txtSIP(2).Text & "." & txtSIP(3).Text & "." &
                                         txtSIP(4).Text & ":" & txtPort.Text, bIsInsert, SqlInsertFields, sqlInsertValues)

                If optLockIP(0).Checked Then
                    txtIP(1).Text = "0"
                    txtIP(2).Text = "0"
                    txtIP(3).Text = "0"
                    txtIP(4).Text = "0"
                End If
                SqlDb.AddColValForInsertUpdate("LockIP",
                                         txtIP(1).Text & "." & txtIP(2).Text & "." & txtIP(3).Text & "." &
                                         txtIP(4).Text, bIsInsert, SqlInsertFields, sqlInsertValues)

                If Not chkGateway.Checked Then
                    txtGIP(1).Text = "0"
                    txtGIP(2).Text = "0"
                    txtGIP(3).Text = "0"
                    txtGIP(4).Text = "0"
                End If

                If Not chkSubnet.Checked Then
                    txtSubIP(1).Text = "0"
                    txtSubIP(2).Text = "0"
                    txtSubIP(3).Text = "0"
                    txtSubIP(4).Text = "0"
                End If
                SqlDb.AddColValForInsertUpdate("GatewayIP",
                                         txtGIP(1).Text & "." & txtGIP(2).Text & "." & txtGIP(3).Text & "." &
                                         txtGIP(4).Text, bIsInsert, SqlInsertFields, sqlInsertValues)
                SqlDb.AddColValForInsertUpdate("SubnetMask",
                                         txtSubIP(1).Text & "." & txtSubIP(2).Text & "." & txtSubIP(3).Text & "." &
                                         txtSubIP(4).Text, bIsInsert, SqlInsertFields, sqlInsertValues)
            End If

            ' The lists built above already match this choice: column names and values for INSERT,
            ' or assignments for UPDATE.
            If bIsInsert Then
                sSQL = $"INSERT INTO LANMRU ({SqlInsertFields}) VALUES({sqlInsertValues})"
            Else
                sSQL = $"UPDATE LANMRU SET {SqlInsertFields} WHERE RecordType = '{Replace(_mruRecType, "'", "''")}'"
            End If

            db.ExecuteSqlNonQuery(sSQL)
        Catch ex As Exception
            ' The caller is not told about the failure; only the log records it.
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the firmware version text parsed from the FwVersion block reply, or "" when the
    ''' reply carries a nonzero error number. When isInit is False, InitNorviRel is called on the
    ''' given form before the request is sent.
    ''' </summary>
    Public Function GetRpFwVersion(ByVal isInit As Boolean, ByRef form As VB6Form) As String
        Dim response As String = ""

        ' RP Not initialized?
        If Not isInit Then
            InitNorviRel(form, False, True)
        End If

        response = SendBlock(form, FwBlock.FwVersion, True)
        If RpResponseErrorNum(response) = 0 Then
            ' The version is read from the reply as an ASCII field.
            Return ParseVal(response, ValType.Ascii, 3, 0)
        End If

        ' On an error response an empty string is returned.
        Return ""
    End Function

    ''' <summary>
    ''' Disables the form for the whole operation. Whichever branch runs, including exceptions, the
    ''' Finally block restores the button caption, disconnects, re-enables the form and resets the
    ''' cursor.
    ''' </summary>
    Private Sub DoUpgradeFW()
        Try
            Dim fwVer As String
            Dim blVer As String

            Call EnableForm(False)
            If ConnectToWirelessRadio(Me) Then
                lblStatus.Caption = "Obtaining FW Information..."
                ' NorviRel radios are upgraded through their own web page via UpdateRpFw. Other
                ' modules get the FTP command list in UpdateConnOneFW.
                If IsNorviRelRadio() Then
                    fwVer = GetRpFwVersion(False, Me)
                    If Not String.IsNullOrEmpty(fwVer) Then

                        LogThisIDE("Current NorviRel FW: " & fwVer, "", True, "INFO")

                        ' Checks whether the WLAN has already been programmed, then disconnects,
                        ' because UpdateRpFw opens its own connection with ConnectToWirelessRadio.
                        Dim WLANisProgrammed = ProgramSuccessTrue(False, False, "")
                        DisconnectFromWireless(Me)
                        If (WLANisProgrammed) Then
                            If FormHelper.ModalYesNo(($"Module's current FW: {fwVer}{Environment.NewLine}{Environment.NewLine}" &
                                           "To update firmware you must possess a copy of the new fw file; " &
                                           "you will initiate the process via a web browser." &
                                           $"{Environment.NewLine}{Environment.NewLine}" &
                                           "Once initiated, the process takes about 6 minutes to complete." &
                                           $"{Environment.NewLine}{Environment.NewLine}" &
                                           "Would you like to begin the WLAN FW update process?")) = DialogResult.Yes Then

                                ' The caption changes to CaptionAbort and only this button is
                                ' re-enabled, so a second click reaches cmdFW_Click and sets
                                ' DoAbort while UpdateRpFw is polling.
                                cmdFW.Caption = CaptionAbort
                                cmdFW.Enabled = True
                                UpdateRpFw()
                            End If
                        Else
                            ' An unprogrammed unit only gets guidance here; no upgrade is
                            ' attempted.
                            FormHelper.ModalMsgInfo(($"Module's current FW: {fwVer}{Environment.NewLine}{Environment.NewLine}" &
                                           "To update the FW you must first program this unit through the " &
                                           "Wireless Network Configuration screen," & Environment.NewLine &
                                           "then return to this window."))
                        End If
                    Else
                        ' An empty version counts as a failure and is reported through the Catch
                        ' block's error dialog.
                        Throw New Exception("Failed to get current RP FW Version.")
                    End If
                Else
                    Cursor = Cursors.WaitCursor
                    fwVer = GetConnOneFwVersion()
                    blVer = GetConnOneBootloaderVersion()
                    Cursor = Cursors.Default

                    LogThisIDE("Current FW: " & fwVer & " / " & blVer, "", True, "ERROR")

                    If "" = fwVer Then
                        Throw New Exception("Failed to retrieve module's firmware version.")
                    End If

                    ' The leading characters from Left6 are compared as text, not numbers. For
                    ' bootloader 09b, "09" >= "08" is true and the remote update is offered; for
                    ' 07x only the versions are shown.
                    If (Left6(blVer, 2) >= "08") Then
                        Dim fwString = $"Module's current FW: {fwVer}{Environment.NewLine}Bootloader: {blVer}{Environment.NewLine}" &
                           $"{Environment.NewLine}To remotely update firmware a module must be capable of " &
                           $"accessing the internet via your network.{Environment.NewLine}" &
                           $"The update process may take several minutes to complete.{Environment.NewLine}" &
                           $"{Environment.NewLine}Would you like to update this module's firmware now?"

                        If ((FormHelper.ModalYesNo(fwString)) = Windows.Forms.DialogResult.Yes) Then
                            UpdateConnOneFW()
                        End If

                    Else
                        FormHelper.ModalMsgInfo("Module's current FW: " & fwVer &
                                 vbCrLf & "Bootloader: " & blVer)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every failure above ends here with an error dialog, before the cleanup in Finally.
            FormHelper.ModalMsgError(ex)
        Finally
            cmdFW.Caption = CaptionDefault
            DisconnectFromWireless(Me)
            EnableForm(True)
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdFW_Click() Handles cmdFW.Click
        ' The same button starts an upgrade or, while it reads CaptionAbort, only raises DoAbort.
        ' That click is handled during the DoEvents6 call in GotAsyncResponse's loop.
        If cmdFW.Caption = CaptionAbort Then
            DoAbort = True
        Else
            Call DoUpgradeFW()
        End If
    End Sub

    '---------------------------------------------------------------------
    '   Parameters
    '
    '   Returns:    Boot loader version (ie 09b)
    '               "" if there was a problem
    '---------------------------------------------------------------------
    Function GetConnOneBootloaderVersion() As String
        Dim ret As Short
        Dim cmdString As String
        Dim myTerm As String

        ' The result defaults to "", so a failed send or a rejected response returns an empty
        ' string.
        GetConnOneBootloaderVersion = ""

        ' The arrays are cleared first, so RP3 is the only command in the list.
        ClearArrays()
        ' SEND THE FW VER REQUEST COMMAND RP3 
        ' ( 3-letter command )
        ret = SelectedIdx
        FillArray("RP3", "")

        ' ret holds the slot index taken before FillArray, so the same slot selects both the
        ' command to assemble and its wait time below.
        cmdString = AssembleWirelessCommand(ret, False)
        myTerm = "%Z"

        If SendTCPmsg(cmdString, myTerm, Nothing, 15) Then
            ' Waits for I/OK for the slot's aryWaitFor value plus 5. The version text is then
            ' taken from the form's Tag through FormatTag.
            If GoodResponse(Me, "I/OK", aryWaitFor(ret) + 5) Then
                GetConnOneBootloaderVersion = FormatTag(CStr(MyBase.Tag))
            End If
        End If

    End Function

    '---------------------------------------------------------------------
    '   Parameters
    '
    '   Returns:    Firmware version
    '               "" if there was a problem
    '---------------------------------------------------------------------
    Function GetConnOneFwVersion() As String
        Dim ret As Short
        Dim cmdString As String
        Dim myTerm As String

        GetConnOneFwVersion = ""

        ' Same sequence as the bootloader query but with RP1. Both queries reuse the shared arrays
        ' and MyBase.Tag, and each clears the arrays before filling them.
        ClearArrays()
        ' SEND THE FW VER REQUEST COMMAND RP1 
        ' ( 3-letter command )
        ret = SelectedIdx
        FillArray("RP1", "")

        cmdString = AssembleWirelessCommand(ret, False)
        myTerm = "%Z"

        If SendTCPmsg(cmdString, myTerm, Nothing, 15) Then
            If GoodResponse(Me, "I/OK", aryWaitFor(ret) + 5) Then
                GetConnOneFwVersion = FormatTag(CStr(MyBase.Tag))
            End If
        End If

    End Function

    ''' <summary>
    ''' Places one firmware command at slot SelectedIdx, sets its minimum reply length and both wait
    ''' values, then advances SelectedIdx. Calls therefore follow ClearArrays and are made in send
    ''' order.
    ''' </summary>
    Sub FillFWArray(ByVal param As String, Optional ByVal val As String = "")

        Dim iResp As String = ""
        Dim ibaseMinChars As Short = 11

        aryParam(SelectedIdx) = param
        aryValue(SelectedIdx) = val
        ' The minimum length is 11 plus the parameter and value lengths, plus 1 when a value
        ' exists. For example, UEN with value 1 gives 11 + 1 + 3 + 1 = 16.
        If val <> "" Then ibaseMinChars = ibaseMinChars + 1
        ' ALLOW FOR " + : + NULL + VAL 

        aryMinChars(SelectedIdx) = CStr(ibaseMinChars + Len6(param) + Len6(val))
        '**************************************************************************
        '*   ADDED FOR A WORKAROUND THAT SHOULD REMAIN IN PLACE HERE
        '*************************************************************************
        iResp = CStr(Len6(val)) & "0"
        ' The response wait is the value length with a zero appended, which is ten times the
        ' length, capped at 255. A 30-character value gives 300, which is cut to 255.
        If Conversion.Val(iResp) > 255 Then iResp = "255"
        If param = "" Then
            ' So the Total Response will not include the command
            iResp = "50" ' SEND THINKS PLAIN LINE FEED OKAY RESPONSE WILL BE greater than 11
            ' An empty command gets a fixed wait of 50 and five more characters of minimum reply
            ' length.
            aryMinChars(SelectedIdx) = CStr(CShort(aryMinChars(SelectedIdx)) + 5)
        ElseIf param = "RFU" Then
            ' Last in list...
            iResp = "255"
        End If
        ' Any wait still below 10 is raised to 10. For example, an empty value gives "00", which
        ' becomes 10.
        If Conversion.Val(iResp) < 10 Then iResp = "10"
        aryWaitFor(SelectedIdx) = iResp
        ' Every command waits 15 after sending, except RFU, the last entry, which gets 255.
        aryWaitAfter(SelectedIdx) = "15"
        If param = "RFU" Then
            ' Last in list...
            aryWaitAfter(SelectedIdx) = "255"
        End If
        ' END ADDED FOR WORKAROUND
        '*************************************************************************************
        SelectedIdx += 1
    End Sub

    ''' <summary>
    ''' Returns True only when the security block, the scan and the join all succeed. It returns
    ''' False without sending anything when ProgramSuccessTrue is False, and any failure shows an
    ''' error dialog and also yields False.
    ''' </summary>
    Private Function JoinAp() As Boolean
        Try
            If (ProgramSuccessTrue(False, True, "")) Then
                Dim response = GetBlock(Me, FwBlock.PicJoin)

                If RpResponseErrorNum(response) = 0 Then
                    SendStatus("Set security mode...")
                    ' The PicJoin reply decides which security block to send. When
                    ' GetSecurityBlock returns PicJoin itself, no extra block is sent.
                    Dim sec = GetSecurityBlock(response)
                    If sec <> FwBlock.PicJoin Then
                        response = SendBlock(Me, sec, True)
                        If RpResponseErrorNum(response) <> 0 Then
                            Throw New Exception("Failed to set security block# " & sec)
                        End If
                    End If
                Else
                    Throw New Exception("Unable to determine security type")
                End If

                SendStatus("Scan Access Points...")
                response = SendScanBlock(Me)
                If RpResponseErrorNum(response) = 0 Then
                    SendStatus("Join Access Point...")
                    response = SendBlock(Me, FwBlock.Join, True)
                    If RpResponseErrorNum(response) = 0 Then
                        ' GOOD TO GO!
                        JoinAp = True
                    Else
                        Throw New Exception("Join failure.")
                    End If

                Else
                    Throw New Exception("AP scan failed.")
                End If
            End If

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Function

    ''' <summary>
    ''' After showing instructions, reconnects, joins the access point, reads the radio's IP and
    ''' opens the browser at it. It then waits for FWUPREQ, answers with FwUpOk, waits for
    ''' FWUPSUCCESS and reboots the radio. outtxt collects the one closing message; it stays empty
    ''' when the connection, InitNorviRel or JoinAp fails, so those paths add nothing here.
    ''' </summary>
    Private Sub UpdateRpFw()
        Dim response As String
        Dim outtxt As String
        Try
            Dim browser As String = GetBrowserPathFile()
            outtxt = ""

            If browser <> "" Then
                MessageBox.Show("Lockview will launch a Web Browser which " & vbCrLf &
                "  will display a Configuration Page." & vbCrLf & vbCrLf &
                "DO NOT DO ANYTHING WITH THE WEB PAGE OTHER THAN" & vbCrLf &
                "  WHAT IS DESCRIBED BELOW-" & vbCrLf &
                "IF YOU IGNORE THIS WARNING IT MAY BE NECESSARY TO" & vbCrLf &
                "  RETURN YOUR LOCK FOR FACTORY SERVICE!" & vbCrLf & vbCrLf &
                "You will:" & vbCrLf &
                "  - Locate FW Update Administration in the web page" & vbCrLf &
                "  - Use the page's file browser to select the new FW file" & vbCrLf &
                "  - Click 'Upload' and WAIT... for about one minute." & vbCrLf & vbCrLf &
                "*NOTE:" & vbCrLf &
                "A pop-up will appear in the browser claiming the upgrade is 'complete'... " & vbCrLf &
                "  IT IS NOT! After the 'Complete' message, close the browser and" & vbCrLf &
                "  wait for Lockview to automatically perform a reboot.",
                "NorviRel FW Update Process")

                If ConnectToWirelessRadio(Me) Then
                    ' AndAlso keeps JoinAp from running when initialisation fails.
                    If InitNorviRel(Me, False, True) AndAlso JoinAp() Then
                        ' GET THE RADIO'S assigned IP ADDR
                        response = SendBlock(Me, FwBlock.IpConf, True)

                        Dim ipaddr As String = ""

                        If RpResponseErrorNum(response) = 0 Then
                            ' The IpConf reply is parsed as an IP field, and the result is the
                            ' browser's only argument.
                            ipaddr = ParseVal(response, ValType.Ip, 9, 4)
                        Else
                            Throw New Exception("Failed to obtain device IP")
                        End If

                        LogThisIDE("Launch browser to IP " & ipaddr & ", await `FWUPREQ`", "", True, "ERROR")

                        ' Launch the BROWSER...
                        Process.Start(browser, ipaddr)

                        ' Wait for RP to request confirmation:
                        If GotAsyncResponse("FWUPREQ", "Await action by " & ipaddr & "...") Then
                            SendStatus("Await FW Upload Success Notice...")
                            response = SendBlock(Me, FwBlock.FwUpOk, False)
                            If RpResponseErrorNum(response) = 0 Then
                                ' Expect upgrade to succeed...
                                LogThisIDE("Sent `FWUPOK`, await `FWUPSUCCESS`", "", True, "ERROR")

                                If GotAsyncResponse("FWUPSUCCESS", "Await SUCCESS response...") Then
                                    LogThisIDE("Received `FWUPSUCCESS`", "", True, "ERROR")
                                    ' If VS is NOT attached, reset the button.
                                    If Not Debugger.IsAttached Then
                                        ' Outside a debugger the button is disabled and reset
                                        ' before the reboot, so no abort can be raised from it.
                                        ' Under a debugger it keeps the abort caption until
                                        ' DoUpgradeFW's Finally block.
                                        cmdFW.Enabled = False
                                        cmdFW.Caption = CaptionDefault
                                    End If

                                    DisconnectFromWireless(Me)

                                    Threading.Thread.Sleep(1000)
                                    If RpReboot(Me) Then
                                        LogThisIDE("RpReboot complete.", "", True, "ERROR")

                                        outtxt = "The update has finished. You may wish to test the WLAN to verify."  '' message to user after successful execution
                                    Else
                                        LogThisIDE("RpReboot incomplete.", "", True, "ERROR")

                                        outtxt = "The update may be incomplete; " &
                                                 "if WLAN is inoperative try More Windows code 'RPREBOOT'."  '' message to user if reboot failed
                                    End If

                                Else
                                    ' User has aborted upgrade...
                                    LogThisIDE("Aborted while awaiting `FWUPSUCCESS`", "", True, "ERROR")

                                    outtxt = "FW upgrade was aborted!"
                                End If
                            Else
                                outtxt = "Error: " & CStr(RpResponseErrorNum(response)) &
                                         " attempting to approve the FW Upgrade."
                            End If
                        Else
                            ' User has chosen not upgrade as requested by RP...
                            LogThisIDE("Aborted awaiting `FWUPREQ`", "", True, "ERROR")

                            outtxt = "Operator has aborted the FW upgrade process."
                        End If
                    End If
                End If
            Else

                ' No connection has been made on this path, yet Finally still disconnects.
                outtxt = "Failed to locate a suitable browser; FW upgrade requires either Chrome or Firefox be installed."  ''message if we do not have a suitable browser

            End If

            ' Each completed or aborted wait sets outtxt, so the user sees exactly one summary.
            If outtxt <> "" Then
                FormHelper.ModalMsgInfo(outtxt)
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            ' Disconnects on every exit from this method. DoUpgradeFW's Finally block disconnects
            ' again afterwards.
            DisconnectFromWireless(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Polls the radio until GoodResponse accepts the expected text or DoAbort is set. DoAbort is
    ''' cleared on entry so an earlier abort cannot end this wait. There is no time limit, and the
    ''' function name itself holds the result, which stays False on abort.
    ''' </summary>
    Private Function GotAsyncResponse(response As String, Optional ByVal status As String = "") As Boolean
        Cursor = Cursors.WaitCursor
        DoAbort = False

        If status <> "" Then SendStatus(status)

        Do While (Not GotAsyncResponse And Not DoAbort)
            ' The send result is ignored; only GoodResponse decides whether the loop ends.
            SendTCPmsg("Z:037E00080A000000", "%Z", Nothing, 15)
            If GoodResponse(Me, response, 30) Then GotAsyncResponse = True
            ' DoEvents6 lets clicks, including the abort button, run while the loop is polling.
            DoEvents6()
        Loop

        Cursor = Cursors.Default
    End Function

    ''' <summary>
    ''' Builds and sends the FTP update command list only after the user clicks OK. Cancel leaves
    ''' the arrays and the module untouched.
    ''' </summary>
    Private Sub UpdateConnOneFW()
        Dim aryVals(-1) As String

        If MsgBox6("The update may take several minutes." & vbCrLf & vbCrLf &
                   "DO NOTHING TO THE LOCK until you are " &
                   "informed that the update process is complete!" & vbCrLf &
                   "Interrupting an upgrade in progress may result in a non-functional WLAN module!" & vbCrLf & vbCrLf &
                   "Click 'OK' to begin the update.", vbOKCancel Or vbCritical Or vbQuestion, "ATTENTION") = vbOK Then
            ' The wait cursor is reset later by DoUpgradeFW's Finally block.
            Cursor = Cursors.WaitCursor

            ClearArrays()
            ' The indexes used below need at least four entries in aryVals: server, user, password
            ' and the UEN value.
            GetFwFtpVals(aryVals)

            ' The server value is wrapped in double quotes, so host becomes "host". The two extra
            ' characters raise its minimum length and its wait.
            FillFWArray("USRV", """" & aryVals(0) & """")

            ' A blank user name falls back to anonymous with the two-single-quote empty marker as
            ' password. In that case aryVals(2) is not used.
            If Trim$(aryVals(1)) = "" Then
                'WINSOCK UPDATE IS ONLY ABLE TO USE ANONYMOUS AS THE USER
                FillFWArray("UUSR", "anonymous")
                FillFWArray("UPWD", "''")
            Else
                FillFWArray("UUSR", aryVals(1))
                FillFWArray("UPWD", aryVals(2))
            End If
            FillFWArray("UEN", aryVals(3))
            ' RFU goes last because FillFWArray gives it the longest waits. The list is sent only
            ' once RFU has been added.
            FillFWArray("RFU", "")
            SendFWCommandArrayToWireless()

        End If

    End Sub

End Class
