' Drives a LAN or WLAN module attached to the connected lock: commands go out through SendTCPmsg
' as "Z:"-framed hex strings, and GoodResponse leaves each reply in form.Tag. For wireless,
' ConnectToWirelessRadio calls TurnOnWireless (NetworkEnabled, exclusive mode, sync, power-on) and
' then runs either the IsNorviRelRadio state machine or the TryToConnect break-in loop, which is
' followed by a BDRF check. Single module commands are staged in the shared parallel arrays:
' ClearArrays, then FillArray (which advances SelectedIdx), then AssembleWirelessCommand on the
' captured slot index, so callers must keep that order. IsModuleConnected and bKillAllTimers mark
' an active session, and _networkedLsn, set by NetworkEnabled, is the lock key that
' SaveMacToJcObject writes to.
Imports ZenteBex.JColDLL
Imports System.Windows.Forms
Imports ZenteBex.VB6Winsock
Imports System.Threading
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate.Helpers
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods

Module modNetwModuleComm

    ''' <summary>
    ''' Parallel arrays in which one index describes one staged command; the wait, min-char and
    ''' wait-after values are stored as decimal strings and converted with Val only when a frame is
    ''' assembled.
    ''' </summary>
    Public aryParam(30) As String
    Public aryValue(30) As String
    Public aryMinChars(30) As String
    Public aryWaitFor(30) As String
    Public aryWaitAfter(30) As String
    Public aryResponse(30) As String
    ''' <summary>
    ''' Next free slot in the parallel arrays. FillArray writes at this index and then increments
    ''' it, and ClearArrays resets it to 0, so a caller that reads it before FillArray gets the slot
    ''' that FillArray is about to fill.
    ''' </summary>
    Public SelectedIdx As Int16
    Public IsModuleConnected As Boolean
    Public IsWirelessModule As Boolean
    ''' <summary>
    ''' When set, AssembleWirelessCommand overwrites the slot's wait with "250", which is at least
    ''' 245, so the first frame byte becomes FF.
    ''' </summary>
    Public IsLongWait As Boolean

    ''' <summary>
    ''' Serial of the lock that passed NetworkEnabled; it is emptied at the start of each wireless
    ''' connect and used as the Locks row key by SaveMacToJcObject.
    ''' </summary>
    Private _networkedLsn As String

    ''' <summary>
    ''' Rejects any text containing a comma or an apostrophe; any other text, including an empty
    ''' string, passes.
    ''' </summary>
    Public Function SsidValidates(txt As String) As Boolean
        If txt.Contains(",") OrElse txt.Contains("'") Then Return False
        Return True
    End Function

    ''' <summary>
    ''' TurnOnWireless already shows its own error and returns False, so a power-on or sync failure
    ''' stops here before either radio handshake starts.
    ''' </summary>
    Public Function ConnectToWirelessRadio(ByRef form As Form) As Boolean
        _networkedLsn = ""
        If TurnOnWireless(form, True) Then
            If IsNorviRelRadio() Then
                Return ConnectToNorviRelRadio(form)
            End If
            ' Only the ConnectOne path waits here. NorviRel is sent to command mode straight away.
            Thread.Sleep(3000)
            Return ConnectToConnOneRadio(form)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Marks the module connected and suppresses timers for the length of the handshake; the
    ''' Finally clears the wait cursor and timer suppression on both success and failure, while
    ''' failures are only logged and give False.
    ''' </summary>
    Private Function ConnectToNorviRelRadio(ByRef form As Form) As Boolean

        Try
            Application.UseWaitCursor = True
            IsModuleConnected = True
            bKillAllTimers = True
            SendStatus("Set LAN module to command mode...")
            If Not EstablishCommNorviRelRadio(form) Then Throw New Exception("Failed to establish connection with WLAN module.")
            Return True

        Catch ex As Exception
            LogThisIDE(ex)
            SendStatus("")
        Finally
            Application.UseWaitCursor = False
            bKillAllTimers = False
        End Try
        Return False

    End Function

    ''' <summary>
    ''' State machine in which state 1 sends set-IP, 2 sends DFLTHOST and expects "WELCOME", 3 sends
    ''' SAVECONFIG and expects "Done", 5 checks that the module answers, 6 resets and powers on
    ''' again, and 7 closes and re-syncs; states 6 and 7 always lead back to state 1. Any failure
    ''' goes to 6 or 7, and both return to 1.
    ''' </summary>
    Private Function EstablishCommNorviRelRadio(ByRef form As Form) As Boolean

        Try
            Dim cmd As String
            Dim nRetries As Int32
            Dim success As Boolean
            Dim dur As String = "10"
            Const maxRetries As Int32 = 2
            Dim connState As Int32 = 1

            nRetries = 1
            ' nRetries only increases at the end of state 1, so the loop ends after the second
            ' pass through state 1 fails and control is back in state 1, or as soon as state 5
            ' succeeds.
            Do Until (success = True) OrElse (nRetries > maxRetries And connState = 1)
                Thread.Sleep(250)
                XLog("EstablishCommNorviRel: " & "- Try: " & nRetries & " - ConnState: " & connState, "", "DEBUG")
                ' Timing bytes grow with each attempt: on try 1 nRet is 25, so idx is Hex2(25),
                ' idx1 is Hex2(35) and the reply wait idx2 is 40; on try 2 they become 35, 45 and
                ' 50.
                Dim nRet As Int32 = 15 + nRetries * 10
                Dim idx As String = Hex2(CType(nRet, Int16))
                nRet += 10
                Dim idx1 As String = Hex2(CType(nRet, Int16))
                nRet += 5
                Dim idx2 As Int32 = nRet

                Select Case connState

                    Case 1 'Send RSI Set-IP (if appropriate)
                        SendStatus("Connect to radio module. Attempt #" & nRetries)
                        Dim idx3 As Int32 = 0

                        ' Inner retry of set-IP: the first bad reply is retried once after 100 ms
                        ' and a second bad reply moves to reset (state 6). A failed send leaves
                        ' connState at 1, so only the outer retry count advances.
                        Do

                            cmd = "Z:" & idx1 & "7E00000501" & idx & dur & "1C"
                            If SendTCPmsg(cmd, "%Z", Nothing, 15) Then
                                If GoodResponse(form, "U", CType(idx2, Int16)) Then
                                    connState = 2
                                    Exit Do
                                Else
                                    If connState = 3 Then Exit Do
                                    'Retry
                                    If idx3 < 1 Then
                                        idx3 += 1
                                        Thread.Sleep(100)
                                        Continue Do
                                    Else
                                        connState = 6
                                        Exit Do
                                    End If
                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                        nRetries += 1

                    Case 2 'Send DFLTHOST command
                        cmd = "Z:" & idx1 & "7E0000050A" & idx & dur & "55"
                        If TransmitZCmdLargeResponse(form, cmd, 400, "WELCOME", True) Then connState = 3
                        ' Anything other than the "WELCOME" reply sends the machine to the reset
                        ' state.
                        If connState <> 3 Then connState = 6

                    Case 3 'Send SAVECONFIG command
                        cmd = "Z:" & idx1 & "7E00000512" & idx & dur & "31"
                        If SendTCPmsg(cmd, "%Z", Nothing, 15) Then
                            If GoodResponse(form, "Done", 200) Then connState = 5
                        End If
                        If connState <> 5 Then connState = 6

                    Case 5 'Does RP talk to me?
                        If RpIsTalking(form) Then
                            success = True
                        Else
                            connState = 7
                        End If

                    Case 6 'Reset
                        SendTCPmsg("Z:0A7E000004", "%Z", Nothing, 15)
                        Thread.Sleep(200)
                        TurnOnWireless(form, True)
                        connState = 1

                    Case 7 'Close connection and sync
                        SendTCPmsg("P", "", Nothing, 15)
                        Thread.Sleep(500)
                        SyncWithLockServ(form)
                        connState = 1

                End Select

            Loop
            If success Then
                ' nRetries has already been incremented after the successful state-1 pass, so
                ' subtracting one reports the attempt that worked.
                LogThisIDE("Successfully connected to RP radio on attempt: " & (nRetries - 1), "", True, "INFO")
            Else
                Throw New Exception("Failed to connect to RP radio.")
            End If
            Return True
        Catch ex As Exception
            ' Every failure, including running out of retries, ends up in this modal error and the
            ' False return.
            FormHelper.ModalMsgError(ex)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Sends the "_mac?" query at most twice and counts the module as talking on the first reply
    ''' that contains "OK".
    ''' </summary>
    Private Function RpIsTalking(ByRef form As Form) As Boolean

        If SendCmdNorviRelRadio(form, "_mac?", True, "OK") Then Return True
        If SendCmdNorviRelRadio(form, "_mac?", True, "OK") Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Reads the stored jCollection for the networked lock, sets its MAC entry, and writes the
    ''' whole serialized object back; single quotes are doubled in both the object text and the
    ''' serial so that they survive inside the SQL string literals.
    ''' </summary>
    Public Sub SaveMacToJcObject(ByVal mac As String)

        Dim jcObject As jCollection = GetJcObjectFromLocksProxy(_networkedLsn)

        With jcObject
            .qi("MAC").st = mac
        End With
        db.ExecuteSqlNonQuery("UPDATE Locks SET jcObject = '" & Replace(jcObject.dumpString, "'", "''") & "' WHERE LockSN = '" & Replace(_networkedLsn, "'", "''") & "'")

    End Sub

    ''' <summary>
    ''' Example: a\"b\c becomes a"b\c. The first backslash is followed by a quote, so it is cut out;
    ''' the search then restarts one position past it, which skips the quote that shifted into its
    ''' place, and the second backslash stays because the character after it is c.
    ''' </summary>
    Public Function RemoveEscapeChars(ByVal psk As String) As String

        ' Look for "\" anywhere in string.  If found, test next char in psk:
        '   if a double quote or "'", then drop the backslash,
        '   if else, keep the backslash.
        ' In either case, don't bother testing - or even look at - the
        '  next one char since it has already been dealt with, so
        '  look for next occurrence of "\" after the end of the
        '  just-examined next character.

        Dim inst As Int32
        Dim s As String = ""
        Dim sP As String = psk

        inst = InStr(1, sP, "\")
        Do While inst > 0
            s = Mid(sP, inst + 1, 1)
            If s = Chr(34) Or s = Chr(39) Then sP = Left(sP, inst - 1) & Mid(sP, inst + 1)
            inst = InStr(inst + 1, sP, "\")
        Loop
        Return sP

    End Function

    ''' <summary>
    ''' Inverse of RemoveEscapeChars: it's becomes it\'s. An empty input returns an empty string
    ''' before the loop, which would otherwise call Asc on an empty character.
    ''' </summary>
    Public Function EscapeSpecialChars(ByVal psk As String) As String
        ' Any double-quote or single-quote char gets preceded by a backslash.

        Dim lenPsk As Int32 = Len6(psk)
        Dim i As Int32 = 1
        Dim cur As String = ""
        Dim sPsk As String = ""

        If lenPsk = 0 Then Return ""
        Do
            cur = Mid(psk, i, 1)
            Dim charVal As Int16 = Asc(cur)
            If charVal = 34 Or charVal = 39 Then cur = "\" & cur
            sPsk &= cur
            i += 1
        Loop Until i > lenPsk
        Return sPsk

    End Function

    ''' <summary>
    ''' Fills vals with the FTP location, user, password and a fourth flag; with no stored setting
    ''' four defaults are used, otherwise the stored comma-separated list replaces the array whole.
    ''' </summary>
    Public Sub GetFwFtpVals(ByRef vals() As String)

        Try
            Dim s As String = SettingsHelper.DbGet("FwFtp", "")
            If s = "" Then
                ReDim vals(3)
                vals(0) = "ftp://updates.example/ConnectOneFW/"
                vals(1) = "ftp_user"
                vals(2) = "<FTP_PASSWORD>"
                vals(3) = "0"
            Else
                ' Expects at least three fields, because the third (the password) is stored
                ' encoded and is decoded in place.
                vals = Split6(s, ",", -1, CompareMethod.Binary)
                vals(2) = decodeString(vals(2))
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Drops the first 19 characters of the reply (the frame header) and hex-decodes the rest
    ''' before cleaning it.
    ''' </summary>
    Public Function FormatTag(ByVal tag As String) As String

        Dim sNew As String
        Dim iCR, iLF, iOK As Int16
        Dim sLastChar As String = ""

        Try
            tag = Utility.HexToString(Mid(tag, 20)) ' hex to string for text

            ' Two cases:
            If IsWirelessModule OrElse (ConnectedLockType And 4) = 0 Then
                ' For all network utilities, we want to trim leading spaces and "\r", "\n" characters artifacts 
                ' of the transmission process that get sent with the tag.
                iOK = InStr(1, tag, "I/OK")
                If iOK > 0 Then
                    ' Cuts "I/OK" and the two characters before it, usually the CR LF: a decoded
                    ' "9\r\nI/OK" has iOK = 4 and leaves "9", which is the value BdrfOk compares
                    ' against.
                    tag = Left(tag, iOK - 3)
                Else
                    sLastChar = Right(tag, 1)
                    ' Without an "I/OK" marker, trailing CR and LF characters are stripped one at
                    ' a time until another character ends the text.
                    Do Until sLastChar <> Chr(10) And sLastChar <> Chr(13)
                        tag = Left(tag, Len6(tag) - 1)
                        sLastChar = Right(tag, 1)
                    Loop
                End If

                ' Keeps only the text after whichever of the first CR or first LF lies further in,
                ' so a leading echo line is dropped; when neither is present both positions are 0
                ' and the text is just trimmed.
                iCR = CType(InStr(1, tag, vbCr), Int16)
                iLF = CType(InStr(1, tag, vbLf), Int16)
                If iLF > iCR Then
                    sNew = Mid$(tag, iLF + 1)
                ElseIf iCR > iLF Then
                    sNew = Mid$(tag, iCR + 1)
                Else
                    sNew = Trim(tag)
                End If
            Else
                ' Ethernet field update needs to be full response from lock (with CR/LF) so
                ' that firmware grabber app knows when it is at the end of a file; so just
                ' trim leading and trailing spaces from the response to the cmd, not intervening ones
                sNew = Trim(tag)
            End If
            Return sNew

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Function

    ''' <summary>
    ''' Sends one staged command and reports success. The reply marker is chosen in this order: an
    ''' explicit waitFor, CRLF for RP11 or for the CA/CERT/PKEY queries, and otherwise "I/OK". With
    ''' isAwait False there is no reply check, only a 250 ms pause.
    ''' </summary>
    Public Function SendWirelessCommand(ByVal frm As VB6Form, ByVal cmd As String, Optional ByVal val As String = "",
                                        Optional ByVal isQuery As Boolean = False, Optional isAwait As Boolean = True, Optional ByVal waitFor As String = "") As Boolean

        Dim error_ As Boolean
        Dim errm As String = ""
        Dim tag As String = ""
        Dim test As Boolean

        Dim sWaitFor As String = ""
        If waitFor <> "" Then
            sWaitFor = waitFor
        ElseIf cmd = "RP11" Then
            sWaitFor = vbCrLf
        ElseIf isQuery Then
            If cmd = "CA" Or cmd = "CERT" Or cmd = "PKEY" Then
                sWaitFor = vbCrLf
            Else
                sWaitFor = "I/OK"
            End If
        Else
            sWaitFor = "I/OK"
        End If

        ' Clearing first puts the command in slot 0, so i captures the index that FillArray fills
        ' and AssembleWirelessCommand reads.
        ClearArrays()
        Dim i As Int16 = SelectedIdx 'initialization
        FillArray(cmd, val)
        errm = ""

        test = SendTCPmsg(AssembleWirelessCommand(i, isQuery), "%Z", Nothing, 15)
        If test Then
            If isAwait Then
                ' Reply timeout is the slot's wait plus 5; for example, a value "ab" gives a wait
                ' of 20 and a timeout of 25.
                If Not GoodResponse(frm, sWaitFor, CType(CDbl(aryWaitFor(i)) + 5, Int16)) Then errm = "No/bad response to cmd:val " & cmd & ":" & val
            Else
                Thread.Sleep(250)
            End If
        Else
            errm = "Failed to send cmd:val " & cmd & ":" & val
        End If

        If errm <> "" Then
            SendStatus(errm)
            LogThisIDE("Problem in SendWirelessCommand: " & errm, "", True, "ERROR")
            error_ = True
        End If

        Return Not (error_)

    End Function

    ''' <summary>
    ''' Empties the staging slots and rewinds SelectedIdx to 0 so the next FillArray starts a new
    ''' command list.
    ''' </summary>
    Public Sub ClearArrays()

        ' This procedure clears arrays.

        For i As Int16 = 0 To 24
            aryParam(i) = ""
            aryValue(i) = ""
            aryMinChars(i) = ""
            aryWaitFor(i) = ""
            aryWaitAfter(i) = ""
            aryResponse(i) = ""
        Next i

        SelectedIdx = 0

    End Sub

    ''' <summary>
    ''' Stages one command at SelectedIdx. The wait is the value length times ten, written by
    ''' appending "0": "" gives "0", which is raised to 10; "ab" gives 20; "abc" gives 30, which
    ''' exceeds 25 and becomes 255. The min-char count is 10 plus the lengths of param and val.
    ''' </summary>
    Public Sub FillArray(ByVal param As String, Optional ByVal val As String = "")

        Dim maxChars As String = CType(Len6(val), String) & "0"

        aryParam(SelectedIdx) = param
        aryValue(SelectedIdx) = val
        aryMinChars(SelectedIdx) = CType(10 + Len6(param) + Len6(val), String)

        If Conversion.Val(maxChars) > 25 Then maxChars = "255"
        If Conversion.Val(maxChars) < 10 Then maxChars = "10"

        aryWaitFor(SelectedIdx) = maxChars
        aryWaitAfter(SelectedIdx) = "15"

        ' Some commands override the computed wait and wait-after with fixed values; RP11 also
        ' pauses one second during staging.
        If param = "RP11" Then
            Thread.Sleep(1000)
            aryWaitFor(SelectedIdx) = "80"
            aryWaitAfter(SelectedIdx) = "30"
        End If

        If Left(param, 3) = "PI " Then
            aryWaitFor(SelectedIdx) = "20"
            aryWaitAfter(SelectedIdx) = "30"
        End If

        If param = "BDRF" Then
            aryWaitFor(SelectedIdx) = "40"
            aryWaitAfter(SelectedIdx) = "30"
        End If

        If Left(param, 3) = "UP:" Then
            aryWaitFor(SelectedIdx) = "250"
            aryWaitAfter(SelectedIdx) = "30"
        End If

        ' Advancing the index lets CreateCommArray stage several commands one after another.
        SelectedIdx = CType(SelectedIdx + 1, Int16)

    End Sub

    ''' <summary>
    ''' Builds the same frame layout as AssembleWirelessCommand, but the fifth field is always 05
    ''' and the raw param is hex-encoded with no AT prefix or terminator; for example, wait 20 and
    ''' wait-after 15 give "Z:1E7E00000505140F" followed by the hex of the param.
    ''' </summary>
    Public Function AssembleLanxV1EthernetCommand(idx As Int16) As String

        Dim cmd As String = "Z:"
        'Assemble the command (in NorviRel format)

        ' 1) Wait for x seconds (allow 10 seconds for column reassembly by CP9110 radio) before
        '   radio sends out newly-assembled packet.
        If Val(aryWaitFor(idx)) < 245 Then
            'If crlf / vbcrlf / I/OK is received by radio, stop waiting, send the packet and get ready for the next one.
            cmd = cmd & Right("00" & Hex(10 + Val(aryWaitFor(idx))), 2)
        Else
            cmd = cmd & "FF"
        End If

        ' 2) Terminate the command
        cmd = cmd & "7E"

        ' 3) Set the IP Address (assume 00.00)
        cmd = cmd & "0000"

        ' Set the protocol to UDP
        cmd = cmd & "05"

        ' send the command to the CP9110 radio
        cmd = cmd & "05"

        ' Wait x more seconds for response from NorviRel module before timing out
        cmd = cmd & Right("00" & Hex(Val(aryWaitFor(idx))), 2)

        ' Wait for the CP9110 to respond to the command
        cmd = cmd & Right("00" & Hex(Val(aryWaitAfter(idx))), 2)

        ' Put the AT+iCMD in HEX format (as they will be coming from the CP9110 radio in HEX format) 
        cmd = cmd & strtohex(aryParam(idx))

        Return cmd

    End Function

    ''' <summary>
    ''' Builds the "Z:" frame for one staged slot: the wait plus 10 (or FF), fixed bytes, then a
    ''' min-char byte or 02 for IsNorviRelRadio, the wait and the wait-after, all as two hex digits,
    ''' then the hex command text. For BDRF as a query on the other radio: 50, 14, 40 and 30 give
    ''' "Z:327E0000050E281E", then the hex of "AT+iBDRF?" and "0D".
    ''' </summary>
    Public Function AssembleWirelessCommand(ByVal idx As Int16, Optional query As Boolean = False) As String

        Dim cmd As String = "Z:"
        Dim cmdStr As String = ""

        If IsLongWait Then aryWaitFor(idx) = "250"
        'Assemble the command (in NorviRel format)

        ' 1) Wait for x seconds (allow 10 seconds for column reassembly by CP9110 radio) before
        '   radio sends out newly-assembled packet.
        If Val(aryWaitFor(idx)) < 245 Then
            'If crlf / vbcrlf / I/OK is received by radio, stop waiting, send the packet and get ready for the next one.
            cmd = cmd & Right("00" & Hex(10 + Val(aryWaitFor(idx))), 2)
        Else
            cmd = cmd & "FF"
        End If

        ' 2) Terminate the command
        cmd = cmd & "7E"

        ' 3) Set the IP Address (assume 00.00)
        cmd = cmd & "0000"

        ' Set the protocol to UDP
        cmd = cmd & "05"

        ' send the command to the CP9110 radio
        If IsNorviRelRadio() Then
            cmd = cmd & "02"
        Else
            cmd = cmd & Right("00" & Hex(Val(aryMinChars(idx))), 2)
        End If

        ' Wait x more seconds for response from NorviRel module before timing out
        cmd = cmd & Right("00" & Hex(Val(aryWaitFor(idx))), 2)

        ' Wait for the CP9110 to respond to the command
        cmd = cmd & Right("00" & Hex(Val(aryWaitAfter(idx))), 2)


        ' Put the AT+iCMD in HEX format (as they will be coming from the CP9110 radio in HEX format) 

        If IsNorviRelRadio() Then

            ' Writes the "at+rsi" prefix back into aryParam; the case-insensitive check stops a
            ' second assembly of the same slot from prefixing it twice.
            If UCase(Left(aryParam(idx), 6)) <> "AT+RSI" Then
                aryParam(idx) = "at+rsi" & aryParam(idx)
            End If

            If query Then
                cmdStr = aryParam(idx) & "?"
            Else
                If aryValue(idx) = "" Then
                    cmdStr = aryParam(idx)
                Else
                    cmdStr = aryParam(idx) & "=" & aryValue(idx)
                End If
            End If

            cmd = cmd & strtohex(cmdStr)
            ' Adds CRLF only if the encoded text does not already end with those two bytes.
            If Right(cmd, 4) <> "0D0A" Then
                cmd = cmd & "0D0A"
            End If

        Else
            If query Then

                cmdStr = "AT+i" & aryParam(idx) & "?"

            ElseIf (aryParam(idx) = "DSTR:") Then

                ' DSTR: already ends in a colon, so its value is appended directly with no "="
                ' between them.
                cmdStr = "AT+i" & aryParam(idx) & aryValue(idx)

            Else

                If aryValue(idx) = "" Then
                    cmdStr = "AT+i" & aryParam(idx)
                Else
                    cmdStr = "AT+i" & aryParam(idx) & "=" & aryValue(idx)
                End If
            End If
            ' ConnectOne commands end with CR only. NorviRel commands end with CRLF.
            cmd = cmd & strtohex(cmdStr) & "0D"

        End If

        Return cmd

    End Function

    ''' <summary>
    ''' True as soon as any character is =, ~, ?, : or comma; an empty string returns False.
    ''' </summary>
    Public Function ContainsConnOneDelim(ByVal text As String) As Boolean

        Dim i As Int16 = 0
        Dim s As String = ""

        Do While (i < text.Length)
            i += 1
            s = Mid(text, i, 1)
            If s = "=" Or s = "~" Or s = "?" Or s = ":" Or s = "," Then
                Return True
            End If
        Loop
        Return False

    End Function

    ''' <summary>
    ''' Status goes to the first open dialog in this order: connection status, SSID list, module
    ''' config; if none is open it goes to the main form's third status panel.
    ''' </summary>
    Public Sub SendStatus(ByVal msg As String)

        If bConnStatOpen Then
            frmConnStat.lblStatus.Text = msg
        ElseIf bSSIDlistOpen Then
            frmSSIDlist.lblStatus.Text = msg
        ElseIf NetwConfigOpen Then
            frmNetwModuleConfig.lblStatus.Text = msg
        Else
            frmMain.StatusBar.Panels.Item(2).Text = msg
        End If

    End Sub

    ''' <summary>
    ''' Finds the single connected lock, remembers its serial, and loads its feature byte.
    ''' Manufacturing mode returns before the network-state check. A state of 0 or 1 throws, and any
    ''' other value passes.
    ''' </summary>
    Public Sub NetworkEnabled()

        ' Manufacturing cannot require a Networked state because new locks are always
        ' activated.

        Dim s As String = GetConnectedLsn("Multiple locks are connected.", True)
        If s = "" Then Throw New Exception("Lock is either not connected or it is busy. Please try again.")
        _networkedLsn = s
        FeatureByte = modNorviRel.GetFeatureByte(s)
        If IsManufOpen Then Exit Sub
        Dim i As Int16 = GetNetStateFromSn(s)

        If i = 0 Then Throw New Exception("This lock is not network capable.")
        If i = 1 Then Throw New Exception("This lock's networking is disabled. You must enable networking via the Networked eLock Scheduler before you can communicate with a network module.")

    End Sub

    ''' <summary>
    ''' Order matters: NetworkEnabled, then optionally the "P" message, exclusive mode and a sync,
    ''' and only after that the power-on frame, whose form depends on the radio type. Any exception
    ''' sends an M0 mode request, shows the error and returns False.
    ''' </summary>
    Public Function TurnOnWireless(form As VB6Form, Optional sync As Boolean = True) As Boolean

        Try
            Dim cmd As String

            SendStatus("Seeking connected lock ...")
            NetworkEnabled() 'Throws error on not connected

            If sync Then
                SendTCPmsg("P", "", Nothing, 15)
                If Not GetExclusiveMode("", 9, True) Then Throw New Exception("Lock is either not connected or it is busy. Please try again.")
                SendStatus("Synchronizing with lock ...")
                If Not SyncWithLockServ(form) Then Throw New Exception("Sync failure.")
            End If

            SendStatus("Turn LAN module on ...")

            If IsNorviRelRadio() Then
                cmd = "Z:0A7E000703" & RpBaud & "01"
            Else
                cmd = "Z:0A7E000003"
            End If

            If Not SendTCPmsg(cmd, "%Z", Nothing, 15) Then Throw New Exception("Power-On problem.")
            If Not GoodResponse(form, "", 15) Then Throw New Exception("LS failed to acknowledge command.")

            ' A reply without "FE" at characters 6–7 is only logged as a warning; both paths
            ' report success.
            If Mid(form.Tag, 6, 2) <> "FE" Then
                LogThisIDE("LS error response to 7E+03 (PwrOn) cmd: " & form.Tag & " (may still be OK - continuing)", "", True, "WARNING")
                Return True
            End If
            Return True
        Catch ex As Exception
            SendModeRequest("M0", "", 2, True)
            FormHelper.ModalMsgError(ex)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Tries up to timeSpan + 1 = 10 break-in attempts with growing waits: t is 10 on the first try
    ''' and 20 + 5k afterwards, so k = 1 gives t = 25, tStr = "23" and wStr = "19". cmdArray picks
    ''' the command for each try, and the loop stops early when a reply containing "I/" arrives.
    ''' </summary>
    Public Function TryToConnect(form As VB6Form, Optional [on] As Boolean = True) As Boolean
        ' ping the lock service a number of different times until we get into command mode

        Dim retries As Boolean = False
        Try
            Dim k As Int16 = 0
            Dim t As Int16 ' timer value
            Dim tStr As String = ""
            Dim wStr As String = ""
            Dim minStr As String = ""
            Dim cmdArray(14) As Int16
            Dim wOnly As Int16 = 3
            Dim wB As Int16 = 5
            Dim wP As Int16 = 9
            Dim timeStart As Int16 = 20
            Dim timeSpan As Int16 = 9

            ' load the array with the commands and arguments
            cmdArray(0) = wB
            cmdArray(1) = wOnly
            cmdArray(2) = wB
            cmdArray(3) = wP
            cmdArray(4) = wOnly
            cmdArray(5) = wB
            cmdArray(6) = wP
            cmdArray(7) = wOnly
            cmdArray(8) = wB
            cmdArray(9) = wP
            cmdArray(10) = wOnly
            cmdArray(11) = wB
            cmdArray(12) = wOnly
            cmdArray(13) = wB


            ' With [on] False the module is assumed to be powered already, so only the
            ' exclusive-mode and sync steps run.
            If [on] Then
                If Not TurnOnWireless(form, True) Then Return False
                Thread.Sleep(3000)
            Else
                SendTCPmsg("P", "", Nothing, 15)
                Thread.Sleep(255)
                If Not GetExclusiveMode("", 9, True) Then Throw New Exception("SendMode M1 Failed")
                SendStatus("Synchronizing with lock...")
                If Not SyncWithLockServ(form) Then Throw New Exception("SyncWithLockServ = False")
            End If

            Do While (k <= timeSpan And retries = False)
                SendStatus("Set to command mode: Try " & (k + 1) & " of " & (timeSpan + 1))
                If k = 0 Then
                    t = 10
                Else
                    t = CType(timeStart + (k * 5), Int16)
                End If
                tStr = Right("00" & Hex(t + 10), 2)
                wStr = Right("00" & Hex(t), 2)
                minStr = "10"
                Select Case cmdArray(k)
                    Case 1
                        SendTCPmsg("Z:0B7E00000501050141", "%Z", Nothing, 15)
                        Thread.Sleep(250)
                        ' Now try to break in.  It may be in power save.
                        Dim cmd As String = "Z:" & tStr & "7E00000501" & wStr & minStr & "542B690D"
                        If SendTCPmsg(cmd, "%Z", Nothing, 15) Then
                            If GoodResponse(form, "I/", CType(t + 8, Int16)) Then retries = True
                        End If

                    Case 3
                        ' The reply to this command is awaited only for timing; it never sets
                        ' retries, so the loop goes on to the next try.
                        Dim cmd As String = "Z:" & tStr & "7E00000501" & wStr & minStr & "54410D"
                        ' Break in to command mode.
                        If SendTCPmsg(cmd, "%Z", Nothing, 15) Then
                            If GoodResponse(form, "A", CType(t + 8, Int16)) Then
                            End If
                        End If

                    Case 5
                        Dim cmd As String = "Z:" & tStr & "7E00000508" & wStr & minStr & "41542B690D"
                        If SendTCPmsg(cmd, "%Z", Nothing, 15) Then
                            If GoodResponse(form, "I/", CType(t + 8, Int16)) Then retries = True
                        End If

                    Case 7
                        SendTCPmsg("P", "", Nothing, 15)
                        Thread.Sleep(500)
                        SyncWithLockServ(form)

                    Case 9
                        Thread.Sleep(500)
                        If SendTCPmsg("Z:" & tStr & "7E00000501" & wStr & minStr & "2B2B2B", "%Z", Nothing, 15) Then
                            If GoodResponse(form, "I/", CType(t + 8, Int16)) Then retries = True
                        End If
                End Select
                k += 1

            Loop

            ' k has already advanced past the successful try, so k - 1 is the zero-based try that
            ' connected.
            If retries Then LogThisIDE("Connected to module on try # " & k - 1, "", True, "ERROR")

        Catch ex As Exception

            LogThisIDE(ex)

        End Try
        Return retries

    End Function

    ''' <summary>
    ''' After command mode is reached, and unless the connection-status dialog is open, the BDRF
    ''' setting is checked; if it is not 9, the full default command list from CreateCommArray is
    ''' sent through the module config form and the arrays are cleared again.
    ''' </summary>
    Public Function ConnectToConnOneRadio(form As VB6Form) As Boolean

        Try
            Application.UseWaitCursor = True
            Dim rtn As Boolean = TryToConnect(form, True)
            IsModuleConnected = True
            bKillAllTimers = True
            SendStatus("Set LAN module to command mode...")

            If Not rtn Then
                If IsWirelessModule Then
                    Throw New Exception("Failed to establish connection with WLAN module.")
                Else
                    Throw New Exception("Failed to establish connection with LAN module." & Environment.NewLine & Environment.NewLine &
                                        " If a network cable is connected to the ethernet module, disconnect it and try again.")
                End If
            End If

            If Not bConnStatOpen Then
                If Not BdrfOk(form) Then
                    LogThisIDE("NOT BDRF_OK: Calling CreateCommArray", "", True, "ERROR")
                    CreateCommArray(True)
                    frmNetwModuleConfig.SendCommandArrayToWireless()
                    ClearArrays()
                End If
            End If

            Return True

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            Application.UseWaitCursor = False
            SendStatus("")
            bKillAllTimers = False
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Queries BDRF at most twice and succeeds only when the cleaned reply is exactly "9", the same
    ''' value CreateCommArray writes. The staging arrays are cleared both before and after.
    ''' </summary>
    Public Function BdrfOk(form As VB6Form) As Boolean

        ClearArrays()
        Dim i As Int16 = SelectedIdx
        FillArray("BDRF", "")
        Dim v As String
        Dim ok As Boolean
        Dim j As Int16

        Do Until (ok Or j >= 2)
            If SendTCPmsg(AssembleWirelessCommand(i, True), "%Z", Nothing, 15) Then
                If GoodResponse(form, "I/O", CType(CDbl(aryWaitFor(i)) + 5, Int16)) Then
                    v = FormatTag(CType(form.Tag, String))
                    If v = "9" Then ok = True
                End If
            End If
            j += 1
        Loop
        XLog("After " & j & " tries: TEST_BDRF is " & ok & " sResult: " & v, "", "DEBUG")
        ClearArrays()
        Return ok

    End Function

    ''' <summary>
    ''' The message carries a new GUID, so only a reply to this specific request can contain it.
    ''' </summary>
    Public Function SyncWithLockServ(form As VB6Form) As Boolean
        ' the sync checks for the ability to communicate with the lockservice by
        ' setting a string with a random value on the lockservice side and then searching for
        ' that random string

        Dim sMsg As String = "Z:SYNC" & Guid.NewGuid.ToString
        Dim fStr As String
        DoEvents6()
        ' Clearing the tag first keeps a stale reply from a previous command from passing the echo
        ' check.
        form.Tag = ""
        If SendTCPmsg(sMsg, "%Z", Nothing, 15) Then

            If GoodResponse(form, "", 15) Then
                fStr = CType(form.Tag, String)
                If InStr(1, fStr, sMsg) > 0 Then
                    Return True
                Else
                    LogThisIDE("In SyncWithLockServ: Echo failed in " & form.Name & vbCrLf & "   sMsgSent: " & sMsg & vbCrLf & "   sMsgRcvd: " & fStr, "", True, "ERROR")
                End If
            Else
                LogThisIDE("SyncWithLockServ: GoodResponse failed.", "", True, "ERROR")
            End If
        Else
            LogThisIDE("SyncWithLockServ: SendTCPmsg failed.", "", True, "ERROR")
        End If
        Return False

    End Function

    ''' <summary>
    ''' Stages the default module settings in a fixed order, with FD first when requested; FLW is
    ''' added only when bit value 4 of ConnectedLockType is clear.
    ''' </summary>
    Public Sub CreateCommArray(Optional fd As Boolean = True)
        ' FD is only done as an option for create, since it is less dangerous when
        ' reverting ethernet/wireless

        ClearArrays()
        If fd Then FillArray("FD", "")

        FillArray("BDRF", "9")
        FillArray("DSTR:", "\x1C")
        FillArray("WLPS", "5")
        FillArray("LATI", "5440")
        FillArray("AWS", "0")
        FillArray("MTTF", "1")
        FillArray("FCHR", "\xFF")
        FillArray("SNSI", "9")
        FillArray("HIF", "1")
        If (ConnectedLockType And 4) = 0 Then FillArray("FLW", "1")

    End Sub

    ''' <summary>
    ''' Builds a frame with the wait plus 10 (or FF), the fixed bytes 08 and 200, and the AT+i
    ''' command ended by CR; for example, DOWN with wait 30 gives "Z:287E000005081EC8" followed by
    ''' the hex of "AT+iDOWN" and "0D".
    ''' </summary>
    Public Function AssembleEnd(cmd As String, wait As Int16) As String
        Dim pStr As String = "Z:"
        Dim qStr As String = ""

        If wait < 245 Then
            pStr &= Right("00" & Hex(10 + wait), 2)
        Else
            pStr &= "FF"
        End If
        pStr &= "7E"    ' lockservice pound command
        pStr &= "0000"
        pStr &= "05"    ' lan module
        pStr &= Right("00" & Hex(8), 2)
        pStr &= Right("00" & Hex(wait), 2)
        pStr &= Right("00" & Hex(200), 2)
        qStr = "AT+i" & cmd
        XLog("Assembled: " & qStr, "", "DEBUG")
        pStr &= strtohex(qStr) & "0D"
        Return pStr

    End Function

    ''' <summary>
    ''' Exceptions are swallowed here so disconnect never raises; the wait cursor is restored in the
    ''' Finally either way.
    ''' </summary>
    Public Sub DisconnectFromWireless(form As VB6Form)
        ' Wireless/ethernet disconnect:
        ' -- if ConnectOne radio, send DOWN command, then PWR OFF

        Try
            Application.UseWaitCursor = True
            SendStatus("Closing connections...")
            If modNorviRel.IsConnOneRadio() Then
                ' ConnectOne modules get DOWN before the power-off command. NorviRel modules go
                ' straight to power-off.
                SendTCPmsg(AssembleEnd("DOWN", 30), "%Z", Nothing, 15)
                ' A missing "I/OK" to DOWN is only logged, and the power-off still follows.
                If Not GoodResponse(form, "I/OK", 45) Then
                    LogThisIDE("iDOWN response: " & FormatTag(CType(form.Tag, String)), "", True, "ERROR")
                End If
            End If
            ' Power-off and release of exclusive mode run for both radio types, after which the
            ' session flags are cleared.
            SendTCPmsg("Z:0A7E000004", "%Z", Nothing, 15)
            SendModeRequest("M0", ExclusiveLsn, 3, False)
            SendStatus("Ready")
            bKillAllTimers = False
            IsModuleConnected = False
        Catch ex As Exception
        Finally
            Application.UseWaitCursor = False
        End Try

    End Sub

    ' ETHERNET / IP Commands 

    Public Function ConnectToLanxV1Ethernet(ByVal form As VB6Form, Optional mode As String = "") As Boolean

        ' mode is PAS_THRU unless otherwise stated
        IsModuleConnected = True
        bKillAllTimers = True
        ' The timer suppression set above is undone in the Finally, while a failure only shows the
        ' error and returns False.
        Try
            NetworkEnabled()
            SendTCPmsg("P", "", Nothing, 15)
            SendStatus("Seeking connected lock...")
            If Not GetExclusiveMode("", 9, True) Then Throw New Exception("Exclusive mode failed")
            SendStatus("Synchronizing with lock...")
            If Not SyncWithLockServ(form) Then Throw New Exception("Sync failed")

            SendStatus("Activate ethernet module...")
            SendTCPmsg("Z:B27E000003A601", "%Z", Nothing, 15)
            GoodResponse(form, "", 70)

            ' Unlike TurnOnWireless, a reply without "FE" at characters 6–7 is treated as fatal
            ' here.
            If Mid(form.Tag, 6, 2) <> "FE" Then Throw New Exception("Bad response to TURN ON")

            ' Any non-empty mode selects monitor mode ("z" picks one of the two frames, any other
            ' value the other) and expects "0>"; an empty mode enters command mode through the
            ' "Press Enter" prompt and then the "***" reply.
            If Not mode = "" Then
                SendStatus("Place module in Monitor mode...")
                If mode = "z" Then
                    SendTCPmsg("Z:B27E0000060C50107A", "%Z", Nothing, 15)
                Else
                    SendTCPmsg("Z:B27E0000060C501079", "%Z", Nothing, 15)
                End If
                If Not GoodResponse(form, "0>", 70) Then Throw New Exception("Bad response to MonitorMode: " & mode)
            Else
                SendStatus("Place module in command mode...")
                SendTCPmsg("Z:B27E0000060C501078", "%Z", Nothing, 15)
                If Not GoodResponse(form, "Press Enter", 70) Then Throw New Exception("Bad response to 'xxxxxx'")

                SendStatus("Prepare to send commands...")
                Thread.Sleep(1000)
                SendTCPmsg("Z:B27E00000514500A0D", "%Z", Nothing, 15)
                If Not GoodResponse(form, "***", 110) Then Throw New Exception("Bad response to 'Press Enter'")

                If Mid(form.Tag, 6, 2) <> "FE" Then Throw New Exception("Response to 'Enter' reports error")
            End If

            SendStatus("Connected to Module")
            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            bKillAllTimers = False

        End Try
        Return False

    End Function

    ''' <summary>
    ''' Sends the same power-off frame as the wireless disconnect, but without a status message or
    ''' wait cursor, and passes 0 instead of 3 to the mode request.
    ''' </summary>
    Public Sub DisconnectFromEthernet()

        SendTCPmsg("Z:0A7E000004", "%Z", Nothing, 15)
        SendModeRequest("M0", ExclusiveLsn, 0, False)
        IsModuleConnected = False
        bKillAllTimers = False

    End Sub

End Module
