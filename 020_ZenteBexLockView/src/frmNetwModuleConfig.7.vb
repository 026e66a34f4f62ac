' Reads a wireless LAN module's settings from a lock and fills the form, and uploads queued
' settings to an older Ethernet module. Two read paths exist. ShowNorviRelSettings reads firmware
' blocks with GetBlock and throws on the first failure. ShowWirelessSettings sends one command at
' a time (FillArray, AssembleWirelessCommand, SendTCPmsg, GoodResponse) and takes each reply from
' MyBase.Tag; it collects failures in a message instead of stopping. Both paths share the
' optSecuritytype indexes (0 none, 1–2 WEP, 3–4 PSK, 5 and up EAP) and the progress bar sequence
' InitPBar, SetPBar, ClosePBar. A key masked with "*" is replaced from the LANMRU table row keyed
' by _mruRecType.
Imports System.Threading
Imports ZenteBex.VB6Winsock
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.Extensions.PrimitiveExtensions
Imports Convert = ZenteBex.LockView.Convert

Partial Friend Class frmNetwModuleConfig
    Inherits VB6Form

#Region "Norvirel Procedures"

    ''' <summary>
    ''' Maps the Join block's fourth parameter to a security option and reads the matching key or
    ''' EAP settings. Any failed read throws to ShowNorviRelSettings, which shows the message.
    ''' </summary>
    Private Sub ShowRpSecurity()

        'ShowNorviRelSecurity
        'Purpose: Reads the RRP security block to populate the UI

        Dim resp As String
        Dim param3 As String

        ' The Join block is read first, and its error number decides whether any other security
        ' block is read; its fourth parameter carries the mode code.
        resp = GetBlock(Me, FwBlock.Join)
        SetPBar(-91)
        SendStatus("Get security mode...")

        If RpResponseErrorNum(resp) = 0 Then
            param3 = GetCmdBlockParam(resp, 4)
            SetPBar(-91)

            ' A mode code not listed here leaves every security option as it was and raises
            ' nothing, so the caller still reports success.
            Select Case param3
                Case "0"
                    optSecuritytype(0).Value = True
                Case "1"
                    optSecuritytype(3).Value = True

                    ' The PSK comes from a separate block, so a good Join read can still fail here
                    ' and abort the whole display.
                    resp = getblock(me, modNorviRel.FwBlock.Psk)
                    if rpresponseerrornum(resp) = 0
                        txtPSK.Text = getpskfromcmd(resp)
                    else
                        Throw New Exception("Missing WPA PSK")
                    end if
                Case "2"
                    optSecuritytype(4).Value = True

                    resp = getblock(me, modnorvirel.Fwblock.Psk)
                    if rpresponseerrornum(resp) = 0 then
                      txtpsk.Text = getpskfromcmd(resp)
                    else
                        Throw New Exception("Missing WPA2 PSK")
                    end if
                Case "3"
                    resp = GetBlock(Me, FwBlock.WepKey)
                    If RpResponseErrorNum(resp) = 0 Then
                        resp = GetCmdBlockParam(resp, 2)

                        ' The key arrives as 10 or 26 characters, and FillWEPkey splits it into 5
                        ' or 13 two-character boxes. Any other length throws, which aborts the
                        ' whole read in ShowNorviRelSettings's Catch.
                        If Len(resp) = 10 Then
                            optSecuritytype(1).Value = True
                        ElseIf Len(resp) = 26 Then
                            optSecuritytype(2).Value = True
                        Else
                            Throw New Exception("Invalid WEP Key: " & resp)
                        End If

                        FillWEPkey(resp)
                    Else
                        Throw New Exception("Missing WEP Key")
                    End If

                Case "4", "5"    '"WPA-EAP", "WPA2-EAP"
                    Dim q As Integer

                    ' OrElse stops at the first match, so the AllInOne and FastPac blocks are read
                    ' only when the earlier ones do not match. Base 5 is used when a certificate
                    ' marker is found, otherwise 9. Example: code "5" with no marker gives 9 + 1 =
                    ' 10.
                    If GetBlock(Me, FwBlock.RootCa) = "Present" _
                    OrElse GetBlock(Me, FwBlock.AllInOne) = "AllinOne" _
                    OrElse GetBlock(Me, FwBlock.FastPac) = "FAST" Then
                        q = 5
                    Else
                        q = 9
                    End If

                    If param3 = "5" Then
                        q = q + 1
                    End If
                    optSecuritytype(q).Value = True

                    ' The EAP option is set before the EAP block is read, so a failure there still
                    ' leaves that option selected.
                    ShowEnterpriseSettings()

            End Select
        Else
            Throw New Exception("Failed to determine security mode")
        End If
    End Sub

    Private Sub ShowEnterpriseSettings()
        Dim resp As String

        ' Parameters 1, 3 and 4 of the EAP block hold the EAP type, the RADIUS user name and the
        ' password.
        resp = getblock(me, modnorvirel.FwBlock.Eap)

        If RpResponseErrorNum(resp) = 0 Then
            showeap(getcmdblockparam(resp, 1))
            txtRadiusUname.Text = getcmdblockparam(resp, 3)
            txtRadiusUPW.Text = getcmdblockparam(resp, 4)
        Else
            Throw New Exception("Failed to obtain EAP parameters")
        End If

        ' Certificates are read only when the EAP block succeeds, because the Else branch throws
        ' before this point.
        showrpmodulecerts()
    End Sub

    ''' <summary>
    ''' The raw string is stored in EapText even when it matches no case; in that case the radio
    ''' buttons keep their previous state.
    ''' </summary>
    Private Sub ShowEap(ByVal str As String)
        EapText = str

        Select Case str
            Case "TLS"
                optEAPType_00.Checked = True
            Case "TTLS"
                optEAPType_01.Checked = True
            Case "PEAP"
                optEAPType_02.Checked = True
            Case "FAST"
                optEAPType_03.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the LanIsProgrammed block reads TRUE, compared upper-cased through
    ''' UCase6. With mustTalk the lock is first set to talk, and Narc or multi-servo locks also need
    ''' the login message. The Finally block sends M0 whenever mustTalk is set, whether the method
    ''' returns, fails or throws.
    ''' </summary>
    Private Function ProgramSuccessTrue(Optional ByVal mustTalk As Boolean = False, Optional ByVal announceFail As Boolean = True, Optional ByVal lsn As String = "") As Boolean
        Dim bResult As Boolean
        Dim pgm As String = "Undetermined"
        Dim bContinue As Boolean

        Try
            'If we must talk then do it
            If mustTalk Then
                If ModTCP.SetLockToTalk(lsn) Then
                    If IsNarc(lsn) OrElse IsMultiServo(lsn) Then
                        If ModTCP.SendTCPmsg("ZM:LOGIN", "ZM", Nothing, 15) Then bContinue = True
                    Else
                        bContinue = True
                    End If
                End If
            Else
                bContinue = True
            End If

            If bContinue Then
                ' pgm stays "Undetermined" when talking failed, and that text is what the failure
                ' log below records.
                pgm = UCase6(GetBlock(Me, FwBlock.LanIsProgrammed))
                If pgm = "TRUE" Then bResult = True
                'If the caller wants a message then show one
                If announceFail And Not bResult Then
                    FormHelper.ModalMsgError("This WLAN radio has not been programmed " & vbCrLf & _
                                "and does not possess valid connection data.")
                End If
            Else
                'If the caller wants a message then show one
                If announceFail Then
                    FormHelper.ModalMsgError("Unable to set lock to 'talk'.")
                End If
            End If

            If Not bResult Then LogThisIDE("ProgramSuccessTrue = FALSE: Response: " & pgm, "", True, "ERROR")

            Return bResult

        Catch ex As Exception

            ' An exception is logged without any message box and ends at the Return False below.
            LogThisIDE(ex)

        Finally
            If mustTalk Then
                SendModeRequest("M0", lsn, 5, False)
            End If
        End Try

        ' Reached only after the Catch, because every path through the Try returns.
        Return False
    End Function

    Private Sub ShowNorviRelSettings()
        'ShowNorviRelSettings
        'Purpose: Reads and displays settings for the Norvirel lan module.

        Try

            'If program success
            If ProgramSuccessTrue() Then

                ResetForm()

                ' Each Show call below and the final SetPBar step the bar. A throw from any of
                ' them goes to the Catch and leaves the fields read so far on the form.
                InitPBar(6, "")

                'Get current LAN module settings

                ShowRpIp()              'UI: IP Address and Mode
                showrpband()

                ShowRpSsid()            'UI: SSID
                ShowRpsIp()

                ' Security is read last, so the IP, band and SSID fields are already filled when a
                ' missing key aborts the display.
                showrpsecurity()

                SetPBar(-91)
                lblDisplayInfo.Text = "Displaying: Current Module Settings"
                lblWarnKey.Visible = True
                lblWarnKeys.Visible = True
                lblStatus.Text = "Ready"
                ClosePBar()
            End If

        Catch ex As Exception
            lblDisplayInfo.Text = "Error Retrieving WLAN Settings"
            lblStatus.Text = "Error"

            ' The Finally closes the progress bar on this error path too.
            FormHelper.ModalMsgError(ex)
        Finally
            ClosePBar()
        End Try
    End Sub
    Private Sub ShowWirelessSettings()
        Dim rptr As Short
        Dim resp As String
        Dim tmpOut As String
        Dim secValIdx As Short
        Dim result As String = ""

        Try

            'Reset should only occur when displaying a settings status and not add/delete/modify
            '  status and selections
            ClearArrays()
            ' Arrays are cleared before any FillArray so that SelectedIdx starts fresh for this
            ' read.
            ResetForm()

            'Operations frmWirelessConfig needs to go through
            InitPBar(8, "")

            'Display current settings
            lblStatus.Caption = "Retrieving module settings..."

            'Get Lock IP
            rptr = SelectedIdx
            ' rptr captures SelectedIdx before FillArray, and that same index is used to assemble
            ' the command, take its wait time and store its reply.
            FillArray("DIP", "")

            SetPBar(-91)
            DoEvents6()

            resp = AssembleWirelessCommand(rptr, True)

            ' A failed send or a bad reply only appends to result, so the later reads still run
            ' and every failure is reported together at the end.
            If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                    tmpOut = FormatTag(MyBase.Tag)
                    aryResponse(rptr) = tmpOut

                    If InStr(1, tmpOut, "0.0.0.0") > 0 Then
                        optLockIP(0).Value = True
                    ElseIf InStr(6, tmpOut, ".") > 0 Then         'Actual lock IP address
                        optLockIP(1).Value = True
                        FillIp(tmpOut, "Lock")
                    End If
                Else
                    result &= vbCrLf & "Failed at command " & aryParam(rptr)
                End If
            Else
                result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
            End If


            'Get Gateway IP
            rptr = SelectedIdx
            FillArray("IPG", "")
            SetPBar(-91)
            resp = AssembleWirelessCommand(rptr, True)

            If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                    tmpOut = FormatTag(MyBase.Tag)
                    aryResponse(rptr) = tmpOut
                    If InStr(1, tmpOut, "0.0.0.0") > 0 Then
                        chkGateway.Checked = False
                    ElseIf InStr(6, tmpOut, ".") > 0 Then
                        chkGateway.Checked = True
                        FillIp(tmpOut, "Gate")
                    End If
                Else
                    result &= vbCrLf & "Failed at command " & aryParam(rptr)
                End If
            Else
                result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
            End If

            'Get Subnet
            rptr = SelectedIdx
            FillArray("SNET", "")
            SetPBar(-91)
            resp = AssembleWirelessCommand(rptr, True)


            If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                    tmpOut = FormatTag(MyBase.Tag)
                    aryResponse(rptr) = tmpOut
                    If InStr(1, tmpOut, "0.0.0.0") > 0 Then
                        chkSubnet.Checked = False
                    ElseIf InStr(6, tmpOut, ".") > 0 Then
                        chkSubnet.Checked = True
                    End If
                    ' Unlike the lock and gateway reads, the subnet boxes are filled from the
                    ' reply whichever branch matched.
                    FillIp(tmpOut, "Subnet")
                Else
                    result &= vbCrLf & "Failed at command " & aryParam(rptr)
                End If
            Else
                result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
            End If

            'Get SSID
            rptr = SelectedIdx
            FillArray("WLSI", "")
            SetPBar(-91)
            resp = AssembleWirelessCommand(rptr, True)

            If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                    tmpOut = FormatTag(MyBase.Tag)
                    aryResponse(rptr) = tmpOut
                    txtSSID.Text = tmpOut
                Else
                    result &= vbCrLf & "Failed at command " & aryParam(rptr)
                End If
            Else
                result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
            End If

            'Get Host Server
            rptr = SelectedIdx
            FillArray("HSRV", "")
            SetPBar(-91)
            resp = AssembleWirelessCommand(rptr, True)

            If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                    tmpOut = FormatTag(MyBase.Tag)
                    aryResponse(rptr) = tmpOut
                    FillIp(tmpOut, "Serv")
                Else
                    result &= vbCrLf & "Failed at command " & aryParam(rptr)
                End If
            Else
                result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
            End If

            'Get Wireless Security
            rptr = SelectedIdx
            FillArray("WST0", "")
            SetPBar(-91)
            resp = AssembleWirelessCommand(rptr, True)
            If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                    tmpOut = FormatTag(MyBase.Tag)
                    aryResponse(rptr) = tmpOut
                    ' CShort throws on a non-numeric reply, which jumps to the Catch and drops any
                    ' failures already gathered in result.
                    secValIdx = GetOptSecIdxFromWSTval(CShort(tmpOut))
                    optSecuritytype(secValIdx).Value = True
                    'get associated key, even though that key may not be valid for the auth mode
                    'If lock wep is enabled, get the wep key
                    If secValIdx = 1 Or secValIdx = 2 Then

                        rptr = SelectedIdx
                        FillArray(CoWepKey, "")
                        SetPBar(-91)
                        resp = AssembleWirelessCommand(rptr, True)
                        If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                            If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                                tmpOut = FormatTag(MyBase.Tag)
                                aryResponse(rptr) = tmpOut

                                FillWEPkey(tmpOut)

                            Else
                                result &= vbCrLf & "Failed at command " & aryParam(rptr)
                            End If
                        Else
                            result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
                        End If

                    ElseIf secValIdx = 3 Or secValIdx = 4 Then

                        rptr = SelectedIdx
                        FillArray(CoPsk, "")
                        SetPBar(-91)
                        resp = AssembleWirelessCommand(rptr, True)
                        If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                            If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                                tmpOut = FormatTag(MyBase.Tag)
                                aryResponse(rptr) = tmpOut

                                ' A "*" in the reply marks a masked key, so the last used PSK is
                                ' taken from LANMRU instead.
                                If InStr(1, tmpOut, "*") > 0 Then

                                    tmpOut = GetLanMruPsk(_mruRecType)
                                End If
                                txtPSK.Text = tmpOut
                            Else
                                result &= vbCrLf & "Failed at command " & aryParam(rptr)
                            End If
                        Else
                            result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
                        End If


                    ElseIf secValIdx > 4 Then

                        'EAP mode is selected: get
                        'Radius Username
                        'Radius Password

                        _radiusCa = ""
                        ' Certificate fields are cleared so that ShowModuleCerts does not show
                        ' values from an earlier read.
                        _clientCa = ""
                        _clientPrivKey = ""

                        rptr = SelectedIdx
                        FillArray("EUSN", "")
                        SetPBar(-91)
                        resp = AssembleWirelessCommand(rptr, True)
                        If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                            If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                                tmpOut = FormatTag(MyBase.Tag)
                                aryResponse(rptr) = tmpOut

                                txtRadiusUname.Text = tmpOut
                            Else
                                result &= vbCrLf & "Failed at command " & aryParam(rptr)
                            End If
                        Else
                            result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
                        End If

                        rptr = SelectedIdx
                        FillArray("EPSW", "")
                        SetPBar(-91)
                        resp = AssembleWirelessCommand(rptr, True)
                        If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                            If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                                tmpOut = FormatTag(MyBase.Tag)
                                aryResponse(rptr) = tmpOut
                                txtRadiusUPW.Text = tmpOut
                            Else
                                result &= vbCrLf & "Failed at command " & aryParam(rptr)
                            End If
                        Else
                            result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
                        End If

                        ShowModuleCerts()

                    End If


                Else
                    ' When the security command fails, a "(053)" code in the reply switches to the
                    ' older parameter set. ShowOldSecParams appends its own failures to result
                    ' ByRef.
                    tmpOut = FormatTag(MyBase.Tag)
                    If InStr(1, tmpOut, "(053)") > 0 Then 'really old firmware -- pre-1.36 -- 
                        ShowOldSecParams(result)
                    Else
                        result &= vbCrLf & "Failed at command " & aryParam(rptr)
                    End If
                End If
            Else
                result &= vbCrLf & "Failed to SEND command " & aryParam(rptr)
            End If

            ' On any failure the message is shown, but the fields that were read stay on the form.
            If result <> "" Then
                FormHelper.ModalMsgError(result)
                lblDisplayInfo.Caption = "Error Retrieving Module Settings"
            Else
                lblDisplayInfo.Caption = "Displaying: Current Module Settings"
                lblWarnKey.Visible = True
                lblWarnKeys.Visible = True
            End If

            lblStatus.Caption = "Ready"
        Catch ex As Exception

            FormHelper.ModalMsgError(ex)
            lblStatus.Caption = "Error"
        Finally
            ClosePBar()
        End Try
    End Sub


    Private Function GetLanMruPsk(type As String) As String
        ' Single quotes are doubled to keep the record type inside the SQL literal. Only the first
        ' row's psk is decoded, and an empty string comes back when no row matches.
        Using r = db.ExecuteQuery("SELECT psk FROM LANMRU WHERE RecordType='" & Replace(type, "'", "''") & "'")
            If Not r.EOF Then Return decodeString(r.Fields("psk").Value)
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Reads the WEP type first, then the WPA type when authentication is open, then one key.
    ''' Failures are appended to msg and do not throw.
    ''' </summary>
    Private Sub ShowOldSecParams(ByRef msg As String)
        'ShowOldSecParams
        'Purpose: procedures for older Lanx modules, circa firmware 1.36 and earlier
        Dim rptr As Short
        Dim resp As String
        Dim tmpOut As String

        rptr = SelectedIdx
        tmpOut = ""
        FillArray(CoWepType, "NA")
        SetPBar(-91)
        resp = AssembleWirelessCommand(rptr, True)
        If SendTCPmsg(resp, "%Z", Nothing, 15) Then
            If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                tmpOut = FormatTag(MyBase.Tag)
                aryResponse(rptr) = tmpOut
                ' "0" leads to the WPA type read, "1" selects option 1, and any other value,
                ' unexpected ones included, selects option 2.
                If tmpOut = "0" Then       '0=Open Authentication
                    rptr = SelectedIdx
                    FillArray(CoWpaType, "NA")
                    SetPBar(-91)
                    resp = AssembleWirelessCommand(rptr, True)

                    If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                        If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then

                            tmpOut = FormatTag(MyBase.Tag)
                            aryResponse(rptr) = tmpOut
                            ' Any WPA type other than "0" selects option 4.
                            If tmpOut = "0" Then '0=WPA
                                optSecuritytype(3).Value = True
                            Else
                                optSecuritytype(4).Value = True     '2=WPA2
                            End If
                        Else
                            msg &= vbCrLf & "Failed at command " & aryParam(rptr)
                        End If
                    Else
                        msg &= vbCrLf & "Failed to complete command " & aryParam(rptr)
                    End If

                ElseIf tmpOut = "1" Then   '1=WEP 104-bit
                    optSecuritytype(1).Value = True
                Else       '2=WEP 230-bit
                    optSecuritytype(2).Value = True
                End If
            Else
                msg &= vbCrLf & "Failed at command " & aryParam(rptr)
            End If
        Else
            msg &= vbCrLf & "Failed at command " & aryParam(rptr)
        End If

        rptr = SelectedIdx
        ' The key command is chosen from the current option state. If the type reads above failed,
        ' that is whatever was set before this call.
        If optSecuritytype(3).Value Or optSecuritytype(4).Value Then
            FillArray(CoPsk, "NA")
        Else
            FillArray(CoWepKey, "NA")
        End If
        SetPBar(-91)
        resp = AssembleWirelessCommand(rptr, True)

        If SendTCPmsg(resp, "%Z", Nothing, 15) Then
            If GoodResponse(Me, "I/O", aryWaitFor(rptr) + 5) Then
                tmpOut = FormatTag(MyBase.Tag)
                aryResponse(rptr) = tmpOut
                If optSecuritytype(3).Value Or optSecuritytype(4).Value Then
                    ' The same LANMRU fallback as the newer path is used when the PSK reply is
                    ' masked.
                    If InStr(1, tmpOut, "*") > 0 Then
                        tmpOut = GetLanMruPsk(_mruRecType)
                    End If
                    txtPSK.Text = tmpOut
                Else    'wep
                    FillWEPkey(tmpOut)
                End If
            Else
                msg &= vbCrLf & "Failed at command " & aryParam(rptr)
            End If
        Else
            msg &= vbCrLf & "Failed at command " & aryParam(rptr)
        End If

    End Sub

    ''' <summary>
    ''' Splits the key into two-character pieces placed in txtWEPKey from index 0. Example: 26
    ''' characters fill boxes 0 to 12. An odd last character is dropped because the loop needs at
    ''' least two characters, and boxes past the key length keep their old text.
    ''' </summary>
    Private Sub FillWEPkey(ByVal str As String)
        Dim i As Short
          Dim cLen As Short
        'The key may have stars in it to denote that
        'it was keyed.  If this is the case, then we need to retrieve from source database and
        'insert the real WEP key value into the string before processing it
        Dim tmpStr = str
        If InStr(1, tmpStr, "*") > 0 Then
            ' A masked key is replaced by the stored WEPkey. With no row the string becomes empty
            ' and no box is written.
            Using r = db.ExecuteQuery("SELECT WEPkey FROM LANMRU WHERE RecordType='" & Replace(_mruRecType, "'", "''") & "'")
                If Not r.EOF Then
                    tmpStr = decodeString(r.Fields("WEPkey").Value)
                Else
                    tmpStr = ""
                End If
            End Using
        End If

        cLen = Len6(tmpStr)
        i = 0
        While cLen > 1
            txtWEPKey(i).Text = Strings.Left(tmpStr, 2)
            tmpStr = Mid$(tmpStr, 3)
            i = i + 1
            cLen = Len6(tmpStr)
        End While
    End Sub

    ''' <summary>
    ''' Sends entries 0 to SelectedIdx − 1 in order and checks each reply against aryValue. The
    ''' first send or reply failure stops the loop, shows a message box and returns False. There is
    ''' no Try, so an exception reaches the caller.
    ''' </summary>
    Private Function SendCommandArrayToLanxV1Ethernet() As Boolean
        'SendCommandArrayToLanxV1Ethernet
        'Purpose: Sends the serial commands to configure the LanxV1Ethernet.
        '         Only things that have changed go into the array.
        Dim i As Short
        Dim resp As String
        Dim tmr As Short

        Dim success As Boolean

        i = 0

        lblStatus.Caption = "Uploading data to LAN module..."
        InitPBar(SelectedIdx, "")

        LogThisIDE("Begin SendCommandArrayToLanxV1Ethernet", "", True, "INFO")

        ' SelectedIdx serves as the count of queued commands here, matching the InitPBar step
        ' count above.
        While i < SelectedIdx

            resp = AssembleLanxV1EthernetCommand(i)

            If SendTCPmsg(resp, "%Z", Nothing, 15) Then
                'Wait for translation reply
                tmr = CShort(15 + Val(aryWaitFor(i)))
                If GoodResponse(Me, aryValue(i), tmr) Then
                    aryResponse(i) = FormatTag(MyBase.Tag)
                Else
                    ' aryResponse(i) still holds its earlier value here, because it is assigned
                    ' only on a good reply.
                    LogThisIDE("Sent: " & aryParam(i) & " - Expected: " & aryValue(i) & " - Rcvd: " & aryResponse(i), "", True, "ERROR")
                    GoTo SetFail
                End If
                ' Every entry whose parameter differs from "fred" is logged with its sent,
                ' expected and received values, even after a good reply.
                If aryParam(i) <> "fred" Then
                    LogThisIDE("Sent: " & aryParam(i) & " - Expected: " & aryValue(i) & " - Rcvd: " & aryResponse(i), "", True, "ERROR")
                End If
            Else
                GoTo SetFail
            End If

            i = i + 1
            SetPBar(-91)
        End While

        LogThisIDE("End SendCommandArrayToLanxV1Ethernet", "", True, "INFO")
        success = True
        GoTo Complete


SetFail:
        ' i still indexes the entry that failed, so the message names that parameter.
        Dim msg As String = "*** Failed to set parameter #" & i & " to " & aryParam(i)
        MsgBox6(msg, MsgBoxStyle.OkOnly, Nothing)
        LogThisIDE(msg, "", True, "ERROR")

        ' The progress bar is closed only on this failure path; the success path jumps past it.
        ClosePBar()
        success = False

Complete:

        Return success

    End Function

#End Region

End Class
