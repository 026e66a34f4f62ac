' Runs one accepted TCP connection on its own thread: startConnection reads a greeting line byte
' by byte and decides what the peer is. Lock devices, recognised by high marker bytes, a *LOCK*
' style line or a token-checked USB line, are handed to a lock processor, and the socket then
' stops belonging to this object. An LV login opens a command session that lists, takes and
' releases slots in the shared clsLockConnInfo table, relays lock messages from mainServQueue and
' reports the owned lock's progress. The Finally block withdraws USB requests, announces GOODBYE
' and marks the object disposed so other sessions see its locks as free.
Imports System.Net.Sockets
Imports System.Threading
Imports lvAppLogging
Imports System.Text
Imports lvSysParamUtil

Public Class clsTcpConn
    Implements IDisposable

    ''' <summary>
    ''' The slot this session took with a T command and the lock name it took; M and Z commands and
    ''' status reports act only while the slot's current lock still equals this name.
    ''' </summary>
    Private myLCI As clsLockConnInfo
    Private mySN As String
    Private mySock As Socket ' Actually, revSockComm.mySock
    Public Delegate Sub dCallBack(ByVal obj As clsTcpConn)
    Dim callBack As dCallBack
    ''' <summary>
    ''' ThreadStatic, so each thread keeps its own count, and the value addSyncMem stores is seen
    ''' only by the thread that called it; the property setter also logs every change.
    ''' </summary>
    <ThreadStatic>
    Private Shared _OtherConnectionCount As Integer

    ''' <summary>
    ''' Sends each character as one byte, converted by byt from its character code; a Nothing string
    ''' sends nothing.
    ''' </summary>
    Public Sub sendSockString(ByVal st As String)
        If st Is Nothing Then Return
        Dim len As Integer = st.Length
        Dim bytes(len) As Byte
        Dim i As Integer
        For i = 0 To len - 1
            bytes(i) = byt(Asc(st(i)))
        Next
        mySock.Send(bytes, len, SocketFlags.None)
    End Sub

    Public Sub New(ByVal theSock As Socket, ByVal cback As dCallBack)
        mySock = theSock
        callBack = cback
    End Sub

    Public Shared Property OtherConnectionCount As Integer
        Get
            Return _OtherConnectionCount
        End Get
        Set(ByVal value As Integer)
            showMsg(String.Format("Updated OtherConnectionCount [{0} others]", value))
            _OtherConnectionCount = value
        End Set
    End Property

    Public Sub startConnection()

        ' Starts as a placeholder and becomes remote->local endpoint text, later replaced by the
        ' USB line when a token is accepted; it names the peer in logs, the thread name and queue
        ' messages.
        Dim idup As String = "?"
        ' Accumulates the current line: first the greeting, then each command typed in a session;
        ' it is also overwritten with *LOCK*, *LOCK2* or ! to force a dispatch outcome.
        Dim dupfix As New StringBuilder
        Dim inputBufferSB As New StringBuilder
        ' Each session reads mainServQueue through its own reader, which the idle branch of the
        ' command loop uses to relay lock messages.
        Dim commandName As New clsQueue(Of clsServQueueInfo).reader(mainServQueue)
        Dim bothQuit As Boolean
        Dim lastmsg As ctlNewLockConn.myStat = Nothing
        Dim lastst As String = Nothing
        Dim lastSentTime As DateTime
        Dim usbRequested As Boolean
        ' Set only by the SocketException handler, so the Finally block does not also announce
        ' GOODBYE after DEADSOCKET was sent.
        Dim Nothingrecently As Boolean = False

        Try
            BonusLog.WriteToBonusLog(AdjDateTime.Now(), AdjDateTime.Now(), "Incoming TCP")
            Try
                ' Enables keepalive and fills the three 4-byte fields that KeepAliveValues
                ' expects: the on flag, 15000 ms of idle time before the first probe and 15000 ms
                ' between probes, so a vanished peer eventually makes Receive fail.
                mySock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, 1)
                Dim tt(11) As Byte
                Dim ssOut(10) As Byte
                putL(tt, 0, 1L)
                putL(tt, 4, 15000L)
                putL(tt, 8, 15000L)
                mySock.IOControl(IOControlCode.KeepAliveValues, tt, ssOut)

                bothQuit = False
                idup = mySock.RemoteEndPoint.ToString + "->" + mySock.LocalEndPoint.ToString
                BonusLog.WriteToBonusLog(AdjDateTime.Now(), AdjDateTime.Now(), "TCP identity: " + idup)
                ThreadName = "TCP:" + idup
                Dim rdb(0) As Byte

                ' Peers on one particular local endpoint get no banner; all others get the version
                ' line, a HELLO queue message and their own identity.
                If mySock.LocalEndPoint.ToString() <> "127.0.0.80:4308" Then
                    sendSockString("LS" + My.Resources.Version + vbCrLf)
                    mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.NullMsg, "", "HELLO:" + idup + ":" + AdjNow().ToString))
                    sendSockString("--" + idup + "--" + vbCrLf)
                End If

                ' Got240 counts bytes of 0xF0 and above, and Got248 counts 0xF8 followed by 0xF0.
                Dim Got240 As Integer = 0
                Dim Got248 As Integer = 0
                Dim lastByte As Byte = 0
                Dim UsbTokenExpected As String = Nothing
                Do
                    ' Zero bytes means the peer closed; the buffer is forced to a single ! so
                    ' dispatch falls through to the invalid-login branch, with SocketDied! in the
                    ' logged text.
                    If mySock.Receive(rdb, 1, SocketFlags.None) = 0 Then
                        dupfix.Length = 1
                        dupfix(0) = "!"c
                        inputBufferSB.Append("SocketDied!")
                        Exit Do
                    End If
                    ' Only the first 100 bytes are kept for the invalid-login log, with
                    ' non-printable bytes written as <XX> hex.
                    If inputBufferSB.Length < 100 Then
                        If rdb(0) >= Asc(" "c) AndAlso rdb(0) < 127 Then
                            inputBufferSB.Append(ChrW(rdb(0)))
                        Else
                            inputBufferSB.AppendFormat("<{0:X2}>", rdb(0))
                        End If
                    End If
                    ' Example: F8 F0 F8 F0 F8 F0. Each F0 after F8 bumps Got248 and resets Got240
                    ' before that F0 counts again, so Got240 never passes 2 and the third pair
                    ' gives Got248 = 3 and *LOCK2*, while F0 F0 F0 gives Got240 = 3 and *LOCK*.
                    If rdb(0) = &HF0 AndAlso lastByte = &HF8 Then
                        Got248 += 1
                        Got240 = 0
                        showMsg("*StartReq2*" + idup + "*" + hex2(rdb(0)))
                    End If
                    If rdb(0) >= &HF0 Then
                        Got240 += 1
                        showMsg("*StartReq*" + idup + "*" + hex2(rdb(0)))
                    End If
                    If Got240 > 2 Then
                        dupfix.Length = 0
                        dupfix.Append("*LOCK*")
                        Exit Do
                    End If

                    If Got248 > 2 Then
                        dupfix.Length = 0
                        dupfix.Append("*LOCK2*")
                        Exit Do
                    End If

                    ' Ctrl-X discards the line, Ctrl-\ jumps straight to the Finally cleanup, byte
                    ' 5 echoes the identity, and other printable bytes are kept up to 8192.
                    If rdb(0) = Asc(CTRL_X) Then
                        dupfix.Length = 0
                    ElseIf rdb(0) = Asc(CTRL_BACKSLASH) Then
                        Exit Try
                    ElseIf rdb(0) = 5 Then
                        sendSockString(idup + vbCrLf)
                    ElseIf rdb(0) >= Asc(" "c) AndAlso dupfix.Length < 8192 Then
                        dupfix.Append(ChrW(rdb(0)))
                    End If
                    lastByte = rdb(0)

                    ' This block is for when you see:
                    ' USBTOKEN=0123456789ABCDEF
                    ' USB-<serialnumber>
                    ' followed by cr => upgrade this socket to *LOCK* or *LOCK2*
                    If rdb(0) = Asc(vbCr) Then
                        ' USBTOKEN= needs at least one character after it; the token is stored and
                        ' the buffer cleared, and the empty buffer keeps the loop reading until
                        ' the USB- line arrives.
                        If dupfix.Length > 9 AndAlso dupfix.ToString(0, 9) = "USBTOKEN=" Then
                            UsbTokenExpected = dupfix.ToString(9, dupfix.Length - 9)
                            dupfix.Length = 0
                        End If

                        ' Only a loopback peer that first sent a token listed in
                        ' frmStart.expectedUsbTokens is upgraded; the token is removed under the
                        ' dictionary lock so it works once, except for one fixed value that is
                        ' left in place.
                        If dupfix.Length >= 4 AndAlso dupfix.ToString(0, 4) = "USB-" AndAlso Left(mySock.RemoteEndPoint.ToString, 10) = "127.0.0.1:" Then
                            If UsbTokenExpected IsNot Nothing Then
                                Dim UsbTokenValid As Boolean
                                SyncLock frmStart.expectedUsbTokens
                                    UsbTokenValid = frmStart.expectedUsbTokens.ContainsKey(UsbTokenExpected)
                                    If UsbTokenValid Then
                                        If UsbTokenExpected <> "Dummy123" Then
                                            frmStart.expectedUsbTokens.Remove(UsbTokenExpected)
                                        End If
                                        idup = dupfix.ToString
                                        ' The USB line becomes the identity, and its content picks
                                        ' the protocol: FSN=Df or USB-HID selects *LOCK2*,
                                        ' anything else *LOCK*.
                                        If idup.Contains("FSN=Df") OrElse (idup.Contains("USB-HID")) Then
                                            dupfix = New StringBuilder("*LOCK2*")
                                        Else
                                            dupfix = New StringBuilder("*LOCK*")
                                        End If
                                    End If
                                End SyncLock
                                If Not UsbTokenValid Then
                                    showErrMsg("Incoming usblsmon had invalid token")
                                End If
                            Else
                                showErrMsg("Incoming usblsmon had no token")
                            End If
                        End If
                    End If

                    ' If you see cr or lf, the message is done and can be analyzed.
                Loop While (rdb(0) <> Asc(vbCr) And rdb(0) <> Asc(vbLf)) Or dupfix.Length = 0
                ' The loop ends on CR or LF once the buffer is non-empty, so blank lines are
                ' skipped; the three lock branches differ only in which processor receives the
                ' connection.
                If dupfix.ToString = "*LOCK*" Then
                    ' cleanConnections returns the live slot count; at reqMaxConnections or more,
                    ' the device is sent Ctrl-\ and the socket is closed.
                    If clsLockConnInfo.cleanConnections() >= clsLockConnInfo.reqMaxConnections Then
                        showErrMsg("Refused connection (overload): " + idup)
                        sendSockString(CTRL_BACKSLASH)
                        mySock.Close()
                        mySock = Nothing
                    Else
                        If mySock IsNot Nothing AndAlso mySock.Connected Then
                            ' The socket is wrapped and given to the lock processor; clearing
                            ' mySock afterwards keeps the Finally block from queueing a socket
                            ' this object no longer owns.
                            Dim ss As clsRevSockComm = clsRevSockComm.newRevSockComm(mySock, idup)
                            If ss IsNot Nothing Then
                                clsLockProc.StartMonitoredConnection(ss)
                            End If
                        End If
                        mySock = Nothing
                    End If
                ElseIf dupfix.ToString = "*LOCK150*" Then
                    If clsLockConnInfo.cleanConnections() >= clsLockConnInfo.reqMaxConnections Then
                        showErrMsg("Refused connection (overload): " + idup)
                        sendSockString(CTRL_BACKSLASH)
                        mySock.Close()
                        mySock = Nothing
                    Else
                        ' The byte loop never produces *LOCK150*; it only arrives as typed
                        ' greeting text, and such connections get a fixed identity.
                        idup = "USB150-direct"
                        showMsg("Lock150")
                        If mySock IsNot Nothing AndAlso mySock.Connected Then
                            Dim ss As clsRevSockComm = clsRevSockComm.newRevSockComm(mySock, idup)
                            If ss IsNot Nothing Then
                                clsNewLockProc.StartMonitoredConnection(ss)
                            End If
                        End If
                        mySock = Nothing
                    End If
                ElseIf dupfix.ToString = "*LOCK2*" Then
                    If clsLockConnInfo.cleanConnections() >= clsLockConnInfo.reqMaxConnections Then
                        showErrMsg("Refused connection (overload): " + idup)
                        sendSockString(CTRL_BACKSLASH)
                        mySock.Close()
                        mySock = Nothing
                    Else
                        If mySock IsNot Nothing AndAlso mySock.Connected Then
                            Dim ss As clsRevSockComm = clsRevSockComm.newRevSockComm(mySock, idup)
                            If ss IsNot Nothing Then
                                clsNewLockProc.StartMonitoredConnection(ss)
                            End If
                        End If
                        mySock = Nothing
                    End If
                ElseIf dupfix.ToString = "#BYE" And Left(mySock.RemoteEndPoint.ToString, 10) = "127.0.0.1:" Then
                    frmStart.theFrmStart.requestQuit()
                ElseIf dupfix.ToString = "#SHOW" And Left(mySock.RemoteEndPoint.ToString, 10) = "127.0.0.1:" Then
                    frmStart.theFrmStart.requestShow()
                ElseIf dupfix.ToString = "GET / HTTP/1.1" Then
                    showMsg("*WEBSERV*")

                    ' Content-Length 6 matches HELLO plus the linefeed.
                    sendSockString("HTTP/1.1 200 OK" + vbLf)
                    sendSockString("Content-Length: 6" + vbLf + vbLf)

                    sendSockString("HELLO" + vbLf)
                    mySock.Close()
                    mySock = Nothing
                ElseIf dupfix.ToString <> "LV" Then
                    showErrMsg("Invalid login: (" + inputBufferSB.ToString + ")")
                    sendSockString("Bye")
                Else
                    sendSockString("OK" + vbCrLf)
                    mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.NullMsg, "", "CONNECT"))
                    dupfix.Length = 0
                    ' Poll waits up to 100000 microseconds (100 ms) for input; when none arrives,
                    ' the loop relays queued messages or status instead, so one thread serves both
                    ' directions.
                    While True
                        If mySock.Poll(100000, SelectMode.SelectRead) Then
                            If mySock.Receive(rdb, 1, SocketFlags.None) <= 0 Then
                                Exit While
                            End If
                            If rdb(0) >= Asc(" "c) Then
                                If dupfix.Length < 8192 Then
                                    dupfix.Append(ChrW(rdb(0)))
                                End If
                            ElseIf rdb(0) = Asc(CTRL_X) Then
                                dupfix.Clear()
                                sendSockString("Abort" + vbCrLf)
                            ElseIf rdb(0) = Asc(CTRL_R) Then
                                sendSockString(vbCrLf + dupfix.ToString)
                            ElseIf rdb(0) = Asc(vbBack) Then
                                If dupfix.Length > 0 Then
                                    dupfix.Length -= 1
                                    sendSockString(" " + vbBack)
                                End If
                            ElseIf rdb(0) = Asc(CTRL_BACKSLASH) Then
                                Exit Try
                            ElseIf rdb(0) = Asc(vbCr) Then
                                Try
                                    If dupfix.Length > 0 Then
                                        ' Every non-empty command is copied to mainServQueue with
                                        ' an = prefix before it is dispatched on its first
                                        ' character.
                                        mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.NullMsg, "", "=" + dupfix.ToString))
                                        If dupfix(0) = "L" Then
                                            ' L lists every slot: Y if this session owns it, X if
                                            ' another live session does, Z if it is free or its
                                            ' owner is disposed, followed by the lock name and the
                                            ' channel type or *DIED*; slots without a channel are
                                            ' reported as ##LL:n and cleared.
                                            Call clsLockConnInfo.cleanConnections()
                                            For lc = 0 To clsLockConnInfo.absMaxConnections - 1

                                                Dim lci As clsLockConnInfo = clsLockConnInfo.Connections(lc)

                                                If lci IsNot Nothing Then
                                                    Dim theComm As iClsSyncMem
                                                    Dim theOwner As clsTcpConn
                                                    Dim iAmOwner As Char
                                                    iAmOwner = "Z"c ' Available not in use.
                                                    theComm = lci.theComm
                                                    theOwner = lci.OwnerPC

                                                    If theOwner Is Me Then
                                                        iAmOwner = "Y"c ' Mine!
                                                    ElseIf theOwner IsNot Nothing AndAlso Not theOwner.isDisposed Then
                                                        iAmOwner = "X"c
                                                        ' Owned By Other
                                                    End If

                                                    If theComm IsNot Nothing Then
                                                        Dim sockName As clsComm = theComm.msMainCom
                                                        If sockName IsNot Nothing Then
                                                            sendSockString("L:" + iAmOwner + "0 " + lci.theLock + " " + sockName.commType + vbCrLf)
                                                        Else
                                                            sendSockString("L:" + iAmOwner + "0 " + lci.theLock + " " + "*DIED*" + vbCrLf)
                                                        End If
                                                    Else
                                                        sendSockString("##LL:" + lc.ToString + vbCrLf)
                                                        Interlocked.CompareExchange(Of clsLockConnInfo)(clsLockConnInfo.Connections(lc), Nothing, lci)

                                                    End If
                                                End If
                                            Next
                                            sendSockString("L:END" + vbCrLf)
                                        ElseIf dupfix(0) = "T" Then
                                            ' Take a lock
                                            If dupfix.Length >= 2 + 16 Then
                                                ' T plus a separator and a 16-character lock name,
                                                ' 18 characters or more in all, takes that lock;
                                                ' anything shorter releases all of this session's
                                                ' locks.
                                                Dim toFound As clsLockConnInfo = Nothing
                                                Dim toTake As String = dupfix.ToString.Substring(2)
                                                ' The scan drops this session's ownership of every
                                                ' other slot, so a session holds at most one lock.
                                                For Each lci As clsLockConnInfo In clsLockConnInfo.Connections
                                                    ' First, make me no longer own anything
                                                    If lci IsNot Nothing Then
                                                        If lci.theLock = toTake Then
                                                            toFound = lci
                                                        Else
                                                            Interlocked.CompareExchange(Of clsTcpConn)(lci.OwnerPC, Nothing, Me)
                                                        End If
                                                    End If
                                                Next
                                                ' Second, try to take that lock
                                                If toFound Is Nothing Then
                                                    ' Not found
                                                    sendSockString("T:GONE" + vbCrLf)
                                                    myLCI = Nothing
                                                    mySN = ""
                                                Else
                                                    Dim theOwner As clsTcpConn = toFound.OwnerPC
                                                    ' An owner that has disposed is cleared first; the
                                                    ' next exchange only claims an unowned slot, and
                                                    ' rereading OwnerPC tells whether this session or a
                                                    ' racing one won.
                                                    If theOwner IsNot Nothing AndAlso theOwner.isDisposed Then
                                                        Interlocked.CompareExchange(Of clsTcpConn)(toFound.OwnerPC, Nothing, theOwner)
                                                    End If
                                                    Interlocked.CompareExchange(Of clsTcpConn)(toFound.OwnerPC, Me, Nothing)
                                                    If toFound.OwnerPC Is Me Then
                                                        ' Taken
                                                        sendSockString("T:YOURS" + vbCrLf)
                                                        myLCI = toFound
                                                        mySN = toTake
                                                    Else
                                                        ' Somebody else got it
                                                        sendSockString("T:BUSY" + vbCrLf)
                                                        myLCI = Nothing
                                                        mySN = ""
                                                    End If
                                                End If
                                            Else
                                                For Each lci As clsLockConnInfo In clsLockConnInfo.Connections
                                                    If lci IsNot Nothing AndAlso lci.OwnerPC Is Me Then
                                                        Interlocked.CompareExchange(Of clsTcpConn)(lci.OwnerPC, Nothing, Me)
                                                    End If
                                                Next
                                                sendSockString("T:RELEASED" + vbCrLf)
                                                mySN = Nothing
                                                myLCI = Nothing
                                            End If
                                        ElseIf dupfix(0) = "P" Then
                                            ' P commands are forwarded to the lock processors, and
                                            ' P0 and P1 also set masterDisable on both processor
                                            ' classes.
                                            mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.toLocks, "", "*" + dupfix.ToString))
                                            If dupfix.ToString = "P0" Then
                                                clsLockProc.masterDisable = True
                                                clsNewLockProc.masterDisable = True
                                            ElseIf dupfix.ToString = "P1" Then
                                                clsLockProc.masterDisable = False
                                                clsNewLockProc.masterDisable = False
                                            End If
                                        ElseIf dupfix(0) = "M" Or dupfix(0) = "Z" Then
                                            ' M and Z need an owned slot whose lock still carries
                                            ' the taken name; the forwarded text loses all spaces,
                                            ' so M 5 is sent to that lock as *M5.
                                            If myLCI IsNot Nothing Then
                                                If myLCI.OwnerPC Is Me AndAlso myLCI.theComm.theLock = mySN Then
                                                    sendSockString(dupfix(0) + ":REQUESTED" + vbCrLf)
                                                    mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.toLocks, mySN, Replace("*" + dupfix.ToString, " ", "")))
                                                Else
                                                    sendSockString(dupfix(0) + ":GONE" + vbCrLf)
                                                End If
                                            Else
                                                sendSockString(dupfix(0) + ":NOBODY" + vbCrLf)
                                            End If
                                        ElseIf dupfix.Length >= 5 AndAlso dupfix.ToString.Substring(0, 5) = "#TIME" Then
                                            ' #TIME alone reports the adjusted time; any argument
                                            ' is refused.
                                            If dupfix.Length > 5 Then
                                                sendSockString(String.Format("#TIME adjustment not available in release build"))
                                            Else
                                                sendSockString(String.Format("#TIME IS {0}" + vbCrLf, AdjNow()))
                                            End If
                                        ElseIf dupfix.ToString = "#BYE" Then
                                            If Left(mySock.RemoteEndPoint.ToString, 10) = "127.0.0.1:" Then
                                                sendSockString("#OK" + vbCrLf)
                                                frmStart.theFrmStart.requestQuit()
                                            Else
                                                sendSockString("#DENIED" + vbCrLf)
                                            End If
                                        ElseIf dupfix.ToString = "#SHOW" Then
                                            If Left(mySock.RemoteEndPoint.ToString, 10) = "127.0.0.1:" Then
                                                sendSockString("#OK" + vbCrLf)
                                                frmStart.theFrmStart.requestShow()
                                            Else
                                                sendSockString("#DENIED" + vbCrLf)
                                            End If
                                        ElseIf dupfix.ToString = "#SALFUB" Then
                                            ' Each line of the scan result is streamed back with a
                                            ' #SALFUB: prefix.
                                            serverExtraCommands.ScanAllLocksForUnsealedBlocks(ConnectString2, Sub(st As String) sendSockString("#SALFUB: " & st & vbCrLf))
                                        ElseIf dupfix.ToString = "#USB" Then
                                            ' usbRequested keeps this session's share of the
                                            ' shared USB request counter at one, so repeated #USB
                                            ' or #NOUSB never unbalance it; the Finally block
                                            ' withdraws it on disconnect.
                                            If Not usbRequested Then
                                                usbRequested = True
                                                Interlocked.Increment(frmStart.theFrmStart.usbTurnOnRequests)
                                                frmStart.theFrmStart.updateIcons()
                                            End If
                                        ElseIf dupfix.Length >= 13 AndAlso dupfix.ToString.Substring(0, 13) = "#USBHIDLSMON " Then
                                            ' The name is everything after the 13-character
                                            ' prefix, including any further spaces.
                                            frmStart.usbHidLsmonName = dupfix.ToString.Substring(13)
                                            showMsg("Setting USBHIDLSMON name " & frmStart.usbHidLsmonName)
                                        ElseIf dupfix.ToString = "#NOUSB" Then
                                            If usbRequested Then
                                                usbRequested = False
                                                Interlocked.Decrement(frmStart.theFrmStart.usbTurnOnRequests)
                                                frmStart.theFrmStart.updateIcons()
                                            End If
                                        ElseIf dupfix.ToString = "#AUTOBYE" And Left(mySock.RemoteEndPoint.ToString, 10) = "127.0.0.1:" Then
                                            ' #AUTOBYE asks for the application to quit when this
                                            ' session ends, which happens only if the background
                                            ' menu item is checked.
                                            bothQuit = True
                                        ElseIf dupfix.ToString = "#CANCELBYE" And Left(mySock.RemoteEndPoint.ToString, 10) = "127.0.0.1:" Then
                                            bothQuit = False
                                        Else
                                            ' Unknown commands are answered with their first
                                            ' character and a question mark.
                                            sendSockString(dupfix(0) + "?" + vbCrLf)
                                        End If
                                    End If
                                    dupfix.Length = 0
                                Catch ex As Exception
                                    ' A failing command is logged and discarded, and the session
                                    ' stays open.
                                    showErrMsg("Command failed: Command (" + dupfix.ToString() + ") Exception (" _
                                               + ex.ToString + ") in TCP server (" + ThreadName + ")")
                                    dupfix.Length = 0
                                End Try
                            End If
                        ElseIf commandName.anyData() Then
                            ' Only fromLocks messages are relayed; those for this session's lock
                            ' or for no lock are sent plain, and others are marked ## with their
                            ' lock name.
                            Dim bq As clsServQueueInfo = commandName.read()

                            If bq.messageType = enumServQueueMsg.fromLocks Then
                                If bq.theLock Is Nothing OrElse bq.theLock = mySN Then
                                    sendSockString(bq.msg + vbCrLf)
                                Else
                                    sendSockString("## " + bq.msg + "(" + bq.theLock + ")" + vbCrLf)
                                End If
                            End If
                        ElseIf myLCI IsNot Nothing AndAlso myLCI.theLock = mySN Then
                            If myLCI.theProc IsNot Nothing Then
                                ' Status is sent only when the processor's curStat object changes,
                                ' compared by reference, and at most once per second, because
                                ' lastSentTime is pushed one second ahead.
                                If myLCI.theProc.curStat IsNot lastmsg Then
                                    If lastSentTime < AdjNow() Then
                                        lastSentTime = AdjNow().AddSeconds(1)
                                        lastmsg = myLCI.theProc.curStat
                                        Dim newst As String
                                        If lastmsg IsNot Nothing Then
                                            ' Format is %I:cur/max:text, or a bare %I: when there
                                            ' is no status.
                                            newst = "%I:" + lastmsg.cur.ToString + "/" + lastmsg.max.ToString + ":" + lastmsg.st + vbCrLf
                                        Else
                                            newst = "%I:" + vbCrLf
                                        End If
                                        ' When the previous line shows IDLE at 0-based positions
                                        ' 7-10 and the new line has the same length, the 14th
                                        ' character (1-based Mid) is copied from the new line into
                                        ' the old one first, so lines differing only there compare
                                        ' equal and are not resent.
                                        If lastst <> newst AndAlso lastst IsNot Nothing AndAlso newst IsNot Nothing AndAlso lastst.Length > 16 AndAlso newst.Length = lastst.Length AndAlso lastst.Length >= 11 AndAlso lastst.Substring(7, 4) = "IDLE" Then
                                            Mid(lastst, 14, 1) = Mid(newst, 14, 1)
                                        End If
                                        If lastst <> newst Then
                                            lastst = newst
                                            sendSockString(lastst)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' With nothing to read, relay or report, the loop idles for 100 ms.
                            Thread.Sleep(100)
                        End If
                    End While
                End If
            Catch ex As SocketException
                ' A socket error is reported as DEADSOCKET and replaces the GOODBYE message.
                mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, "", "DEADSOCKET:" + idup + ":" + AdjNow().ToString))

                Nothingrecently = True
            Finally
                If usbRequested Then
                    usbRequested = False
                    Interlocked.Decrement(frmStart.theFrmStart.usbTurnOnRequests)
                    frmStart.theFrmStart.updateIcons()
                End If
                If Not Nothingrecently Then
                    mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, "", "GOODBYE:" + idup + ":" + AdjNow().ToString))
                End If
                ' Marking the session disposed lets other sessions treat its slots as unowned in L
                ' and T.
                disposedValue = True

                ' A socket still owned here is queued on clsComm.zombieSocketQueue instead of
                ' being closed in this method.
                If mySock IsNot Nothing Then
                    clsComm.zombieSocketQueue.write(mySock)
                    mySock = Nothing
                End If
                ' If this session still owns a lock whose channel has reqFastValue above zero, *M0
                ' is sent to that lock as the session ends.
                If myLCI IsNot Nothing AndAlso myLCI.OwnerPC Is Me AndAlso myLCI.theComm IsNot Nothing AndAlso myLCI.theComm.reqFastValue > 0 Then
                    mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.toLocks, mySN, "*M0"))
                End If
                myLCI = Nothing
            End Try
            ' This runs after Finally, so a Ctrl-\ exit also reaches the quit check and the
            ' callback; an exception other than SocketException skips both, and the outer handler
            ' only logs it.
            If bothQuit And frmStart.theFrmStart.mnuBackground.Checked Then
                frmStart.theFrmStart.requestQuit()
            End If
            callBack(Me)
        Catch ex As Exception
            showErrMsg("Exception (" _
                       + ex.ToString + ") in TCP server (" + ThreadName + ")")
        End Try

    End Sub

    Dim disposedValue As Boolean = False
    Public ReadOnly Property isDisposed As Boolean
        Get
            Return disposedValue
        End Get
    End Property

    ''' <summary>
    ''' Closes the socket at most once, when called through Dispose; disposedValue is set in
    ''' Finally, so the object counts as disposed even if Close throws.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not disposedValue Then
                If disposing Then
                    mySock.Close()
                End If
            End If
        Finally
            disposedValue = True
        End Try
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
