' Validates the wireless module settings entered on this form and uploads or clears certificate
' files on the module's radio. ValidateForm checks radio-specific limits, then the port, IP,
' gateway, subnet and security-key fields in order, and stops at the first failure with a modal
' message. SaveCertsToRpModule resets the NorviRel radio, clears its five cert slots and sends
' each chosen file through LoadRpCert. SaveCertsToModule first asks the module for its highest
' security type, presets factory defaults, and then saves, clears or skips CERT, CA and PKEY as
' GetCertAction decides. Both upload paths split a file on CR, send the first piece inside a
' header command, send the middle pieces through SendCertLine without acknowledgement and send the
' last piece with one.
Imports DorteTia.VB6Library
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.DXErrorProvider
Imports ZenteBex.LockView.CompareValidator
Imports ZenteBex.LockView.modGlobal
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Helpers.FormHelper
Imports Utility

Partial Friend Class frmNetwModuleConfig
    Inherits VB6Form
    Private Function ValidMidVal(idx As Int16) As Boolean
        Try
            If idx <> 0 Then
                ' Val takes the leading number from the text, so an empty box reads as 0. A value
                ' too large for Int16 makes CShort throw, and the Catch below reports that.
                Dim b As Int16 = CShort(Val(txtSubIP(idx).Text))
                Select Case b
                    Case 254, 252, 248, 240, 224, 192, 128
                        ' Walks all four octets but skips i = idx itself, which the Select has
                        ' already checked.
                        For i As Int16 = 1 To 4
                            If i > idx Then
                                If Not Val(txtSubIP(i).Text) = 0 Then _
                                    Throw New Exception("Bytes to the right of " & b & " must be zero.")
                            ElseIf i < idx Then
                                If Not Val(txtSubIP(i).Text) = 255 Then _
                                    Throw New Exception("Bytes to the left of " & b & " must be 255.")
                            End If
                        Next
                    Case Else
                        Throw New Exception(b & " is not a valid subnet mask byte.")
                End Select
            End If
        Catch ex As Exception
            ' Every thrown message, including a conversion overflow, ends up in one modal error
            ' and a False result.
            ModalMsgError(ex)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs the checks in a fixed order and returns False at the first failure after a message or a
    ''' field selection. Its one side effect on success is that the PSK and RADIUS name and password
    ''' boxes keep their trimmed text, and that the band may be forced to 2.4GHz.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        ' These two flags record whether any WEP key seen so far was the "**" placeholder or real
        ' hex. Together they make the keys all placeholders or all hex.
        Dim asterisks = False
        Dim no_asterisks = False

        'validation specific to radio
        If IsConnOneRadio() Then
            ' Any band index above 0 is refused for this radio unless the user agrees, in which
            ' case the first band option is selected instead.
            If GetBandIdx() > 0 Then
                If ModalYesNo("This radio supports 2.4GHz band only." & vbNewLine &
                           "Would you like to proceed at 2.4GHz?") = DialogResult.No Then _
                    Return False

                optBand_00.Checked = True
            End If

            ' Security indexes above 4 are the certificate-based types (the same split
            ' SaveCertsToModule uses), so only they are checked for EAP-FAST and All-in-One
            ' support.
            If GetSelectedOptionIndex(optSecuritytype) > 4 Then
                If optEAPType_03.Checked Then
                    ModalMsgError("This radio does not support EAP-FAST authentication.")
                    Return False
                ElseIf chkAllinOne.Checked Then
                    ModalMsgError("This lock's radio requires individual cert files.")
                    Return False
                End If
            End If
        ElseIf optLockIP(1).Checked Then
            'Manual config
            If Not chkGateway.Checked Or Not chkSubnet.Checked Then
                ' Only other radios reach this test, and only when lock IP option 1 (manual) is
                ' chosen. Leaving either box unchecked fails.
                ModalMsgError("This lock's radio requires both Gateway and Subnet data entry.")
                Return False
            End If
        End If

        'trim PSK, username and password
        txtPSK.Text = Trim(txtPSK.Text)
        ' Trimming happens before the PSK length check below, so surrounding spaces don't count
        ' toward the 8-character minimum.
        txtRadiusUname.Text = Trim(txtRadiusUname.Text)
        txtRadiusUPW.Text = Trim(txtRadiusUPW.Text)

        ' On a bad port, the port text is selected so the user can retype it.
        If Not ValidatePort(txtPort.Text) Then
            TxtSel(txtPort)
            Return False
        End If

        ' Collects every out-of-range or blank octet across the address groups into a single error
        ' message.
        Dim alpha As Boolean = False

        ' The lock address is checked only for manual IP (option 1) and the gateway only when its
        ' box is checked. The txtSIP group below is always checked.
        If optLockIP(1).Value Then
            For i As Integer = 1 To 4
                If Val(txtIP(i).Text) < 0 Or Val(txtIP(i).Text) > 255 Then alpha = True
                If txtIP(i).Text = "" Then alpha = True
            Next
        End If

        If chkGateway.Checked Then
            For i As Integer = 1 To 4
                If Val(txtGIP(i).Text) < 0 Or Val(txtGIP(i).Text) > 255 Then alpha = True
                If txtGIP(i).Text = "" Then alpha = True
            Next
        End If
        ' This group has no enabling checkbox, so its four octets must always hold 0–255 and none
        ' may be blank.
        For i As Integer = 1 To 4
            If Val(txtSIP(i).Text) < 0 Or Val(txtSIP(i).Text) > 255 Then alpha = True
            If txtSIP(i).Text = "" Then alpha = True
        Next
        If alpha Then
            ModalMsgError("IP addresses must consist of numerics between 0 and 255," & vbNewLine &
                          "and blanks are not allowed.")
            Return False
        End If

        ' ValidateSubnet is only consulted while the subnet box is checked. An unchecked box
        ' leaves the octets at the zeros set by chkSubnet_Click.
        If chkSubnet.Checked Then
            If Not ValidateSubnet() Then Return False
        End If

        ' Index meaning per the branches below: 3–4 PSK, 1–2 WEP, above 4 the RADIUS/certificate
        ' types. Index 0 needs no further checks.
        Dim sec_type As Int16 = GetSelectedOptionIndex(optSecuritytype)
        If sec_type = 3 Or sec_type = 4 Then ' PSK
            If Len6(txtPSK.Text) < 8 Then
                ModalMsgError("PSK must be at least 8 characters in length.")
                TxtSel(txtPSK)
                Return False
            End If
        ElseIf sec_type = 1 Or sec_type = 2 Then ' StaticWEP, SharedWEP
            'WEP key requirements
            'DataLocks require all zeros for a key if not defined (like in shared key not operator settable)
            'Norvirel radios show asterisks for keys not defined, and compare against empty string on config write
            'also, on a write, if a key is asterisks, then all other keys must also be asterisks
            Dim length As Int16
            ' length is the last box index, so type 1 checks txtWEPKey(0..4), five two-character
            ' boxes (10 hex digits), and type 2 checks boxes 0..12, thirteen boxes (26 hex
            ' digits).
            If sec_type = 1 Then
                length = 4
            Else
                length = 12
            End If
            ' From here on, any runtime error, raised or from the hex conversion, jumps to
            ' ErrHandler, which always returns False.
            On Error GoTo ErrHandler

            For i As Int16 = 0 To length
                ' Error &H4C5 is the only code the handler maps to the two-character message.
                If Len6(Trim(txtWEPKey(i).Text)) <> 2 Then _
                    Err.Raise(&H4C5&) 'Need two chars

                ' A box containing any asterisk must be exactly "**"; text such as "*A" raises
                ' &H4C4.
                If InStr(txtWEPKey(i).Text, "*") > 0 Then
                    If txtWEPKey(i).Text <> "**" Then _
                        Err.Raise(&H4C4&)  'Need two asterisks
                    asterisks = True
                    ' A placeholder after a real key (or, at 141, a real key after a placeholder)
                    ' raises &H4C4, so mixed entries like "**","1F" fail.
                    If no_asterisks Then Err.Raise(&H4C4&)

                Else
                    no_asterisks = True
                    If asterisks Then Err.Raise(&H4C4&)
                    ' The conversion acts as the hex-digit test: text like "G1" cannot be parsed
                    ' after "&H", and the resulting error goes to ErrHandler.
                    Dim keyVal As Integer = CInt("&H" & txtWEPKey(i).Text)

                End If
            Next
        ElseIf sec_type > 4 Then
            ' For certificate-based types the password box must pass NotAllAsterisks; on failure
            ' the box is selected for re-entry.
            If Not NotAllAsterisks(txtRadiusUPW.Text) Then
                ModalMsgError("A Password must be entered (the module will not provide this value).")
                TxtSel(txtRadiusUPW)
                Return False
            End If
        End If
        ' Returning here keeps the normal path from falling into the error handler below.
        Return True
