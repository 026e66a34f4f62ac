' Runs a line-based TCP text exchange with a local or remote lock server through Winsock controls,
' and turns the replies into shared module state and form updates. SendTCPmsg opens or reopens the
' socket through OpenTCPsock and EstablishSocket, writes one command, and can pump events until
' ProcessTcpData handles a reply line with the expected prefix and clears the shared _wait flag.
' ProcessTcpData reads received text from Buff one line at a time with PopOneLine and routes each
' line by its first two characters. Lines can fill the parallel LocksSn/LocksStatus/LocksDesc
' arrays, set ModeState bits, update the progress counters, raise error flags or set form Tag
' values. Higher-level calls such as SendModeRequest, GetConnectedLsn and SetLockToTalk first
' choose one connected lock, then send a request and poll that shared state for the result.
Imports System.Threading
Imports DorteTia.VB6Library
Imports ZenteBex.lvCred
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.VB6Winsock

Module ModTCP
    'LockServ USB common messages
    Public Const MsgLockDenied As String = " has been DENIED."
    Public Const MsgNewUploadWait As String = "THIS MAY TAKE A WHILE..."
    Public Const MsgWaitForData As String = "Please wait as data transfers ..."
    Public Const MsgChangesPeding As String = "Changes Pending"
    ''' <summary>
    ''' PickedLsn holds the serial that SetLockToTalk last sent a "T " command for, and
    ''' SelectLockFromList returns it. ExclusiveLsn is cleared at the start of every SendModeRequest
    ''' and when no lock is found, and is set only after an M1 or M3 request is sent.
    ''' </summary>
    Public LsPort As String = ""
    Public PickedLsn As String = ""
    Public ExclusiveLsn As String = ""
    ''' <summary>
    ''' The reply prefix SendTCPmsg is waiting for; empty means nothing is awaited. ProcessTcpData
    ''' compares each received line against it and clears it once the reply is complete.
    ''' </summary>
    Private _prefixExpected As String = ""
    ''' <summary>
    ''' Progress pair parsed from "%I" lines by StoreLockServProgress. SendModeRequest resets it to
    ''' 0/100 and watches for changes, and an LsEnd of 0 makes it leave progress mode.
    ''' </summary>
    Public LsProgress As Int16
    Public LsEnd As Int16
    Public Event TcpMsg(ByVal arg As TcpEvent)
    Public Event ProxScanned(ByVal scan As String)
    Public Event BcpStatusChanged(scan As String)
    ''' <summary>
    ''' Receive buffer read by PopOneLine; unfinished trailing text stays here until its line
    ''' terminator arrives.
    ''' </summary>
    Public Buff As String = ""
    ''' <summary>
    ''' Two-step refresh flags used by ShowConnectedOnStatusBar: a pending request becomes due while
    ''' changes are pending, and runs once when the lock next shows In Sync.
    ''' </summary>
    Public ArRefreshDo As Boolean
    Public ArRefreshPending As Boolean
    ''' <summary>
    ''' _busy stops ProcessTcpData from running again while it is already running, for example
    ''' through DoEvents6 in a handler. _wait stays True until the awaited reply arrives or
    ''' SendTCPmsg's Finally block resets it.
    ''' </summary>
    Private _busy As Boolean
    Private _wait As Boolean
    ''' <summary>
    ''' Parallel arrays that share one index per device line; ClearUnitsArrays always leaves them
    ''' one element long, so UBound6 never sees an empty array.
    ''' </summary>
    Public LocksSn() As String
    Public LocksStatus() As String
    Public LocksDesc() As String

    'USB exclusive mode
    Public Const CmdEclusiveModeOn As String = "Z:207F000001"
    Public Const CmdEclusiveModeOff As String = "Z:207F000000"

    ''' <summary>
    ''' Bit set built by SetModeState from "%M" replies ("0"→1, "1"→2, "2"→4, "3"→8); only
    ''' SendModeRequest zeroes it.
    ''' </summary>
    Public ModeState As Byte

    'Errors
    Public ErrFlag As Boolean
    Public ErrFlagText As String = ""

    Public ConnectedLockType As Byte

    Public Sub CloseTCPsock(sock As Winsock)
        ' Winsock state 0 is closed, so Close is only called on a socket that is open, connecting
        ' or in error.
        If sock.State6 <> 0 Then sock.Close()
    End Sub

    Public Sub EstablishSocket(ByRef sock As Winsock)
        Dim iCount As Int16

        ' State 7 means the socket is already connected, in which case nothing is done and no
        ' greeting is sent.
        If Not sock.State6 = 7 Then
            CloseTCPsock(sock)
            sock.Connect()

            ' Polls at most five times at 300 ms (iCount passes 4), and stops early on state 7
            ' (connected) or 9 (error), so one attempt takes about 1.5 s.
            Do
                DoEvents6()
                iCount += 1
                Thread.Sleep(300)
                'state = 7 means connected
            Loop While Not ((sock.State6 = 7) Or (sock.State6 = 9) Or (iCount > 4))

            If sock.State6 = 7 Then
                ' The "LV" greeting goes through SendTCPmsg, which reopens through OpenTCPsock;
                ' because the state is now 7, that nested EstablishSocket returns at once without
                ' looping.
                SendTCPmsg("LV", "", sock, 15)
                If sock.RemoteHost = "127.0.0.1" Then
                    modGlobal.HaltLockServUsbPolling(True)
                    ' This "#USB" send passes no socket, so it goes out on frmMain.WinsockSnap
                    ' rather than necessarily on sock.
                    SendTCPmsg("#USB", , , 15)
                End If
            Else
                CloseTCPsock(sock)
            End If
        End If
    End Sub

    Public Function OpenTCPsock(ByRef sock As Winsock) As Int32
        Dim iCount As Int16
        Dim bLsSpawned As Boolean
        EstablishSocket(sock)

        ' When the first attempt fails against the loopback host, the server process is started
        ' and up to seven further attempts follow at about one second each. A remote host gets the
        ' retries without a launch.
        If sock.State6 <> 7 Then
            If sock.RemoteHost = "127.0.0.1" Then
                LaunchLockServ()
                bLsSpawned = True
            End If

            ' With LsNoConnect set there are no retries, and the state from the single attempt is
            ' returned.
            If Not Constant.LsNoConnect Then
                iCount = 0

                Do
                    Thread.Sleep(1000)
                    EstablishSocket(sock)

                    iCount += 1
                    DoEvents6()
                Loop Until ((sock.State6 = 7) Or (iCount > 6) Or (sock.State6 = 9))

                ' Polling is halted only when this call both started the server and then
                ' connected.
                If bLsSpawned AndAlso sock.State6 = 7 Then modGlobal.HaltLockServUsbPolling(True)
            End If
        End If

        'Connected 7
        Return sock.State6
    End Function

    ''' <summary>
    ''' Returns True only when the lock was chosen, the request was sent, and either no wait was
    ''' asked for or the expected ModeState bits arrived before the timeout without a checked error.
    ''' </summary>
    Public Function SendModeRequest(mode As String, Optional ByVal lsn As String = "",
        Optional wait As Int16 = 9, Optional ByVal ignoreError As Boolean = False) As Boolean
        Dim strMsg As String
        Dim bLtT As Boolean
        Dim iModeCheck As Byte
        Dim bCheckErr As Boolean
        Dim bIsLttClosed As Boolean
        Try
            ' The Finally block's DecrKillUSBTimer matches this call on every path, including
            ' exceptions.
            IncrKillUSBTimer()
            strMsg = ""
            ExclusiveLsn = ""
            If SetLockToTalk(lsn) Then
                ' iModeCheck is the set of ModeState bits that must all be present. For example,
                ' M2 needs 5 = bits 1 and 4 ("%M" replies 0 and 2), and M3 needs 10 = bits 2 and
                ' 8. M8, or any unlisted mode, leaves it 0, so the bit test passes on the first
                ' loop pass. bLtT set means no bare "T" is sent in Finally.
                Select Case mode
                    Case "M0"
                        iModeCheck = 1
                        strMsg = "Dropping PC control mode ..."
                    Case "M1"
                        iModeCheck = 2
                        bLtT = True
                        strMsg = "Requesting PC control mode ..."
                    Case "M2"
                        iModeCheck = 5
                        If ignoreError = False Then bCheckErr = True
                        strMsg = MsgWaitForData
                    Case "M3"
                        iModeCheck = 10
                        bLtT = True
                        If ignoreError = False Then bCheckErr = True
                        strMsg = MsgWaitForData
                    Case "M8"
                        bLtT = True
                        If ignoreError = False Then bCheckErr = True
                        strMsg = MsgWaitForData
                End Select
                ' Cleared before sending so that only replies to this request can set the bits or
                ' the error flag that the loop checks.
                ModeState = 0
                ErrFlag = False
                bIsLttClosed = False
                ErrFlagText = ""
                If SendTCPmsg(mode, "M:") Then
                    If mode = "M1" Or mode = "M3" Then
                        ExclusiveLsn = PickedLsn
                    End If
                    'Wait for response
                    If wait > 0 Then
                        Dim iVerify As Int16
                        Dim idxProgress As Int16 = 1
                        Dim iSecs As Int16
                        ' Each pass sleeps 150 ms; iVerify counts 0..10, so iSecs or idxProgress
                        ' advances once every 11 passes, about 1.65 s. With the default wait of 9,
                        ' idxProgress goes from 1 to 9 in about 13 s when no server progress
                        ' arrives.
                        Const classicIntervalMillisec As Integer = 150
                        LsEnd = 100
                        LsProgress = 0
                        Dim tProg As Int16 = LsProgress
                        Dim tProgEnd = LsEnd

                        ' When ShowLockAction has already put the new-lock upload notice in panel
                        ' 2, an empty message is passed to the progress bar instead.
                        If InStr(My.Forms.frmMain.StatusBar.Panels(2).Text,
                                 MsgNewUploadWait) > 0 Then strMsg = ""

                        InitPBar(LsEnd, strMsg)

                        Dim bDone As Boolean
                        Dim bProg As Boolean = True
                        Dim bProgChange As Boolean
                        Dim bProgEndChange As Boolean

                        ' Two modes. While "%I" progress keeps changing, the bar follows
                        ' LsProgress/LsEnd and the timeout counter is paused. After iSecs passes 2
                        ' (about 5 s without change) it falls back to the timeout scale of wait.
                        Do
                            If Not LsProgress = tProg AndAlso LsProgress > 0 Then
                                tProg = LsProgress
                                bProgChange = True
                            Else
                                bProgChange = False
                            End If

                            If Not LsEnd = tProgEnd Then
                                tProgEnd = LsEnd
                                ' An LsEnd of 0 from the server ends progress mode at once.
                                If LsEnd > 0 Then
                                    bProgEndChange = True
                                Else
                                    bProgEndChange = False
                                    bProgChange = False
                                    bProg = False
                                End If
                            Else
                                bProgEndChange = False
                            End If

                            If bProgChange Or bProgEndChange Then
                                iSecs = 0
                                bProg = True
                            Else
                                If bProg And iSecs > 2 Then
                                    bProg = False
                                End If
                            End If

                            If bProg Then
                                If bProgEndChange Then InitPBar(LsEnd, strMsg)
                                If bProgChange Then SetPBar(LsProgress + 1)
                            Else
                                ' Rescales the bar to the timeout scale only on the first pass
                                ' after leaving progress mode.
                                If Not My.Forms.frmMain.ProgressBar1.Max = wait Then
                                    InitPBar(wait, strMsg)
                                    SetPBar(idxProgress)
                                End If

                                If iVerify = 0 Then
                                    ' The USB check runs only on the pass where iVerify has just
                                    ' been reset and idxProgress is a multiple of 4. A lost link
                                    ' forces bCheckErr on, so it ends the wait even when
                                    ' ignoreError is True.
                                    If idxProgress Mod 4 = 0 Then
                                        If Not IsUsbAttached() Then
                                            ErrFlag = True
                                            bCheckErr = True
                                            ErrFlagText = "Lost USB connection while awaiting SendModeRequest confirmation..."
                                        End If
                                    End If
                                End If

                                ' Reaching wait ends the loop as a timeout; bIsLttClosed is then
                                ' reported as a failure below.
                                If idxProgress >= wait Then
                                    bIsLttClosed = True
                                Else
                                    If iVerify = 0 Then SetPBar(idxProgress)
                                End If
                            End If

                            Thread.Sleep(classicIntervalMillisec)

                            If iVerify > 9 Then
                                iVerify = 0
                                If bProg Then
                                    iSecs += 1
                                Else
                                    idxProgress += 1
                                End If
                            Else
                                iVerify += 1
                            End If
                            DoEvents6()
                            ' Exit rule: all required mode bits are present, or the timeout was
                            ' reached, or a checked error occurred.
                            If ((ModeState And iModeCheck) = iModeCheck) _
                                Or (bIsLttClosed) _
                                Or (ErrFlag = True And bCheckErr = True) Then
                                bDone = True
                            End If
                        Loop Until bDone = True

                        ClosePBar()

                        ' And binds tighter than Or, so this reads bIsLttClosed Or (ErrFlag And
                        ' bCheckErr); either one gives False.
                        If bIsLttClosed Or ErrFlag And bCheckErr = True Then
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ' M0 and M2 always end with a bare "T" here, whatever the outcome; M1, M3 and M8 do
            ' not.
            If bLtT = False Then SendTCPmsg("T")
            DecrKillUSBTimer()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Fire-and-forget send on WinsockSnap: no prefix is awaited, and _prefixExpected and _wait are
    ''' left untouched.
    ''' </summary>
    Public Sub JustSendTcpMsg(cmd As String)
        Dim sock As Winsock = My.Forms.frmMain.WinsockSnap
        If OpenTCPsock(sock) = 7 Then
            sock.SendData(cmd & vbCrLf)
            RaiseEvent TcpMsg(New TcpEvent(cmd, TcpEventType.Sent))
        End If
    End Sub

    ''' <summary>
    ''' True means the command was written; it does not mean the awaited reply arrived. The wait
    ''' just runs out after timeout × 100 ms.
    ''' </summary>
    Public Function SendTCPmsg(cmd As String, Optional ByVal waitFor As String = "",
        Optional ByRef winsock As Winsock = Nothing, Optional ByVal timeout As Integer = 15) As Boolean

        Dim iCount As Int16

        Try
            'For Norvirel manufacturing-----------------------------------------------------------
            If Constant.LsNoConnect = True Then Return True
            If winsock Is Nothing Then winsock = My.Forms.frmMain.WinsockSnap

            _prefixExpected = ""
            ' For a "%Z" request outside long-response mode, the Tag of the first open form in
            ' this order is cleared, so that the form sees only the reply ProcessTcpData writes
            ' there next.
            If Left(waitFor, 2) = "%Z" And LongResponseMode = False Then
                If bSSIDlistOpen Then
                    My.Forms.frmSSIDlist.Tag = ""
                ElseIf bConnStatOpen Then
                    My.Forms.frmConnStat.Tag = ""
                ElseIf NetwConfigOpen Then
                    My.Forms.frmNetwModuleConfig.Tag = ""
                ElseIf IsManufOpen Then
                    My.Forms.frmManufacturer.Tag = ""
                ElseIf bScanParamsOpen Then
                    My.Forms.frmScanParams.Tag = ""
                ElseIf IsBcpOpen Then
                    My.Forms.frmBatchCodeProgrammer_Gen3.Tag = ""
                ElseIf CalibratorOpen Then
                    My.Forms.frmTempCalibrator.Tag = ""
                End If
            End If
            '------------------------------------------------------------------------------------

            If OpenTCPsock(winsock) = 7 Then
                ' The prefix is set before sending so that a fast reply handled during the
                ' following DoEvents6 calls is still matched.
                _prefixExpected = waitFor
                _wait = True

                winsock.SendData(cmd & vbCrLf)
                RaiseEvent TcpMsg(New TcpEvent(cmd, TcpEventType.Sent))

                If _prefixExpected = "" Then
                    DoEvents6()
                Else
                    iCount = 0

                    ' The default timeout of 15 gives about 1.6 s: one 100 ms sleep plus up to
                    ' fifteen 100 ms polls, ending early once ProcessTcpData clears _wait.
                    Thread.Sleep(100)

                    Do While _wait And iCount < timeout
                        Thread.Sleep(100)
                        DoEvents6()
                        iCount += 1
                    Loop
                End If
                Return True
            Else
                XLog("OpenTCPsock(sockIn) <> 7 in SendTCPmsg while sending: " & cmd, "", "DEBUG")
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ' Always reset, so a late reply arriving after a timeout or exception cannot be
            ' matched to a later command.
            _prefixExpected = ""
            _wait = False
        End Try

        Return False
    End Function

    Public Sub ClearUnitsArrays()
        ' ReDim (0) leaves one empty slot in each array, so index 0 exists before the first device
        ' line is stored.
        ReDim LocksSn(0)
        ReDim LocksStatus(0)
        ReDim LocksDesc(0)
    End Sub

    Public Sub SetDeviceList()
        Dim strToken As String = ""
        Dim iStrPos1 As Int16
        Dim iStrPos2 As Int16
        Dim iList As Int16

        ClearUnitsArrays()

        ' byteUSBstatus is rebuilt only from the lines parsed here, combined with Or.
        byteUSBstatus = UsbType.NoUsb

        ' Reads consecutive "L:" lines from the front of Buff. It stops at the first line without
        ' that prefix or after the "L:END" line, which is consumed.
        Do Until Not Left(Buff, 2) = "L:"
            'get local TCP buffer
            strToken = PopOneLine()
            strToken = Mid(strToken, 3)

            If Left(strToken, 3) = "END" Then Exit Do
            ' "oldUSB" is tested first because it also contains "USB". The search starts at
            ' character 18, past the text at the front of the line.
            If InStr(18, strToken, "oldUSB") > 0 Then
                byteUSBstatus = byteUSBstatus Or UsbType.OldUsb
            ElseIf InStr(18, strToken, "USB") > 0 Then
                byteUSBstatus = byteUSBstatus Or UsbType.NewUsb
            ElseIf InStr(18, strToken, "COM") > 0 Then
                byteUSBstatus = byteUSBstatus Or UsbType.BothUsb
            End If

            ' Lines containing a run of dashes are separators and are not stored.
            If InStr(1, strToken, "----------------") = 0 Then
                'add items to SN array if not the system devices
                If iList > 0 Then
                    ReDim Preserve LocksSn(iList)
                    ReDim Preserve LocksStatus(iList)
                    ReDim Preserve LocksDesc(iList)
                End If

                ' The fields are split by spaces: "A B C D" gives status "A", serial "B" and
                ' description "C D".
                iStrPos1 = InStr(1, strToken, " ")
                iStrPos2 = InStr(iStrPos1 + 1, strToken, " ")
                LocksSn(iList) = Mid(strToken, iStrPos1 + 1, iStrPos2 - iStrPos1 - 1)
                LocksStatus(iList) = Left(strToken, iStrPos1 - 1)
                LocksDesc(iList) = Mid(strToken, iStrPos2 + 1)

                'increment storage array index
                iList += 1
            End If
        Loop
    End Sub

    Public Function GetConnectedSnFirst() As String
        Dim sRet = ""
        Try
            ' Same rule as GetConnectedLsn: the first entry whose description mentions USB or COM
            ' and whose serial is not empty. Any exception ends the search with "".
            For intIdx As Int16 = 0 To UBound6(LocksSn, 1)
                If InStr(1, LocksDesc(intIdx), "USB") > 0 Or InStr(1, LocksDesc(intIdx), "COM") > 0 Then
                    If Not LocksSn(intIdx) = "" Then Return LocksSn(intIdx)
                End If
            Next
        Catch ex As Exception

        End Try
        Return sRet
    End Function

    Public Function GetConnectedLsn(Optional ByVal selectMsg As String = "Multiple locks are connected.",
                                    Optional ByVal allowSelect As Boolean = True) As String
        Dim iDoTries As Int16
        Dim iMaxTries As Int16 = 2
        Dim iSnArr As Int16
        Dim iWaitTime As Int16
        Dim iUsbCt As Int16
        Dim iUsbIdx As Int16

        Dim sn = ""

        Try
            IncrKillUSBTimer()
            ' At most two rounds. Each waits (try+1)² × 100 ms after each send, so 100 ms then 400
            ' ms, and rounds stop early once a serial is found.
            Do Until iDoTries >= iMaxTries Or (Not sn = "")
                ' Cleared each round so that a list from an earlier round is not counted again;
                ' the "L:" reply refills the arrays through ProcessTcpData and SetDeviceList.
                ClearUnitsArrays()
                iWaitTime = (iDoTries + 1) * (iDoTries + 1) * 100

                SendTCPmsg("P")
                Thread.Sleep(iWaitTime)

                If SendTCPmsg("L", "L:") Then
                    Thread.Sleep(iWaitTime)

                    iSnArr = UBound6(LocksSn, 1)
                    iUsbCt = 0
                    iUsbIdx = 0

                    For intIdx As Int16 = 0 To iSnArr
                        If InStr(1, LocksDesc(intIdx), "USB") > 0 Or InStr(1, LocksDesc(intIdx), "COM") > 0 Then
                            iUsbCt += 1
                            iUsbIdx = intIdx
                        End If
                    Next

                    ' Exactly one USB/COM entry is taken directly; with none, the next round is
                    ' tried. An entry with an empty serial leaves sn empty, so that round also
                    ' retries.
                    If iUsbCt = 1 Then
                        sn = LocksSn(iUsbIdx)
                    ElseIf iUsbCt > 1 Then
                        ' With several entries, the user is asked only when selection is allowed
                        ' and no lock is picked yet; otherwise a notice is shown and the search
                        ' stops with "".
                        If allowSelect AndAlso PickedLsn = "" Then
                            sn = SelectLockFromList(selectMsg)
                        Else
                            FormHelper.ModalMsgInfo(
                                "Multiple connected locks detected. Unplug locks you do not wish to program.")
                            Exit Do
                        End If
                    End If
                End If
                iDoTries += 1
            Loop
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            DecrKillUSBTimer()
        End Try
        Return sn
    End Function

    ''' <summary>
    ''' Removes one line from the front of Buff. Example: "OK" CR LF "L:END" CR LF returns "OK" and
    ''' leaves "L:END" CR LF. Returns "" and leaves Buff unchanged past its leading separators when
    ''' no CR or LF is present yet, so a partial line waits for more data.
    ''' </summary>
    Public Function PopOneLine() As String
        Dim iEndPos As Int16
        Dim iCrEndPos As Int16
        Dim iLfEndPos As Int16
        Dim s As String

        s = Left(Buff, 1)
        While (s = vbCr Or s = vbLf Or s = " ") And Buff <> ""
            Buff = Mid(Buff, 2)
            s = Left(Buff, 1)
        End While

        iCrEndPos = InStr(1, Buff, vbCr)
        iLfEndPos = InStr(1, Buff, vbLf)

        ' The line ends at whichever of CR or LF comes first, so CR LF, a lone LF or a lone CR all
        ' work.
        If iLfEndPos = 0 Then
            iEndPos = iCrEndPos
        ElseIf iCrEndPos = 0 Then
            iEndPos = iLfEndPos
        Else
            If iLfEndPos > iCrEndPos Then
                iEndPos = iCrEndPos
            Else
                iEndPos = iLfEndPos
            End If
        End If

        If iEndPos = 0 Then
            PopOneLine = ""
        Else
            PopOneLine = Trim(Left(Buff, iEndPos - 1))
            Buff = Right(Buff, Len6(Buff) - iEndPos)
            s = Left(Buff, 1)

            ' Leading CR, LF and spaces of the next line are stripped, so callers can check
            ' Left(Buff, 2) for the next prefix.
            While (s = vbCr Or s = vbLf Or s = " ") And Buff <> ""
                Buff = Mid(Buff, 2)
                s = Left(Buff, 1)
            End While
        End If
    End Function

    Private Function LockInSync(sn As String) As Boolean
        ' A lock counts as in sync when its record-type-1 row has PollTime at or after UpdateTime.
        ' Single quotes in the serial are doubled so the SQL literal stays intact.
        Return (Utility.GetSqlScalar("SELECT COUNT(*) FROM lsLocks WHERE Recordtype = 1 AND PollTime >= UpdateTime AND LockSN = '" & Replace(sn, "'", "''") & "'") > 0)
    End Function

    Public Sub ShowConnectedOnStatusBar()
        If TypeOf FormHelper.GetTopForm() Is View.Forms.MainExperimentalForm Then
            Exit Sub
        End If

        Dim iArUbound As Int16
        Dim iIdx As Int16
        Dim strLockSn As String = ""
        Dim strLockName As String = ""
        Dim strLockNameDb As String = ""
        Dim strLockNameDbNext As String = ""
        Dim strLockSync As String = ""
        Dim bFoundIt As Boolean
        Dim strCurrConnString As String = ""

        On Error GoTo errHandler
        If IsUnloading Then Exit Sub

        strCurrConnString = My.Forms.frmMain.rtbStatus.Text

        iArUbound = UBound6(LocksSn, 1)
        iIdx = 0
        bFoundIt = False

        ' Uses the first USB/COM entry with a serial, as GetConnectedSnFirst does. An error on one
        ' entry goes to errHandler2, which moves on to the next index.
        Do Until iIdx > iArUbound Or bFoundIt = True
            On Error GoTo errHandler2

            If InStr(1, LocksDesc(iIdx), "USB") > 0 Or InStr(1, LocksDesc(iIdx), "COM") > 0 Then
                If Not LocksSn(iIdx) = "" Then
                    bFoundIt = True
                    strLockSn = LocksSn(iIdx)

                    strLockName = modGlobal.GetLockName(strLockSn, False)
                    ' A serial with no stored name is shown as "Unknown" and is never checked for
                    ' sync.
                    If strLockName = "" Then
                        strLockSync = "Unknown"
                    Else
                        If LockInSync(strLockSn) Then
                            strLockSync = "In Sync"

                            If ArRefreshDo Then
                                ArRefreshDo = False
                                RefreshFrmLuTab("2")
                                RefreshFrmRwTab("1")
                            End If
                        Else
                            strLockSync = MsgChangesPeding

                            If ArRefreshPending Then
                                ArRefreshPending = False
                                ArRefreshDo = True
                            End If
                        End If
                    End If

                    ' The text is built as "Connected to " (13 characters) + name + " : " +
                    ' status. GetRtbStatusName and the colon test below depend on the name
                    ' starting at character 14.
                    My.Forms.frmMain.rtbStatus.Text = "Connected to " & strLockName & " : " & strLockSync

                    RtbSelectText(My.Forms.frmMain.rtbStatus, "Connected to " & strLockName & " : ", 1)
                    RtbColorSelected(My.Forms.frmMain.rtbStatus, RGB(0, 0, 0))

                    RtbSelectText(My.Forms.frmMain.rtbStatus, strLockSync, 14)

                    If strLockSync = "In Sync" Then
                        RtbColorSelected(My.Forms.frmMain.rtbStatus, RGB(0, 128, 0))
                    Else
                        RtbColorSelected(My.Forms.frmMain.rtbStatus, RGB(254, 20, 20))
                    End If
                End If
            End If
errHandler2:
            iIdx += 1
        Loop

errHandler:
        On Error Resume Next

        ' The flashing state follows the pending-changes state of the lock found; when no lock is
        ' found, the status line and the exclusive serial are cleared.
        If bFoundIt Then
            If strLockSync = MsgChangesPeding Then
                bFlashOn = True
            Else
                bFlashOn = False
            End If
        Else
            ExclusiveLsn = ""

            bFlashOn = False
            RtbSelectText(My.Forms.frmMain.rtbStatus, "", 1)
            RtbColorSelected(My.Forms.frmMain.rtbStatus, 0)
            ' The text reset runs through Invoke, on the status control's own thread.
            My.Forms.frmMain.rtbStatus.Invoke(New MethodInvoker(Sub()
                                                                     My.Forms.frmMain.rtbStatus.Text = ""
                                                                     My.Forms.frmMain.rtbStatus.SelLength = 0
                                                                 End Sub))
        End If

        If bConnectWizOpen Then
            My.Forms.frmWiz.rtbCmdFoot.Rtf = My.Forms.frmMain.rtbStatus.Rtf
        End If

        ' Only a changed status line is logged. Comparing the names before and after separates a
        ' real connect or disconnect from a change in sync state alone.
        If Not My.Forms.frmMain.rtbStatus.Text = strCurrConnString Then
            strLockNameDb = GetRtbStatusName(My.Forms.frmMain.rtbStatus.Text)
            strLockNameDbNext = GetRtbStatusName(strCurrConnString)

            If Not strLockNameDbNext = strLockNameDb Then
                If strLockNameDbNext <> "" Then
                    LogThisIDE("Disconnected from " & strLockNameDbNext, "", True, "INFO")
                End If

                If Not strLockNameDb = "" Then
                    SettingsHelper.DbSet("FreshUsbConn", strLockSn)
                    LogThisIDE("Connected to " & strLockNameDb, "", True, "INFO")
                End If

                ' Recomputed on every lock change, including a disconnect, where strLockSn is "".
                ConnectedLockType = Utility.GetByteLockTypeFromSN(strLockSn)

                If IsReadWriteOpen Then
                    My.Forms.eLock2_frmReadWrite.UpdateFrmRWConnStatus(strLockNameDb, strLockNameDbNext)
                End If
            Else
                'since no lock change, still need to check for FRC fall through.
                If Not InStr(14, My.Forms.frmMain.rtbStatus.Text, ":") = 15 Then
                Else
                    SettingsHelper.DbSet("FreshUsbConn", strLockSn)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the name between character 14 and the first colon after it. For "Connected to Door1
    ''' : In Sync" the colon is at 20, so 20 − 15 = 5 characters give "Door1". A colon at 15 gives
    ''' ""; no colon gives "".
    ''' </summary>
    Public Function GetRtbStatusName(status As String) As String
        Dim iPos1 As Int16
        Dim strName As String
        If status = "" Then
            Return ""
        Else
            iPos1 = InStr(14, status, ":")
            If iPos1 < 15 Then
                Return ""
            Else
                strName = Trim(Mid(status, 14, iPos1 - 15))
                Return strName
            End If
        End If
    End Function

    Public Sub ProcessTcpData()
        'to prevent double processing of data
        'when multiple Winsock controls are in use

        If _busy OrElse IsUnloading Then Exit Sub

        Dim m As String = ""
        Dim b As Boolean
        Dim strWizPanel As String = ""
        Dim cr As New clsCrypt

        ' Set before any handler runs so that DoEvents6 inside a handler cannot start a second
        ' pass over Buff.
        _busy = True
        If Not Buff = "" Then
            m = PopOneLine()

            ' Runs until PopOneLine returns "", which happens when Buff is empty or holds only an
            ' unfinished line.
            Do Until m = ""
                RaiseEvent TcpMsg(New TcpEvent(m, TcpEventType.Received))

                ' Only lines containing the awaited prefix take part in matching; other lines are
                ' still dispatched below.
                If Not _prefixExpected = "" Then
                    'Multi-line response OR
                    'Has the right beginning of a single line response
                    If InStr(1, m, _prefixExpected) > 0 Then
                        'Look for end "L:END"
                        If InStr(1, m, "L:") = 0 Then
                            'Single line response gotten in full
                            _prefixExpected = ""
                            ' A matching line without "L:" is a complete one-line reply, so the
                            ' waiting SendTCPmsg is released.
                            _wait = False
                        Else
                            'Put response in front of buffer
                            Buff = m & vbCrLf & Buff
                            'Multi-line responses
                            If InStr(1, Buff, "L:END") > 0 Then
                                _prefixExpected = ""
                                _wait = False
                            Else
                                Exit Do
                            End If
                        End If
                    End If
                End If

                ' Lines starting with OK, ##, Z:, T: or M: need no handling here beyond the prefix
                ' matching above.
                Select Case Left(m, 2)
                    Case "OK"
                    Case "##"
                    Case "Z:"
                    Case "T:"
                    Case "M:"
                    Case "L:"
                        ' A list that came unawaited still has its first line (m) to put back
                        ' before SetDeviceList reads the list from Buff (an awaited one has it back).
                        If Not Buff.StartsWith(m) Then Buff = m & vbCrLf & Buff
                        SetDeviceList()
                        ShowConnectedOnStatusBar()
                    Case "%M"

                        SetModeState(m)

                    Case "%L"
                        ' Characters 12–19 of a "%L" line are the short lock code that
                        ' ShowLockAction also reads; all zeros means the line is ignored.
                        If Not Mid(m, 12, 8) = "00000000" Then
                            If IsManufOpen Then
                                Try
                                    If InStr(m, "REFUSED") Then
                                        My.Forms.frmManufacturer.AbortFetch = True
                                    End If
                                Catch ex As Exception
                                    LogThisIDE("%L Generated an error while in the MFG screen.", "", True, "ERROR")
                                End Try
                            ElseIf bWizardsOpen Then

                            ElseIf FwMgrOpen Then
                                My.Forms.frmFirmwareManager.DisplayConnectedLock()
                            ElseIf IsCycleCountOpen Then
                                My.Forms.frmCycleCount.ShowConnectedLock()
                            Else
                                ShowLockAction(m)
                            End If
                        End If
                    Case "%C"

                        b = False

                        ' The 17 characters from position 7 are the credential as received. Forms
                        ' that display it receive it decrypted through clsCrypt, while the
                        ' lock-user form keeps the raw value in txtPIN.Tag.
                        Dim sCred As String = Mid(m, 7, 17)
                        Dim strCtype As String = GetCredTypeFromPin(sCred)

                        If bWizardsOpen And WizType = "User" Then
                            'we are looking for a prox scan during wizard use
                            strWizPanel = modWiz.Panels(iCurrPanelIdx).PanelName

                            ' On the CredType panel, type EA selects option 0 and advances one
                            ' extra panel. AC/FD and AB select options 2 and 1. EB and BA end
                            ' handling without the ProxScanned event. Every accepted type then
                            ' fills the entry fields and advances again.
                            If strWizPanel = "CredType" Then

                                If strCtype <> "EA" Then
                                    If strCtype = "AC" Or strCtype = "FD" Then
                                        My.Forms.frmWiz.opt(2).Value = True
                                    ElseIf strCtype = "AB" Then
                                        My.Forms.frmWiz.opt(1).Value = True
                                    ElseIf strCtype = "EB" Or strCtype = "BA" Then
                                        'type not valid for this wizard, ignore the scan
                                        Exit Select
                                    End If
                                Else
                                    My.Forms.frmWiz.opt(0).Value = True
                                    My.Forms.frmWiz.NextPanel()
                                End If

                                My.Forms.frmWiz.NextPanel()

                            ElseIf strWizPanel <> "CredEnterProx1" And strWizPanel <> "CredEnterMag" _
               And strWizPanel <> "CredEnterPINManual" Then
                                'not interested in this panel
                                Exit Select
                            End If

                            My.Forms.frmWiz.txt(0).Text = cr.DecryptCred(sCred)

                            If My.Forms.frmWiz.txt(1).Visible Then
                                My.Forms.frmWiz.txt(1).Text = cr.DecryptCred(sCred)
                            End If

                            My.Forms.frmWiz.NextPanel()

                            b = True
                        ElseIf IsLockUserOpen And bfrmLUAddEdit Then
                            'program fall through here if add/edit screen is open
                            My.Forms.eLock2_frmLockUser.chkFCUser.Checked = False

                            ' convert to "Credential type"
                            If strCtype <> "EA" Then
                                If strCtype = "AC" Or strCtype = "FD" Then
                                    My.Forms.eLock2_frmLockUser.optPCuser.Value = True
                                ElseIf strCtype = "AB" Then
                                    My.Forms.eLock2_frmLockUser.optMSuser.Value = True
                                ElseIf strCtype = "EB" Then
                                    ' EB is accepted only when the lock type has bit 4 set;
                                    ' otherwise the scan is dropped and ProxScanned is not raised.
                                    If (My.Forms.eLock2_frmLockUser.LockType And 4) <> 0 Then
                                        My.Forms.eLock2_frmLockUser.optBCuser.Value = True
                                    Else
                                        Exit Select
                                    End If
                                ElseIf strCtype = "BA" Then
                                    My.Forms.eLock2_frmLockUser.optCACUser.Value = True
                                End If
                            Else
                                My.Forms.eLock2_frmLockUser.optPBuser.Value = True
                            End If

                            My.Forms.eLock2_frmLockUser.txtPIN.Tag = sCred
                            My.Forms.eLock2_frmLockUser.txtPIN.Text = "XXXXXXXXXX"
                            My.Forms.eLock2_frmLockUser.Refresh()
                            b = True
                        ElseIf IsManufUsersOpen Then
                            If My.Forms.frmMFUsers.txtUser(0).Enabled = True Then
                                My.Forms.frmMFUsers.HandleCardRead(cr.DecryptCred(sCred), strCtype)
                                b = True
                            End If
                        ElseIf IsManufOpen = True Then
                            If My.Forms.frmManufacturer.sGotFocus = "F" Then
                                If My.Forms.frmManufacturer.txtFRC.Enabled = True Then
                                    My.Forms.frmManufacturer.cmbFRC.Text = GetCredDescrFromCredType(strCtype, False)
                                    My.Forms.frmManufacturer.txtFRC.Text = cr.DecryptCred(sCred)
                                    b = True
                                End If
                            End If
                        End If

                        ' The sound plays only when some screen took the scan. ProxScanned is
                        ' raised in either case, except on the Exit Select paths above.
                        If b Then System.Media.SystemSounds.Asterisk.Play()

                        RaiseEvent ProxScanned(sCred)
                    Case "%I"
                        ' Leaving the loop here still resets _busy below.
                        If IsUnloading Then Exit Do
                        If My.Forms.frmMain.ProgressBar1.Visible Then
                            StoreLockServProgress(m)
                        End If

                    Case "%Z"
                        If LongResponseMode Then
                            ' & binds looser than subtraction, so this appends "*" and the line
                            ' length minus its 19-character header.
                            OneLineLengths = OneLineLengths & "*" & Len(m) - 19
                        End If

                        ' Select Case True routes the line to the first open form in this order,
                        ' which need not match the order SendTCPmsg uses when clearing Tags.
                        Select Case True
                            Case bSSIDlistOpen
                                ' In long-response mode, the first line is stored whole and later
                                ' lines add only their text after the 19-character header.
                                If LongResponseMode AndAlso Len(My.Forms.frmSSIDlist.Tag) > 0 Then
                                    'Concatenation mode
                                    My.Forms.frmSSIDlist.Tag &= Mid(m, 20)
                                Else
                                    'Normal use
                                    My.Forms.frmSSIDlist.Tag = m
                                End If

                            Case bScanParamsOpen
                                My.Forms.frmScanParams.Tag = (m)

                            Case bConnStatOpen
                                If LongResponseMode AndAlso Len(My.Forms.frmConnStat.Tag) > 0 Then
                                    'Concatenation mode
                                    My.Forms.frmConnStat.Tag &= Mid(m, 1 + 19)
                                Else
                                    'Normal use
                                    My.Forms.frmConnStat.Tag = m
                                    XLog("ProcessTcpData set frmConnStat.Tag = " & m, "", "DEBUG")
                                End If

                            Case NetwConfigOpen
                                If LongResponseMode AndAlso Len(My.Forms.frmNetwModuleConfig.Tag) > 0 Then
                                    'Concatenation mode
                                    My.Forms.frmNetwModuleConfig.Tag &= Mid(m, 1 + 19)
                                Else
                                    'Normal use
                                    My.Forms.frmNetwModuleConfig.Tag = m
                                End If

                            Case IsManufOpen
                                My.Forms.frmManufacturer.Tag = m
                                ' For the manufacturer screen, any "%Z" line ends SendTCPmsg's
                                ' wait, even if it did not match the awaited prefix.
                                _wait = False

                            Case IsCmdConnOneOpen
                                My.Forms.frmCmdConnOne.Tag = m

                            Case IsBcpOpen 'FW
                                My.Forms.frmBatchCodeProgrammer_Gen3.Tag = m

                            Case CalibratorOpen
                                My.Forms.frmTempCalibrator.Tag = m

                            Case Else
                                My.Forms.frmMain.Tag = m
                        End Select

                    Case "%E"
                        XLog("LS ERROR: " & m, "", "DEBUG")
                        ' SendModeRequest reads this flag during its wait loop, and it ends the
                        ' wait only when that request checks errors.
                        ErrFlag = True
                        ErrFlagText = m
                    Case "LS"  'message from LockServ
                        LogThisIDE(m, "", True, "INFO")

                End Select
                m = PopOneLine()
            Loop
        End If

        cr = Nothing
        _busy = False
    End Sub

    Private Sub ShowLockAction(line As String)
        Dim s As String
        Dim strMsg As String
        Dim strCmd As String
        Dim strSn As String
        If Not IsUnloading Then
            ' Fields are taken by position: characters 4–19 are the serial, 12–19 the short code
            ' (the serial's last eight characters), and the text from 21 on is the action word.
            If line.Length > 20 Then
                s = UCase(Mid(line, 21))

                strSn = Mid(line, 4, 16)
                strCmd = Mid(line, 12, 8)

                If s = "NEW" Then
                    strMsg = "New lock " & strCmd & " is uploading; THIS MAY TAKE A WHILE..."
                    ' The clear-timer interval comes from the short code's last four characters
                    ' converted to a number, for example "ABCD1234" gives 1234 ms.
                    My.Forms.frmMain.tmrClearNewRefused.Interval = Right(strCmd, 4) 'ABCD0000 to ABCD9999

                    SettingsHelper.DbSet("FreshUsbConn", strSn)
                ElseIf s = "REFUSED" Then
                    strMsg = "A connection to lock " & strCmd & MsgLockDenied
                    My.Forms.frmMain.tmrClearNewRefused.Interval = 6000
                End If

                My.Forms.frmMain.StatusBar.Panels(2).Text = strMsg
                ' Painted at once, without DoEvents6: inside ProcessTcpData (busy) a timer run there began the new
                ' lock's update (FreshUsbConn), whose reply ProcessTcpData could not take, and waited its 600 ticks.
                My.Forms.frmMain.StatusBar.NetObject.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Val reads the leading digits, so "8080x" is checked as 8080 and text with no digits becomes
    ''' 0, which is rejected. Returns True only for numbers outside the reserved list shown to the
    ''' user.
    ''' </summary>
    Public Function ValidatePort(port As String) As Boolean
        Dim bAlphaCheck As Boolean
        Dim iValCheck As Integer
        iValCheck = CInt(Val(port))

        If iValCheck < 1025 Or iValCheck > 65535 Or iValCheck = 9999 _
            Or iValCheck = 30704 Or iValCheck = 30718 Or (iValCheck > 13999 And iValCheck < 14010) Then
            FormHelper.ModalMsgError("The TCP/IP Port you selected is reserved." & vbCrLf & vbCrLf &
                                     "Reserved Numbers are:" & vbCrLf &
                                     "   1 - 1024" & vbCrLf &
                                     "   9999" & vbCrLf &
                                     "   14000 - 14009" & vbCrLf &
                                     "   30704, 30718")
        Else
            bAlphaCheck = True
        End If

        Return bAlphaCheck
    End Function

    ''' <summary>
    ''' Reads "&lt;done&gt;/&lt;total&gt;" between the first two colons, for example "%I:37/120:…"
    ''' gives 37 and 120. A line without that shape throws inside the Try, and the counters keep
    ''' their previous values.
    ''' </summary>
    Private Sub StoreLockServProgress(line As String)
        Try
            Dim s As String

            s = Mid(line, _
                InStr(1, line, ":") + 1)
            s = Left(s, _
                InStr(1, s, ":") - 1)
            LsProgress = CInt(Left(s, _
                InStr(1, s, "/") - 1))

            LsEnd = CInt(Mid(s, _
                InStr(1, s, "/") + 1))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Bits are only ever added here; the fourth character of "%M&lt;x&gt;" selects which one.
    ''' </summary>
    Private Sub SetModeState(line As String)
        Select Case Mid(line, 4, 1)
            Case "0"
                ModeState = ModeState Or 1
            Case "1"
                ModeState = ModeState Or 2
            Case "2"
                ModeState = ModeState Or 4
            Case "3"
                ModeState = ModeState Or 8
        End Select
    End Sub

    Public Function SetLockToTalk(Optional lsn As String = "") As Boolean
        Dim sRet As String = ""
        ' With no serial given, the lock is found from the live device list; a given serial is
        ' used only if LockIsConnected confirms it.
        If lsn = "" Then
            sRet = GetConnectedLsn("Can only talk to one lock.", True)
        Else
            If LockIsConnected(lsn, True) Then sRet = lsn
        End If

        If sRet <> "" Then
            ' PickedLsn changes only when the "T " command is sent. As with SendTCPmsg, that does
            ' not prove a "T:" reply came back.
            If SendTCPmsg("T " & sRet, "T:") Then
                PickedLsn = sRet
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' "No" returns "" without changing anything; otherwise PickedLsn is returned as it stands when
    ''' frmSelectLock.Show returns.
    ''' </summary>
    Public Function SelectLockFromList(Optional pref As String = "") As String
        Dim iRet As DialogResult = FormHelper.ModalYesNo(pref & vbNewLine &
                "Would you like to select from a list of available connected locks?")
        If iRet = DialogResult.No Then
            Return ""
        Else
            My.Forms.frmSelectLock.Show(1, Nothing)
            Return PickedLsn
        End If
    End Function

    Public Sub CloakPcExMode(Optional cloak As Boolean = True)
        If cloak = True Then
            ' cloak True sends the Off command and False sends the On command. Each waits for a
            ' "%Z" reply, which ProcessTcpData places in the open form's Tag.
            SendTCPmsg(CmdEclusiveModeOff, "%Z")
        Else
            SendTCPmsg(CmdEclusiveModeOn, "%Z")
        End If
    End Sub
End Module