ErrHandler:


        ' Every other error number, &H4C4 and conversion failures alike, gets the hex-digit
        ' message.
        If Err.Number = &H4C5& Then
            ModalMsgError("WEP Keys must each be two characters.")
        Else
            ModalMsgError("Each WEP Key digit must be a number 0-9 or a character A-F.")
        End If

        Return False
    End Function

    Private Sub chkGateway_Click() Handles chkGateway.Click
        txtGIP(1).Text = "0"
        txtGIP(2).Text = "0"
        txtGIP(3).Text = "0"
        txtGIP(4).Text = "0"

        If chkGateway.Checked Then
            fraGateway.Visible = True
        Else
            fraGateway.Visible = False
        End If
        lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub

    Private Sub chkSlowModule_Click()
    End Sub

    Private Sub chkSubnet_Click() Handles chkSubnet.Click
        If Not chkSubnet.Checked Then
            fraSubnet.Visible = False
            txtSubIP(1).Text = "0"
            txtSubIP(2).Text = "0"
            txtSubIP(3).Text = "0"
            txtSubIP(4).Text = "0"
        Else
            txtSubIP(1).Text = "255"
            txtSubIP(2).Text = "255"
            txtSubIP(3).Text = "255"
            txtSubIP(4).Text = "0"
            fraSubnet.Visible = True
        End If
        lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub

    ''' <summary>
    ''' An empty file name leaves the box and the status label unchanged.
    ''' </summary>
    Private Sub cmdBrowseClientCA2_Click() Handles cmdBrowseClientCA2.Click 'user browse
        Dim filename = LoadCertFile("CCA2")
        If filename = "" Then Exit Sub
        txtClientCA2.Text = filename
        lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub

    ''' <summary>
    ''' The All-in-One box takes precedence over the EAP-FAST option, so with both set the user is
    ''' asked for the All-in-One file rather than the PAC.
    ''' </summary>
    Private Sub cmdBrowseClientCA_Click() Handles cmdBrowseClientCA.Click 'user browse
        Dim filename As String
        If chkAllinOne.Checked Then
            filename = LoadCertFile("ALLINONE")
        ElseIf optEAPType_03.Checked Then
            filename = LoadCertFile(CertPac)
        Else
            filename = LoadCertFile(CertCca)
        End If

        If filename = "" Then Exit Sub
        txtClientCA.Text = filename
        lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub

    Private Sub cmdBrowseClientPrivKey_Click() Handles cmdBrowseClientPrivKey.Click 'user browse
        Dim filename = LoadCertFile(CertCpk)
        If filename = "" Then Exit Sub
        txtClientPrivKey.Text = filename
        lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub

    Private Sub cmdBrowseRadCA_Click() Handles cmdBrowseRadCA.Click 'user browse
        Dim filename = LoadCertFile(CertRca)
        If filename = "" Then Exit Sub
        txtRadiusCA.Text = filename
        lblDisplayInfo.Caption = DisplayingEditedSettings
    End Sub

#Region "Norvirel Certs"

    ''' <summary>
    ''' Sends five clear commands with zero sizes for the cert type codes 1, 2, 17, 33 and 49, each
    ''' expecting "OK". A failure does not stop the remaining commands, but it makes the result
    ''' False. Each success marks blocks 11–15 as "NA".
    ''' </summary>
    Private Function ClearRpCerts() As Boolean

        Dim ret = True
        'A_CERT = &H1       '2^0
        If SendCmdNorviRelRadio(Me, "_cert=1,0,0,0", True, "OK") Then
            ' "NA" is the value ShowRPCertPerBlockVal treats as no certificate on the radio.
            SetBlock(11, strtohex("NA"), False)
        Else
            ret = False
        End If

        'A_CCA = &H2        '2^1
        If SendCmdNorviRelRadio(Me, "_cert=2,0,0,0", True, "OK") Then
            SetBlock(12, strtohex("NA"), False)
        Else
            ret = False
        End If

        'A_CERT = &H11      '2^0 + 2^4
        If SendCmdNorviRelRadio(Me, "_cert=17,0,0,0", True, "OK") Then
            SetBlock(13, strtohex("NA"), False)
        Else
            ret = False
        End If

        'A_KEY = &H21       '2^0 + 2^5
        If SendCmdNorviRelRadio(Me, "_cert=33,0,0,0", True, "OK") Then
            SetBlock(14, strtohex("NA"), False)
        Else
            ret = False
        End If

        'A_CCA = &H31       '2^0 + 2^4 + 2^5
        If SendCmdNorviRelRadio(Me, "_cert=49,0,0,0", True, "OK") Then
            SetBlock(15, strtohex("NA"), False)
        Else
            ret = False
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Maps a block to the numeric cert type placed in the at+rsi_cert header; these are the same
    ''' codes ClearRpCerts clears. A block not listed yields 0.
    ''' </summary>
    Private Function GetRPCertTypeFromBlock(cmd As FwBlock) As Int32

        Select Case cmd
            Case FwBlock.AllInOne
                Return 1
            Case FwBlock.FastPac
                Return 2
            Case FwBlock.PublicKey
                Return 17
            Case FwBlock.PrivateKey
                Return 33
            Case FwBlock.RootCa
                Return 49
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Does nothing when src is empty. Otherwise it sends the file as a header line plus
    ''' continuation lines and records val in the block once the final line is acknowledged.
    ''' Failures throw, leaving the caller's Catch to report them.
    ''' </summary>
    Private Sub LoadRpCert(ByVal src As String, ByVal name As String,
                           ByVal block As FwBlock, ByVal val As String)
        Dim idx As Int32
        If src <> "" Then
            Dim key As String = "dummyKeyPwd"
            SendStatus("Storing Certificate: " & name)
            LogThisIDE("Action = SaveCertsToRPModule on: " & name, "", True, "ERROR")

            Dim cert_type = GetRPCertTypeFromBlock(block)
            ' Splitting only on CR leaves any LF at the start of the next piece, and that LF is
            ' sent with it.
            Dim cert_array = Split(src, vbCr, , CompareMethod.Binary)
            Dim uBuf As Int64 = UBound(cert_array)
            ' uBuf counts the CR separators, so this is the length without them. For example,
            ' "AB\rCD\rEF" has length 8 and uBuf 2, giving 6.
            Dim certLineLen As Int64 = Len(src) - uBuf
            ' Fewer than two CRs (three pieces) cannot supply header, body and final line, so the
            ' file is rejected.
            If uBuf < 2 Then
                Throw New Exception("BAD CERT FILE: " & name)
            End If
            InitPBar(uBuf, "Uploading " & name)

            ' The header carries the cert type, the computed length, a fixed key text and the
            ' first piece of the file.
            Dim send = "at+rsi_cert=" & cert_type & "," & certLineLen & "," & key &
                       "," & cert_array(0)
            SendCertLine(Me, send)
            SetPBar(-91)
            idx = 1
            ' Sends pieces 1 to uBuf−1 without waiting for an acknowledgement and skips empty
            ' pieces left by consecutive CRs. Piece uBuf is kept for the acknowledged send below.
            Do Until idx >= uBuf
                If Len(cert_array(idx)) > 0 Then
                    SendCertLine(Me, cert_array(idx))
                End If
                idx += 1
                SetPBar(-91)
            Loop

            If Not SendCertLine(Me, cert_array(idx), True) Then _
                Throw New Exception(
                "Problem saving " & name & vbNewLine &
                " - Module returned: " & Utility.HexToString(Mid(Tag, 20)))

            'now set block var open saved status for cert
            SetBlock(block, strtohex(val), False)
            ClosePBar()
        End If

    End Sub

    ''' <summary>
    ''' Order matters. A reset whose failure is only logged comes first, then the operating-mode
    ''' command, which must succeed or the result is False. The cert slots are cleared next, and a
    ''' failure there is only logged. Uploads follow. Any exception from LoadRpCert is shown and
    ''' gives False.
    ''' </summary>
    Public Function SaveCertsToRpModule() As Boolean

        Try
            Dim certstr = ""
            Dim certname = ""
            Dim block As FwBlock
            If Not modNorviRel.SendCmdNorviRelRadio(Me, "_reset", True, "OK") Then    'clear any prior weirdness
                LogThisIDE("SaveCertsToRpModule() reset failed.", "", True, "WARNING")
            End If
            If SendCmdNorviRelRadio(Me, _rp.OperMode.GetRpCmd(), True, "OK") Then
                'radio has to be in command mode to configure, but after op mode cmd
                'can go out
                If Not ClearRpCerts() _
                    Then LogThisIDE("ClearRPCerts() failed. May cause inability " &
                                "to connect to network.", "", True, "WARNING")

                'RP certs are stored in a block already open; don't pollute the val
                ' arguments
                Dim val = ""
                ' All-in-One and EAP-FAST each upload the single file held in _clientCa and record
                ' a distinct block value.
                If chkAllinOne.Checked Then
                    certstr = _clientCa
                    certname = "All-in-One Cert"
                    block = FwBlock.AllInOne
                    val = "AllinOne"
                    LoadRpCert(certstr, certname, block, val)
                Else
                    If optEAPType_03.Checked Then
                        certstr = _clientCa
                        block = FwBlock.FastPac
                        certname = "FAST PAC Cert"
                        val = "FAST"
                        LoadRpCert(certstr, certname, block, val)
                    Else
                        val = "Present"
                        ' Slot 1 sends _clientCa to FwBlock.PrivateKey (type 33). Slot 2 sends
                        ' _radiusCa to FwBlock.RootCa when the RADIUS CA box is shown. Slot 3
                        ' sends nothing. Slot 4 sends _clientPrivKey to FwBlock.PublicKey when
                        ' pnlShowLastCerts is shown.
                        For i As Integer = 1 To 4
                            If i = 1 Then
                                certstr = _clientCa
                                block = FwBlock.PrivateKey
                                certname = "Client Cert"
                            ElseIf i = 2 Then
                                If txtRadiusCA.Visible Then
                                    certstr = _radiusCa
                                    block = FwBlock.RootCa
                                    certname = "Root Cert"
                                Else
                                    ' An empty certstr makes LoadRpCert return at once, so the
                                    ' stale block and name from an earlier pass are never used.
                                    certstr = ""
                                End If
                            ElseIf i = 3 Then
                                certstr = ""
                            ElseIf pnlShowLastCerts.Visible Then
                                certstr = _clientPrivKey
                                block = FwBlock.PublicKey
                                certname = "Client Private Key"
                            Else
                                certstr = ""
                            End If

                            LoadRpCert(certstr, certname, block, val)
                        Next
                    End If
                End If
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
        Return False

    End Function
#End Region


#Region "DataLock only"

    ''' <summary>
    ''' Builds a hex-text frame: "Z:", fixed header bytes 0F 7E 0000 05, a length byte, bytes 05 and
    ''' 0A, the payload as hex, and an optional terminator.
    ''' </summary>
    Private Function AssembleCertLine(ByVal str As String, _
                                      ByVal Optional crlf As Boolean = False) As String
        AssembleCertLine = "Z:"
        AssembleCertLine = AssembleCertLine & Strings.Right("00" & Hex(&HF), 2)
        AssembleCertLine = AssembleCertLine & "7E"
        AssembleCertLine = AssembleCertLine & "0000"
        AssembleCertLine = AssembleCertLine & "05"
        ' The length byte is payload length plus 3, as two hex digits; "ABC" gives "06". Only the
        ' last two digits are kept, so 3+253 = 256 ("100") is written as "00".
        AssembleCertLine = AssembleCertLine & Strings.Right("00" & Hex(3 + Len6(str)), 2)
        AssembleCertLine = AssembleCertLine & Strings.Right("00" & Hex(5), 2)
        AssembleCertLine = AssembleCertLine & Strings.Right("00" & Hex(10), 2)
        XLog("CertLine: " & str, "", "DEBUG")
        AssembleCertLine = AssembleCertLine & strtohex(str)
        ' With crlf the frame ends in 0D0A. Otherwise a ConnOne radio gets a single 0D unless the
        ' text already ends in CR, and other radios get no terminator.
        If crlf Then
            AssembleCertLine = AssembleCertLine & "0D0A"
        ElseIf IsConnOneRadio() Then
            If Not Strings.Right(str, 1) = ControlChars.Cr Then _
                AssembleCertLine = AssembleCertLine & "0D"
        End If

    End Function
    'No timeout default, as 100ms is a reasonable time error
    Private Function SendCertLine(ByVal form As VB6Form, ByVal send As String,
                               Optional ByVal expectOk As Boolean = False) As Boolean

        ' When expectOk is True, the reply to wait for is "OK" on a NorviRel radio and "I/OK"
        ' otherwise. Without it, expect stays empty.
        Dim expect = ""
        Dim ret As Boolean = False
        If expectOk Then
            If IsNorviRelRadio() Then
                expect = "OK"
            Else
                expect = "I/OK"
            End If
        Else
            expect = ""
        End If

        ' crlf is True only when expect is "OK", which means only the acknowledged final line to a
        ' NorviRel radio ends in CR LF.
        If SendTCPmsg(AssembleCertLine(send, expect = "OK"), "%Z", Nothing, 15) Then

            ' The result is True only when both the send and GoodResponse succeed within the 100
            ' timeout. Failures are only logged, and callers check the result only on the final
            ' line.
            If GoodResponse(form, expect, 100) Then
                ret = True
            Else
                XLog("Bad response to command " & send & vbNewLine &
                        "  response: " & FormatTag(form.Tag), "", "DEBUG")
            End If

        Else
            XLog("Failed to send command " & send, "", "DEBUG")
        End If
        Return ret

    End Function

    ''' <summary>
    ''' Decides per certificate what SaveCertsToModule does. Every security index up to 4 clears.
    ''' For higher indexes, EAP-FAST or All-in-One clears everything except CERT. Otherwise a
    ''' pending loaded file saves, an empty or RpNone box clears, and a box still showing an earlier
    ''' value leaves the module unchanged.
    ''' </summary>
    Private Function GetCertAction(ByVal certType As String) As CertActionType
        Dim sec_type As Int16 = GetSelectedOptionIndex(optSecuritytype)
        If sec_type > 4 Then
            ' For example, index 6 with All-in-One checked and certType "PKEY" returns
            ' catClearCert before the Select is reached.
            If (optEAPType_03.Checked Or chkAllinOne.Checked) And certType <> "CERT" Then
                Return CertActionType.catClearCert
            End If

            Select Case certType
                Case "CA"
                    ' Security indexes above 8 never keep a RADIUS CA, even when a file was
                    ' loaded.
                    If sec_type > 8 Then
                        Return CertActionType.catClearCert
                    ElseIf _radiusCa <> "" Then
                        Return CertActionType.catSaveCert
                    ElseIf txtRadiusCA.Text = "" Then
                        Return CertActionType.catClearCert
                    Else
                        Return CertActionType.catDoNothing
                    End If
                Case "CERT2"
                    If _clientCa2 <> "" Then
                        Return CertActionType.catSaveCert
                    ElseIf txtClientCA2.Text = "" Or txtClientCA2.Text = RpNone Then
                        Return CertActionType.catClearCert
                    Else
                        Return CertActionType.catDoNothing
                    End If

                Case "CERT"
                    If _clientCa <> "" Then
                        Return CertActionType.catSaveCert
                    ElseIf txtClientCA.Text = "" Or txtClientCA.Text = RpNone Then
                        Return CertActionType.catClearCert
                    Else
                        Return CertActionType.catDoNothing
                    End If
                Case "PKEY"
                    If _clientPrivKey <> "" Then
                        Return CertActionType.catSaveCert
                    ElseIf txtClientPrivKey.Text = "" Or txtClientPrivKey.Text = RpNone Then
                        Return CertActionType.catClearCert
                    Else
                        Return CertActionType.catDoNothing
                    End If

            End Select

        Else
            Return CertActionType.catClearCert
        End If

        ' Reached only for index above 4 with an unlisted certType, giving the enum's zero value.
        Return 0
    End Function

    ''' <summary>
    ''' Converts the dialog's security index to the value written to WST0: 0–8 pass through, 9
    ''' becomes 105, 10 becomes 106, and anything higher gives 0. GetMaxSupportedSecType applies the
    ''' reverse mapping to replies.
    ''' </summary>
    Private Function GetWSTValFromSelected() As Int16
        Dim selected = GetSelectedOptionIndex(optSecuritytype)
        If selected < 9 Then
            Return selected
        ElseIf selected = 9 Then
            Return 105
        ElseIf selected = 10 Then
            Return 106
        End If

        Return 0
    End Function

    ' Return: Maximum security type supported by module
    '         0 - unknown or error
    '         -1 - not a valid security selection (error 053 in response to WST?)
    Private Function GetMaxSupportedSecType() As Int16
        ' Queries WST0 with "?" through the shared command arrays, which ClearArrays empties first
        ' so no earlier entries are sent.
        Dim temp As String = ""

        ClearArrays()
        Dim comIndex = SelectedIdx
        FillArray("WST0", "?")
        Dim cmd = AssembleWirelessCommand(comIndex, False)

        'if no response, will return blank, priorResponse will be set in aryResponse
        '	to "" in SendCmd() function
        If SendTCPmsg(cmd, "%Z", Nothing, 15) Then
            ' The wait allowed is this command's configured wait plus 5.
            If GoodResponse(Me, "I/OK", CShort(CDbl(aryWaitFor(comIndex)) + 5)) Then
                temp = FormatTag(Me.Tag)
                ' With commas, the last field is the value, and replies above 100 drop by 96:
                ' "...,106" gives 10 and "...,105" gives 9, matching GetWSTValFromSelected.
                Dim Parts() As String = Split6(temp, ",", -1, CompareMethod.Binary)
                Dim Ubd As Int32 = UBound6(Parts, 1)
                Dim iRetVal As Int16
                If Ubd > 0 Then
                    iRetVal = CShort(Parts(Ubd))
                    If iRetVal > 100 Then iRetVal -= 96
                    Return iRetVal
                Else
                    ' With no comma, the text after the first "-" is used; "X-7" gives 7. When
                    ' there is no "-", InStr gives 0 and Mid starts at 1, so the whole text is
                    ' converted.
                    Return CShort(Mid(Parts(0), InStr(1, Parts(0), "-") + 1))
                End If
            Else
                temp = FormatTag(Me.Tag)
                ' A failed reply carrying "(053)" means the module rejects the query, which is
                ' reported as −1. Other failures, and a failed send, fall through to 0.
                If InStr(1, temp, "(053)") > 0 Then Return -1
            End If

        End If
        Return 0

    End Function

    ' Return 1 if cert stuff not checked
    '        0 if selected config not supported (e.g., WPA2-PSK not supported by fw)
    '       -1 if save or clear error
    Private Function SaveCertsToModule(ByVal selected As Int16) As Int16
        ' The module's maximum type is fetched before the Try, and then compared with selected.
        Dim temp As String = ""
        Dim certstr = ""
        Dim certname = ""
        Dim cmd As CertActionType

        Dim sec_type = GetMaxSupportedSecType()

        Try
            ' A zero or negative maximum only shows a message here. The comparison below then
            ' throws for any selected index above it, so the caller still receives −1, except for
            ' the early return of 0.
            If sec_type = 0 Then
                ModalMsgError("Failed to determine FW/Security compatibility.")
            ElseIf sec_type < 0 Then
                If selected > 4 Then ' cert security selected
                    ModalMsgError("The selected security type is not supported by the wireless " _
                     & "module's firmware.")
                Else
                    'even with an unsupported security type select in dialog,
                    'we are not saving certs; we are telling Ops they need
                    'to download new firmware (refer to System documentation).
                    Return 0
                End If
            End If
            ' For example, a module reporting 6 with index 9 selected throws here, before the
            ' factory-default preset is sent.
            If selected > sec_type Then
                Throw New Exception("The selected security type is not supported by the wireless " _
                 & "module's firmware." & vbNewLine &
                 "You might be able to upgrade the firmware; refer to system documentation.")

            End If

            'tcp or serial to a 485 module and only if security == certs
            If Not SendWirelessCommand(Me, "FD", "", False, True, "I/OK") Then _
                Throw New Exception("Failed to preset to Factory Default")

            'if radio version and security == certs, clear cert stuff
            If sec_type > 5 Then
                ' Certificate work happens only when the module supports types above 5. Selecting
                ' a non-certificate type (below 5) also clears the RADIUS controls first.
                If selected < 5 Then
                    'Clear IP/Port
                    ClearRadiusControls()
                End If


                Dim catypestr = ""
                ' Handles CERT, then CA, then PKEY. An exception in one stops the later ones.
                For i As Int16 = 1 To 3
                    If i = 1 Then
                        certstr = _clientCa
                        catypestr = "CERT"
                        certname = "Client Cert"
                    ElseIf i = 2 Then
                        certstr = _radiusCa
                        catypestr = "CA"
                        certname = "Radius Server Cert"
                    Else
                        certstr = _clientPrivKey
                        catypestr = "PKEY"
                        certname = "Client Private Key"
                    End If

                    cmd = GetCertAction(catypestr)
                    If cmd = CertActionType.catSaveCert Then
                        LogThisIDE("Action= SaveCert on cert: " & catypestr, "", True, "ERROR")
                        Dim cert_array = Split6(certstr, vbCr, -1, CompareMethod.Binary)
                        Dim uBuf = UBound6(cert_array, 1)
                        ' Fewer than three pieces cannot fill the header, body and final line, so
                        ' the upload is abandoned.
                        If uBuf < 2 Then Throw New Exception("BOGUS CERT SPLIT in SaveCertsToModule")
                        InitPBar(uBuf, "Uploading " & certname)
                        ' Breakdown Cert String to send one line at a time with
                        'SendTcpMsg().
                        SendWirelessCommand(Me, catypestr, cert_array(0), False, False, "")  'hex
                        SetPBar(-91)
                        Dim idx As Int16 = 1
                        Do Until idx >= uBuf 'we want to leave last shifted one for cr term
                            If Len6(cert_array(idx)) > 0 Then
                                SendCertLine(Me, cert_array(idx))
                            End If
                            idx += 1
                            SetPBar(-91)
                        Loop

                        ' Only this final piece is acknowledged. On failure, the module's reply
                        ' from Tag position 20 onward is decoded into the error text.
                        If Not SendCertLine(Me, cert_array(idx), True) Then
                            temp += "  Problem saving " & catypestr & vbNewLine
                            Dim data = Utility.HexToString(Mid(Tag, 20))
                            temp += " - Module returned: " & data
                            Throw New Exception(temp)
                        Else
                            ClosePBar()
                        End If


                    ElseIf cmd = CertActionType.catClearCert Then
                        LogThisIDE("Action= ClearCert on cert: " & catypestr, "", True, "ERROR")
                        'TWS012360 - Clear ca count upon user forcing clear when no CAs
                        If catypestr = "CA" Then
                            ' Before the CA is cleared, WST0 is rewritten with the module-side
                            ' code for the current selection, so index 9 is sent as 105.
                            If Not SendWirelessCommand(Me, "WST0", CStr(GetWSTValFromSelected()), False, True, "I/OK") _
                             Then _
                                Throw New Exception("Failed to set WST0 for iCertCnt")
                        End If
                        ' A clear sends the cert command with a bare CR as its data and requires
                        ' "I/OK".
                        If Not SendWirelessCommand(Me, catypestr, vbCr, False, True, "I/OK") _
                                Then Throw New Exception("Failed to clear " & catypestr)
                    Else
                        LogThisIDE("Action= DoNothing on cert: " & catypestr, "", True, "ERROR")
                    End If
                Next
            Else
                'Do nothing if non-radio version and not security = certs
            End If


        Catch ex As Exception
            ' Any failure empties the shared command arrays before the message, and returns −1.
            ClearArrays()
            ModalMsgError(ex)
            Return -1
        End Try

        ' 1 is also returned when the module's maximum is 5 or less and no certificate was
        ' touched.
        Return 1
    End Function
#End Region
#Region "Radio currently Display of certs as present or not present"

    ''' <summary>
    ''' Shows the stored block value for one radio certificate. "NA", written by ClearRpCerts,
    ''' becomes RpNone only when none is True and otherwise leaves the box as is. Any other value is
    ''' shown verbatim.
    ''' </summary>
    Private Sub ShowRPCertPerBlockVal(ByVal tb As TextBox, ByVal str As String,
                                           ByVal none As Boolean)

        ' "AllinOne" is the value SaveCertsToRpModule stores for an All-in-One upload, so showing
        ' it also re-checks the All-in-One box.
        If str = "NA" Then
            If none Then tb.Text = RpNone
        Else
            tb.Text = str
            If str = "AllinOne" Then chkAllinOne.Checked = True

        End If
    End Sub
#End Region

End Class
