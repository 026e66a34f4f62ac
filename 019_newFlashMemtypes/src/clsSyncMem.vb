Friend Class clsSyncMem
    Implements IDisposable
    Implements iClsSyncMem
    ''' <summary>
    ''' The 16-byte key from the last successful doLogin; a -3 result sets it to Nothing.
    ''' </summary>
    Public lockPW() As Byte

    'messy thing here;  We need to produce an iClsSyncmem object because that i/face type is used as a key 
    ' to make connInfo records.   The connInfo record is NEEDED by the GUI event so we need them in 
    ' connInfo so we can get an iClsSyncMem to an object to use as a shortcut.
    ' But we can't add ICLsSyncMem on our class def because of the hell threading model.  So we just plant
    ' the reference to this object in iclsSyncMem explicitly for ConnInfo creation...   That makes the
    ' passed object have to be MUCH more well-defined.
    ' Maybe theLock should be write-protected BUT it cant be nothing at all because the GUI uses it
    ' or is it the GUI's problem?  All acccess to synchMem OUGHT to be being locked properly so
    ' we don't care about theLock changing while the GUI is using it.  Too bad it's not.

    Public Property theLock As String Implements iClsSyncMem.theLock
        Get
            Return _theLock
        End Get
        Set(value As String)
            'kick the watchdog if we're losing informtion here
            If _theLock > "0" And _theLock <> value Then
                ' possible detail that silent fix can deal with
                mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, _theLock, "%E:G"))
                msMainCom.packetLogQueue.write(New clsComm.packetLogItem("(Lock vanished)"))
            End If
            _theLock = value
        End Set
    End Property
    Public _theLock As String = "----------------" ' // defined only for connInfo keyist

    Public Property reqFastValue() As Integer Implements iClsSyncMem.reqFastValue
        Get
            Return _reqFastValue
        End Get
        Set(ByVal value As Integer)
            _reqFastValue = value
        End Set
    End Property
    Public _reqFastValue As Integer  '  // mirrors required LFCPM bit control on embedded
    Public currFastValue As Integer '    // last command sent to fast mode cmd

    Public currBusy As Integer    ' //Reflect's the DUE bit in the SR register on lock.  0=slow
    '                       //Last Value sent to LFCPM

    Public ReadOnly Property isDisposed As Boolean Implements iClsSyncMem.isDisposed
        Get
            Return _isDisposed
        End Get
    End Property
    Private _isDisposed As Boolean

    ReadOnly Property msMainCom As clsComm Implements iClsSyncMem.msMainCom        '// com port for main command exchange
        Get
            Return _msMainCom
        End Get
    End Property
    Public _msMainCom As clsComm     ' // com port for main command exchange

    ''' <summary>
    ''' pageSize is the 512 data bytes plus 16 more; the commit packets carry 13 of those extra
    ''' bytes.
    ''' </summary>
    Public Const pageSize As Integer = 528
    Public Const dataSize As Integer = 512
    Public Const pageCountOfs As Integer = 8

    ''' <summary>
    ''' Empty, not Nothing: tryAskSyskey returns it on a refusal, so callers can tell refusal from a
    ''' failed exchange by Length.
    ''' </summary>
    Private frcRefused As Byte() = New Byte(-1) {}


    Public Function tryExchangeCommands(ByVal cmds As Byte()(), ByVal numCmds As Integer) As Integer
        ' Building the message reads cmds(0)(1), so cmds must hold at least one command even when
        ' numCmds is 0.
        Return tryExchangeCommands(cmds, numCmds, "Cmds..." & cmds.Length & ":" & hex2(cmds(0)(1)))
    End Function
    ''' <summary>
    ''' Sends cmds(0) to cmds(numcmds-1) through a window that grows from 1 and writes each reply
    ''' over its command, so the caller reads replies back from cmds. Returns numcmds or throws; a
    ''' reqlength of 0 or less skips the reply length check.
    ''' </summary>
    Public Function ExchangeCommands(ByVal cmds As Byte()(), ByVal numcmds As Integer, ByVal reqlength As Integer, ByVal msg As String) As Integer

        Dim startOut As Integer    ' // first cmd index to be sent
        Dim endIn As Integer    ' //first reply index
        Dim failCount As Integer = 0
        Dim replyPkt As Byte()

        Dim stream As Integer = 1    '  // number of commands we're pushing in advance of the replies

        If msg Is Nothing OrElse msg = "" Then
            msg = "Communicating"
        End If

        frmWait.updateMsg(msg, 0, numcmds)
        startOut = 0
        endIn = 0

        While startOut < numcmds Or endIn < numcmds
            ' // fill the hopper  :-)
            While startOut - endIn < stream And startOut < numcmds
                ' //check for idle through
                If startOut - endIn > 1 AndAlso
                (cmds(startOut - 1)(1) = 82 OrElse cmds(startOut - 2)(1) = 82) Then Exit While

                msMainCom.sendPacket(cmds(startOut), 0)
                startOut += 1
            End While

            If failCount > 0 Then frmWait.updateMsg(msg & "/" & failCount.ToString, endIn, numcmds) Else frmWait.updateMsg(msg, endIn, numcmds)

            If endIn < numcmds Then
                ' // snowball accuracy in firmware in LAC revs so bump up the timeout in failure mode to 5 seconds
                replyPkt = msMainCom.tryGetPacket(If(failCount < 2, 500, 5000))

                ' // if no reply, or if the reply is hopelessly disconnected from our output information
                ' // hopelessly means the length is <4 (so the reply check can be made) or the address field differs
                ' // also we don't wait for the actual reply length field to agree because if we're on a constantly
                ' // failing comm system, we can have infinte blockage on that condition.

                Dim processOK As Boolean = True

                If replyPkt Is Nothing Then
                    showPurpleMsg("Packet timeout" & msMainCom.commType & ": " & hexArr(cmds(endIn), 0, cmds(endIn)(3)))
                    processOK = False
                ElseIf replyPkt.Length >= 4 AndAlso replyPkt(2) = cmds(endIn)(2) Then
                    ' // if replylength given && real length doesn't agree ||  real cmd # isn't paired to initial command
                    If (reqlength > 0 And reqlength <> replyPkt(3)) OrElse replyPkt(3) > replyPkt.Length OrElse (replyPkt(1) <> (cmds(endIn)(1) Or &H80)) Then
                        ' // implied NAC or some worse protocol failure
                        showErrMsg("Remote Failure " & msMainCom.commType)
                        showErrMsg("Attempt was: " & hexArr(cmds(endIn), 0, cmds(endIn)(3)))
                        showErrMsg("Reply was: " & hexArr(replyPkt, 0, replyPkt.Length))
                        ' &HEF is the lock's refusal reply; it surfaces as jxRefused so callers
                        ' can tell it from a data error.
                        If replyPkt(1) = &HEF Then Throw New jxRefused("exchangeCmds(#" & endIn.ToString & " refused)") '//  just an FRC refusal
                        Throw New jxDataErr("exchangeCmds(#" & endIn.ToString & " data length " & replyPkt(3).ToString & "/" & reqlength.ToString & " cmd=" & hex2(replyPkt(1)) & "/" & hex2(cmds(endIn)(1)))
                    End If

                    'throw the reply back in the hopper for further processing
                    cmds(endIn) = replyPkt

                    endIn += 1
                    failCount = 0
                    ' Each good reply widens the window by one, up to maxStreaming; any failure
                    ' drops it back to 1.
                    If stream < msMainCom.maxStreaming Then stream += 1
                Else
                    processOK = False
                End If

                If Not processOK Then
                    failCount += 1
                    ' // fail on > 5 retries in a buffer group
                    If failCount > 5 Then Throw New jxErr("Packet failure after retries on port " & msMainCom.commType)
                    ' // if there's a failure we pretent none of the packets got out
                    msMainCom.packetSeq = byt(msMainCom.packetSeq - startOut + endIn)
                    startOut = endIn
                    stream = 1 ' // in a failure, just go back to sequential mode
                End If
            End If

        End While

        frmWait.updateMsg(msg & " done", numcmds, -1)
        Return endIn

    End Function

    ''' <summary>
    ''' Same window exchange without any reply checks: the full maxStreaming window from the start,
    ''' replies stored in arrival order. After more than ten empty reads in a row it stops and
    ''' returns how many replies came, which can be less than numCmds.
    ''' </summary>
    Public Function tryExchangeCommands(ByVal cmds As Byte()(), ByVal numCmds As Integer, ByVal msg As String) As Integer
        Dim bufhi As Integer    ' // first cmd index to be sent
        Dim buflo As Integer    ' //first reply index
        Dim replyPkt As Byte()
        Dim windowSize As Integer

        windowSize = msMainCom.maxStreaming

        Dim failCount As Integer = 0

        If msg Is Nothing OrElse msg = "" Then msg = "Communicating"

        frmWait.updateMsg(msg, 0, numCmds)

        While bufhi < numCmds Or buflo < numCmds
            While bufhi - buflo < windowSize And bufhi < numCmds
                ' //check for idle through
                If bufhi - buflo > 1 AndAlso
             (cmds(bufhi - 1)(1) = 82 OrElse cmds(bufhi - 2)(1) = 82) Then Exit While

                msMainCom.sendPacket(cmds(bufhi), 0)

                bufhi += 1
            End While

            If failCount > 0 Then frmWait.updateMsg(msg & "/" & failCount.ToString, buflo, numCmds) Else frmWait.updateMsg(msg, buflo, numCmds)

            If buflo < numCmds Then
                replyPkt = msMainCom.getPacket

                If replyPkt Is Nothing Then
                    failCount += 1
                    If failCount > 10 Then Exit While
                Else
                    failCount = 0
                    'throw the reply back in the hopper for further processing
                    cmds(buflo) = replyPkt

                    buflo += 1
                End If
            End If

        End While

        frmWait.updateMsg(msg & " done", numCmds, -1)
        Return buflo
    End Function

    Public Function ExchangeCommands(ByVal cmds As Byte()(), ByVal numCmds As Integer, ByVal ReqLength As Integer) As Integer
        Return ExchangeCommands(cmds, numCmds, ReqLength, "Cmds..." & cmds.Length & ":" & hex2(cmds(0)(1)))
    End Function
    Public Function exchangeCommand(ByVal opkt As Byte(), ByVal reqLength As Integer) As Byte()
        Return exchangeCommand(opkt, reqLength, "Command...")
    End Function
    Public Function exchangeCommand(ByVal opkt As Byte(), ByVal reqLength As Integer, ByVal msg As String) As Byte()
        Dim cmds(0)() As Byte
        cmds(0) = opkt
        ' The reply replaces opkt in the one-element array; communication failures throw from
        ' ExchangeCommands.
        If ExchangeCommands(cmds, 1, reqLength, msg) > 0 Then
            exchangeCommand = cmds(0)
        Else
            exchangeCommand = Nothing
        End If
    End Function


    ''' <summary>
    ''' Returns 0 once the lock echoes the sync packet, -1 when the retry budget is used up.
    ''' </summary>
    Public Function doStartSync() As Integer
        Const syncMsgSize As Integer = 16
        Dim syncMsgout(syncMsgSize - 1) As Byte
        Dim syncIn() As Byte
        ' Retry budget: a failed round costs 1, plus 5 when it ended on a timeout, plus 20 when
        ' the port heard nothing. The inner loop only ends on a timeout or a match, so a failed
        ' round costs at least 6: a lock that talks but never echoes gets 5 rounds, a silent port
        ' gets 2 (30 to 4, then to -22).
        Dim iErr As Integer = 30
        Dim hadReply As Boolean

        Dim oldheardAnything As Boolean = msMainCom.heardAnything

        Try

            Do
                syncMsgout(1) = &H0
                syncMsgout(3) = syncMsgSize
                For i As Integer = 4 To syncMsgSize - 1
                    ' The payload is random each round, so an echo of an earlier round's packet is
                    ' unlikely to pass the byte check below.
                    syncMsgout(i) = Rnd(2) * 255
                Next
                msMainCom.heardAnything = False  ' // sync is a chance to an unknown agreement on the speed you have to play at
                msMainCom.sendPacket(syncMsgout, 0)
                Do
                    syncIn = msMainCom.tryGetPacket
                    hadReply = False
                    If syncIn Is Nothing Then Exit Do ' timeout
                    If syncIn.Length = syncMsgSize Then
                        If syncIn(1) = &H80 Then
                            hadReply = True
                            For i As Integer = 2 To syncMsgSize - 1
                                If syncIn(i) <> syncMsgout(i) Then hadReply = False
                            Next
                            ' // if we got a sync reply, quit trying to sync
                            If hadReply Then Exit Do
                        End If
                    End If
                Loop

                ' // sync has to be a full loopback, serial # and all
                If hadReply = True Then Exit Try

                If syncIn Is Nothing Then iErr -= 5

                ' // if we've heard something
                If Not msMainCom.heardAnything Then iErr -= 20

                iErr -= 1
            Loop Until iErr <= 0
            Return -1

        Finally
            ' // reset the heardAnything, because if we have MORE comm traffic, we're counting on this to discriminate
            ' // trying to find sync from trying to find a reply after sync is achieved on initial testing. (I think)
            If oldheardAnything Then msMainCom.heardAnything = True
        End Try

        If hadReply = False Then Return -1
        Return 0


    End Function

    ''' <summary>
    ''' Turns an 8-byte FRC into a 16-byte key through two exchanges. Returns the key, Nothing when
    ''' an exchange fails, or the empty frcRefused when the lock answers &amp;HEF.
    ''' </summary>
    Private Function tryAskSyskey(ByVal frc As Byte()) As Byte()
        Dim keymsg(4) As Byte
        Dim keyReply() As Byte

        If frc Is Nothing OrElse frc.Length <> 8 Then Throw New jxErr("tryOneLogin: Invalid FRC length")
        Dim seedstate(15) As Byte
        ' // initialize seedstate
        Array.Copy(frc, 0, seedstate, 0, 8)
        Array.Copy(frc, 0, seedstate, 8, 8)

        keymsg(1) = 2
        keymsg(3) = 5
        keymsg(4) = 2

        msMainCom.sendPacket(keymsg, 0)
        keyReply = msMainCom.getPacket

        If keyReply Is Nothing OrElse keyReply.Length <> 20 OrElse keyReply(1) <> &H82 Then
            ' // Failed attempt to request salted FRC
            Return Nothing
        End If

        ' Two passes of 250 cycles, each cycle three skipjack_encrypt calls over reply bytes 4 to
        ' 19; the intermediate is logged after the first pass.
        For po As Integer = 1 To 2
            For cycle As Integer = 1 To 250
                skipjack_encrypt(keyReply, 12, seedstate, 1)
                skipjack_encrypt(keyReply, 8, seedstate, 6)
                skipjack_encrypt(keyReply, 4, seedstate, 0)
            Next
            If po = 1 Then showMsg("FRC INTERMEDIATE: " & hexArr(keyReply, 4, 16))
        Next

        ' The reply carries &H82; setting byte 1 back to 2 sends the transformed block as a
        ' command.
        keyReply(1) = 2
        msMainCom.sendPacket(keyReply, 0)
        keyReply = msMainCom.getPacket
        ' //Keyreply may be nothing, in which cas, processing falls through
        ' // otherwise it's of a length >> 4 for an 8 byte comparison of state...

        If keyReply Is Nothing OrElse keyReply.Length < 4 Then
            ' // Cannot acknowledge salted FRC
            Return Nothing
        End If

        If keyReply(1) = &HEF Then
            ' // Failed to handshake
            Return frcRefused
        End If

        If keyReply(1) <> &H82 OrElse keyReply.Length < 20 Then
            ' // FRC is unacknowledged, misses code, or wrong unit field
            Return Nothing
        End If
        ' Three more cycles turn the lock's answer into the key; its bytes 4 to 19 then replace
        ' the seed.
        For cycle As Integer = 1 To 3
            skipjack_encrypt(keyReply, 12, seedstate, 1)
            skipjack_encrypt(keyReply, 8, seedstate, 6)
            skipjack_encrypt(keyReply, 4, seedstate, 0)
        Next
        ' // successful frc embedded here
        Array.Copy(keyReply, 4, seedstate, 0, 16)

        Return seedstate


    End Function


    Private Function tryOneLogin(ByVal sysKey As Byte()) As Integer
        ' //Try a login with a particular system key

        Dim keymsg(4) As Byte
        Dim keyReply() As Byte
        Dim myMITMode As Byte

        ' // Responds:  0: success
        ' //           -2: failed first reply
        ' //           -3: revealed unit info mismatch, or the second exchange fails or replies wrong
        ' //           -4: lock serial # unknown
        ' //           -6: anti-MITM mode disagrees with the port type


        ' // Try counter-key auth

        If sysKey Is Nothing OrElse sysKey.Length <> 16 Then Throw New jxErr("tryOneLogin: Invalid syskey length")

        keymsg(1) = 2
        keymsg(3) = 4

        msMainCom.sendPacket(keymsg, 0)
        keyReply = msMainCom.getPacket

        If keyReply Is Nothing OrElse keyReply.Length <> 20 OrElse keyReply(1) <> &H82 Then
            Return -2
        End If

        ' // do the encryptions
        For po As Integer = 1 To 2
            ' // iterate through the encryption 3 times
            For cycle As Integer = 1 To 3
                skipjack_encrypt(keyReply, 12, sysKey, 1)
                skipjack_encrypt(keyReply, 8, sysKey, 6)
                skipjack_encrypt(keyReply, 4, sysKey, 0)
            Next
            If po = 1 Then
                ' // Try revealed info.
                ' // jx returns something entirely encrypted by the private system key ;-)
                Dim lockSN As Byte() = HexToArr(theLock)
                If lockSN Is Nothing Then Return -4
                ' After the first three cycles, reply bytes 13 to 19 must equal serial bytes 1 to
                ' 7 taken from theLock, so doGetLockInfo has to have set it.
                If arraysEqual(keyReply, 13, lockSN, 1, 7) = False Then Return -3
                ' // def high nyb = hi unit, def nyb = low
                ' // iow &80 = usb unit, &40 = net unit, 00 = local unit, c0 = oops
                ' // the anti-MITMODE byte is XORed against the first physical byte to
                ' // hide it and break the embedded serial # better.
                myMITMode = keyReply(12) Xor lockSN(0)
                ' If both &H40 and &H80 are set, one of the two checks always returns -6, whatever
                ' the port.
                If (myMITMode And &H40) Then
                    ' // check for MITM sys int claim on net
                    If msMainCom.commType.Contains("USB") Then Return -6
                    showMsg("Anti-MIM says network")
                End If
                If (myMITMode And &H80) Then
                    ' // check for MITM sys int claim on USB
                    If Not msMainCom.commType.Contains("USB") Then Return -6
                    showMsg("Anti-MIM says USB")
                End If
                If myMITMode = 0 Then showMsg("Anti-MIM not active")
            End If
        Next

        ' The block after all six cycles goes back as a command; any answer other than &H82 gives
        ' -3, the same code as a serial mismatch.
        keyReply(1) = 2
        msMainCom.sendPacket(keyReply, 0)
        keyReply = msMainCom.getPacket


        If keyReply Is Nothing OrElse keyReply.Length < 4 OrElse keyReply(1) <> &H82 Then
            '' // Reply error on the second part of the login
            '// this means that the current packet integrity is burned, even
            '//           if it seems later to work out.
            Return -3
        End If

        Return 0
    End Function

    Public Function doLogin(ByVal sysKey As Byte()) As Integer
        ' //Try to log into from-scratch unit with null locks, FRC salted or pre-salted lock
        '/            frc can be a syskey or an FRC

        Dim keymsg(4) As Byte  ' //outgoing message
        Dim keyReply() As Byte ' //incoming cmessage
        Dim reply As Integer

        ' An 8-byte key is taken as an FRC and replaced by the derived key. A refusal returns the
        ' empty frcRefused, which fails the length test below and falls back to the all-&HFF key.
        If (sysKey IsNot Nothing AndAlso sysKey.Length = 8) Then
            sysKey = tryAskSyskey(sysKey)
            If (sysKey Is Nothing) Then Return -2 ' // FRC is unreadable
        End If


        ' // try sending either a nul password or a salted FRC password

        If (sysKey Is Nothing OrElse sysKey.Length <> 16) Then
            ' //If no pw, Try FF's
            sysKey = New Byte(15) {}
            For i As Integer = 0 To 15
                sysKey(i) = &HFF
            Next
        End If

        showMsg("About to try login: (" & hexArr(sysKey) & ")")
        reply = tryOneLogin(sysKey)
        ' lockPW changes only on success or a -3; -2, -4 and -6 leave the previous value.
        If reply = 0 Then
            ' // if we've succeeded in logging in, the sysKey is the new lockPW
            lockPW = sysKey
            showMsg("Worked directly: (" & hexArr(sysKey) & ")")
            Return 0
        End If

        ' // if we've failed just because the password is wrong
        If (reply = -3) Then
            lockPW = Nothing
            showMsg("Didn't work directly")


            ' //Try reading the lock's memory too see if it's got the syskey in it
            keymsg(1) = 2
            keymsg(3) = 5
            keymsg(4) = 1
            msMainCom.sendPacket(keymsg, 0)
            keyReply = msMainCom.getPacket

            ' // If the password does not seem to match enough to even construct a hand, it failed.
            If keyReply IsNot Nothing AndAlso keyReply.Length = 20 Then
                sysKey = New Byte(15) {}
                Array.Copy(keyReply, 4, sysKey, 0, 16)
                reply = tryOneLogin(sysKey)
                ' // if we've succeeded in logging in, the sysKey is the new lockPW
                If reply = 0 Then
                    lockPW = sysKey
                    showMsg("Seems like we have new passcode for lock " & _theLock)
                    clsMemLock.savePassword(_theLock, sysKey)
                End If
            End If


        End If
        Return reply
    End Function

    ' //scan the lock for lock information
    ' //lock serial # and Version, and put it in public variables (as bytes)
    ' // in the object.

    Public Sub doGetLockInfo(ByRef serNumber As Byte(), ByRef version As String)
        Dim msOut As Byte() = New Byte(3) {}
        Dim replyPacket As Byte()

        Try
            msOut(1) = &H1
            ' //2 byte address
            msOut(3) = 4
            msMainCom.sendPacket(msOut, 0)
            Try
                replyPacket = msMainCom.getPacket
            Catch ex As jxCommErr
                Throw New jxCommErr("getLockInfo: Comm error in serial # and version", ex)
            End Try
            ' Byte 3 is the reply length: at least 12 to cover the 8 serial bytes at offset 4, and
            ' bytes 12 up to it are the version text, one char per byte.
            If replyPacket Is Nothing OrElse replyPacket.Length < 4 OrElse replyPacket(1) <> &H81 OrElse replyPacket(3) < 12 OrElse replyPacket(3) > replyPacket.Length Then Throw New jxDataErr("getLockInfo: Data error in serial # and version")
            serNumber = New Byte(7) {}
            Array.Copy(replyPacket, 4, serNumber, 0, 8)
            Dim stmp As String = ""
            For ii As Integer = 12 To replyPacket(3) - 1
                stmp += ChrW(replyPacket(ii))
            Next

            version = stmp
            ' theLock becomes 16 hex chars; tryOneLogin reads the serial back from it.
            theLock = hexArr(serNumber, 0, 8)
            CurrentThreadInfoHolder.currentThreadInfo2 = msMainCom.commStat & ":" & theLock


        Catch
            ' Any failure resets theLock to the dash placeholder, which the setter does not report
            ' as a lost lock, and rethrows.
            theLock = New String("-"c, 16)
            CurrentThreadInfoHolder.currentThreadInfo2 = "(Unknown lock)"
            Throw
        End Try

    End Sub

    Public Sub doGetLockFlashFormat(ByRef lockInfo As UInt16())
        Dim replyPacket As Byte()
        Dim numUI As Integer

        Dim msOut As Byte() = New Byte(3) {}

        msOut(1) = &H3F
        ' //2 byte address
        msOut(3) = 4

        msMainCom.sendPacket(msOut, 0)
        Try
            replyPacket = msMainCom.getPacket
        Catch ex As jxCommErr
            Throw New jxCommErr("getLockInfo: Comm error in flash parameters", ex)
        End Try
        If replyPacket Is Nothing OrElse replyPacket.Length < 4 OrElse replyPacket(1) <> &HBF OrElse replyPacket(3) < 6 OrElse replyPacket(3) > replyPacket.Length Then Throw New ApplicationException("getLockInfo: Data error in flash parameters")
        ' Each value is 2 bytes after the 4-byte header. Example: length 10 gives 3 values at
        ' offsets 4, 6 and 8; an odd length drops its last byte.
        numUI = (replyPacket(3) - 4) \ 2

        ReDim lockInfo(numUI - 1)

        For lx As Integer = 0 To numUI - 1
            lockInfo(lx) = getUI(replyPacket, 4 + lx * 2)
        Next lx

    End Sub


    Public Function doSendFastModeCmd(ByVal newmode As Integer) As Boolean


        Dim msOut(4) As Byte ' // a command only makes sense on bytes, and all 3 bytes available.  also, the 'a' command allways has a lock address

        msOut(1) = &H7F
        msOut(3) = 5
        msOut(4) = byt(newmode)

        msOut = exchangeCommand(msOut, 0, "Fast mode: " & hex2(newmode))

        currFastValue = newmode

        If msOut Is Nothing Then Return False
        ' A good reply echoes the mode byte, so its length field is 5.
        Return msOut(3) = 5

    End Function

    Public Function doSpecial(ByVal newmode As Integer) As Boolean
        Dim msOut(4) As Byte ' // a command only makes sense on bytes, and all 3 bytes available.  also, the 'a' command allways has a lock address

        msOut(1) = &H7E
        msOut(3) = 5
        msOut(4) = byt(newmode)
        ' Modes 1 and 0 carry extra bytes after the mode byte; byte 3 follows the new length.
        If newmode = 1 Then
            ReDim Preserve msOut(8)
            msOut(3) = 9
            msOut(5) = &HDE
            msOut(6) = &HC0
            msOut(7) = &HAD
            msOut(8) = &HBE

        End If
        If newmode = 0 Then
            ReDim Preserve msOut(5)
            msOut(3) = 6
            msOut(5) = 1
        End If
        msOut = exchangeCommand(msOut, 0, "Special mode: " & hex2(newmode))
        If msOut Is Nothing Then Return False
        ' Success here is a reply with no data, length field 4.
        Return msOut(3) = 4

    End Function

    Public Sub doSetFastSlowMode(ByVal newMode As Integer, ByVal timeout As Integer)
        'Set the mode of the LFCPM to feast or famine, with error recovery in case it
        ' doesn't work.   If the the lock is unresponsive,  a jxCommErr is thrown

        Dim startTimer As Double
        Dim curTimer As Double
        Dim timeoutSec As Double

        timeoutSec = timeout / 1000

        startTimer = Microsoft.VisualBasic.DateAndTime.Timer

        ' Only modes with bit 0 set are retried and rolled back; other modes are sent once and the
        ' result ignored.
        If (newMode And 1) Then
            ' A throw from this first attempt is not caught here and skips the rollback.
            If Not doSendFastModeCmd(newMode) Then
                Try
                    Do
                        If doSendFastModeCmd(newMode) Then Exit Sub
                        ' Timer counts seconds since midnight, so past midnight curTimer is
                        ' negative and the elapsed time is curTimer + 86400. Example: start 86398,
                        ' now 4, timeout 5000: curTimer -86394 is above -86395, so 6 s have passed
                        ' and the loop ends.
                        curTimer = Microsoft.VisualBasic.DateAndTime.Timer - startTimer
                    Loop Until curTimer > timeoutSec Or (curTimer < 0 And curTimer > (timeoutSec - 86400))
                    ' // if we failed to sleep properly, we MUST assume that it worked, but at least try to wake it up.
                    ' // followed by a BUSY signal so the lock is not comprpomised, but we also know its awake.
                    ' // we don't return, we ALWAYS throw when we get a timeout here.
                    Throw New jxCommErr("fastMode not acknowledged")
                Catch ex As jxCommErr
                    Try
                        ' The rollback sends the same mode with bit 0 cleared. If it throws, the
                        ' unit state is unknown (jxLimbo); otherwise jxBusy is thrown, even when
                        ' the rollback reply was not a clean ack.
                        doSendFastModeCmd(newMode And Not 1)
                    Catch ex2 As Exception
                        Throw New jxLimbo("doSetFastMode: Unit in limbo", ex2)
                    End Try
                    Throw New jxBusy("doSetFastMode: Unit restored", ex)
                End Try
            End If
        Else
            doSendFastModeCmd(newMode)
        End If

    End Sub

    ' //read the lock's time in SS2000 epoch
    Public Function doGetTime() As UInteger

        Dim timeCmd(7) As Byte
        Dim timereply() As Byte

        timeCmd(1) = &H8
        timeCmd(3) = 4
        timereply = exchangeCommand(timeCmd, 8)

        If timereply Is Nothing OrElse timereply.Length < 8 OrElse timereply(1) <> &H88 Then Throw New jxCommErr("No reply to date request")

        ' The lock sends the count in the opposite byte order from what getUL reads, so the four
        ' bytes are flipped first.
        Array.Reverse(timereply, 4, 4)

        Return getUL(timereply, 4)

    End Function

    ' // write the lock's time to SS2000 epoch
    Public Sub doSetTime()
        Dim timeCmd(7) As Byte
        Dim timereply() As Byte


        timeCmd(1) = &H48
        timeCmd(3) = 8
        ' CUInt throws OverflowException if the PC clock is before the epoch.
        putL(timeCmd, 4, CUInt((AdjDateTime.UtcNow - #1/1/2000#).TotalSeconds))

        ' Same flip as doGetTime, going the other way.
        Array.Reverse(timeCmd, 4, 4)

        timereply = exchangeCommand(timeCmd, 4)

        If timereply Is Nothing OrElse timereply(1) <> &HC8 Then Throw New jxCommErr("No reply to date request")

    End Sub

    ' // true if the lock's time differs from the PC's by more than maxErr seconds
    Public Function checkTime(ByVal maxErr As Integer) As Boolean

        Dim pcTime As UInt32
        Dim lkTime As UInt32
        Dim delta As UInt32

        pcTime = (AdjDateTime.UtcNow - #1/1/2000#).TotalSeconds()
        lkTime = doGetTime()

        ' UInt32 subtraction that goes below zero throws OverflowException, so the larger value is
        ' always the minuend. Example: pc 1000, lock 995 gives 5, and maxErr 5 returns False since
        ' the test is strictly greater.
        If lkTime > pcTime Then
            delta = lkTime - pcTime
        Else
            delta = pcTime - lkTime
        End If

        Return delta > maxErr

    End Function

    Public Function DoSyncUpdatePC(ByVal oldLock As clsMemLock) As clsMemLock
        Dim readCmd(31) As Byte ' // read lock change status
        ' This array is reused for the page reads at three commands per flagged page, so its 32768
        ' slots cover at most 10922 flagged pages. Requests are overwritten in place by their
        ' replies.
        Dim getBlockGroup(32767)() As Byte '//we'll use lock.numPages / 512 = 32
        Dim cmdreply As Byte()
        Dim lockRevision As UInt32
        Dim lockChangeSeed As Integer
        Dim blockOrphanScan(oldLock.numPages - 1) As Byte
        Dim blockCheck As Long
        Dim BlockCheckLock As Long
        Dim subBlockByte As Integer
        Dim subBlock As Integer
        Dim listByte As Integer
        Dim newLock As clsMemLock = oldLock.Clone

        newLock.lastCommType = msMainCom.commType

        ' Even after a full read the loop goes round again, so a return needs one pass in which
        ' the revision did not move; ten passes with a moving revision end in the jxErr below.
        For countTests As Integer = 1 To 10

            ' //Find out how many times the quick setting has been changed
            readCmd(1) = &H22 ' // read quick count
            ' // array refers to page address twice?
            readCmd(3) = 4
            msMainCom.sendPacket(readCmd, 0)

            Do
                cmdreply = msMainCom.getPacket
                ' &H80 replies are skipped; that is the reply doStartSync waits for, so a late
                ' sync echo does not spoil the count read.
                If cmdreply Is Nothing OrElse cmdreply.Length < 4 Then Throw New jxDataErr("Sync: DataErr in changecount: " & hex2(msMainCom.packetSeq))
            Loop While cmdreply(1) = &H80
            If cmdreply(1) = &HA2 AndAlso cmdreply.Length >= 12 Then
            ElseIf cmdreply(3) > 6 AndAlso cmdreply.Length >= 6 Then
                Throw New jxDataErr("Sync: DataErr in changecount: " & hex2(msMainCom.packetSeq) & "/" & hexArr(cmdreply, 0, 6) & "...")
            Else
                Throw New jxDataErr("Sync: DataErr in changecount: " & hex2(msMainCom.packetSeq) & "/" & hexArr(cmdreply, 0, Math.Min(CInt(cmdreply(3)), cmdreply.Length)))
            End If
            lockRevision = getUL(cmdreply, 4)
            lockChangeSeed = getSL(cmdreply, 8)

            ' // getting another LFC bu8t without a changeSeed change means that it didn't change
            ' //but could've.
            If Not newLock.changeSeed = lockChangeSeed Then
                ' writeCount 0 disables the up-to-date test below and goes into every blockmap
                ' query as the baseline count.
                newLock.writeCount = 0
            End If

            ' // if we have what we're looking for, stop
            If (newLock.writeCount <> 0) And (newLock.writeCount = (lockRevision + 1)) Then Return newLock

            'BlockMap is read here

            For bockPointer As Integer = 0 To oldLock.numPages \ dataSize - 1
                ' dataSize doubles as the group size here: one blockmap reply covers 512 pages,
                ' 128 bytes of four pages each. Any remainder of numPages below a full 512 is not
                ' queried.
                getBlockGroup(bockPointer) = New Byte(10) {}
                getBlockGroup(bockPointer)(1) = &H20
                getBlockGroup(bockPointer)(3) = 10

                putUI(getBlockGroup(bockPointer), 4, bockPointer * dataSize)
                putL(getBlockGroup(bockPointer), 6, newLock.writeCount)

            Next

            Try
                ExchangeCommands(getBlockGroup, oldLock.numPages \ dataSize, 138, "Blockmap query")
            Catch ce As jxCommErr
                Throw New jxCommErr("Sync: Failed read bulk block status", ce)
            End Try

            For bockPointer As Integer = 0 To oldLock.numPages \ dataSize - 1

                blockCheck = 0

                '// Test if the last checksum is legit
                BlockCheckLock = getUL(getBlockGroup(bockPointer), 6)

                For subBlockByte = 0 To 127
                    ' Each blockmap byte packs four pages, two bits each, lowest bits first.
                    ' Example: &H1B marks pages +0 to +3 as states 3, 2, 1 and 0. State 0 is
                    ' unchanged, 1 is reread, 2 and 3 are zapped in the loop further down.
                    subBlock = getBlockGroup(bockPointer)(10 + subBlockByte)
                    For listByte = 0 To 3
                        blockOrphanScan(bockPointer * dataSize + subBlockByte * (4) + listByte) = (subBlock And 3)
                        If (subBlock And 3) = 0 Then
                            ' An unchanged page adds writeCount + blockType to the sum compared
                            ' with the lock's checksum at offset 6; a page the model holds as free
                            ' or zapped (128 and up) is reread instead.
                            If newLock.pages(bockPointer * dataSize + subBlockByte * (4) + listByte).blockType < 128 Then
                                blockCheck = blockCheck + newLock.pages(bockPointer * dataSize + subBlockByte * (4) + listByte).writeCount + newLock.pages(bockPointer * dataSize + subBlockByte * (4) + listByte).blockType
                            Else
                                blockOrphanScan(bockPointer * dataSize + subBlockByte * (4) + listByte) = 1
                            End If
                        End If
                        subBlock \= 4 ' divide by 4, so we work through 2 bit chunks
                    Next
                Next

                If blockCheck <> BlockCheckLock Then
                    ' // Locate the blocks are have different blocktypes or are shown differently deleted in either the block or change map
                    Dim submapGroup(15)() As Byte
                    Dim subBlockL2 As Integer

                    ' //checksum was different, so blockmap query failed.
                    For subBlockByte = 0 To 15
                        submapGroup(subBlockByte) = New Byte(5) {}
                        submapGroup(subBlockByte)(1) = &H20
                        submapGroup(subBlockByte)(3) = 6
                        putUI(submapGroup(subBlockByte), 4, bockPointer * dataSize + subBlockByte * (32))
                    Next

                    ' //Query for the submaps in that block
                    ExchangeCommands(submapGroup, 16, 166, "Submap query")

                    Dim matchBlocks As New System.Text.StringBuilder(String.Format("Oddities {0,8:X}/{1,8:X}:", lockRevision, newLock.writeCount))
                    Dim blockMapType, chageMapType As Byte
                    Dim lockCount, changeCount As UInt32

                    For subBlockByte = 0 To 15
                        For subBlockL2 = 0 To 31
                            lockCount = newLock.pages(bockPointer * dataSize + subBlockByte * 32 + subBlockL2).writeCount
                            changeCount = getUL(submapGroup(subBlockByte), 7 + subBlockL2 * 5)
                            blockMapType = newLock.pages(bockPointer * dataSize + subBlockByte * 32 + subBlockL2).blockType
                            chageMapType = submapGroup(subBlockByte)(6 + subBlockL2 * 5)

                            ' //search for different values of block type in the block/change map.
                            If blockMapType <> chageMapType AndAlso blockOrphanScan(bockPointer * dataSize + subBlockByte * 32 + subBlockL2) <> 1 Then
                                matchBlocks.Append(String.Format(ControlChars.CrLf & "Block {0,5:G} {1,4:G}.{2,8:G} {3,4:G}.{4,8:G}", bockPointer * dataSize + subBlockByte * 32 + subBlockL2, blockMapType, lockCount, chageMapType, changeCount))
                                blockOrphanScan(bockPointer * dataSize + subBlockByte * 32 + subBlockL2) = 1
                            End If
                            If blockMapType <> 255 AndAlso lockCount <> changeCount AndAlso blockOrphanScan(bockPointer * dataSize + subBlockByte * 32 + subBlockL2) <> 1 Then
                                matchBlocks.Append(String.Format(ControlChars.CrLf & "Block {0,5:G} {1,4:G}.{2,8:G} {3,4:G}.{4,8:G}", bockPointer * dataSize + subBlockByte * 32 + subBlockL2, blockMapType, lockCount, chageMapType, changeCount))
                                blockOrphanScan(bockPointer * dataSize + subBlockByte * 32 + subBlockL2) = 1
                            End If
                        Next
                    Next

                    showMsg(matchBlocks.ToString)

                End If

            Next


            ' // build a work queue for the pages which need updating from the change map
            Dim wx As Integer = 0

            For wa As Integer = 0 To oldLock.numPages - 1
                If blockOrphanScan(wa) = 1 Then
                    ' Step 176 gives offsets 0, 176 and 352, the three chunks of one 528-byte
                    ' page; the reply check and the page assembly below rely on this count and
                    ' order.
                    For subPages As Integer = 0 To 527 Step 176
                        getBlockGroup(wx) = New Byte(7) {}
                        getBlockGroup(wx)(1) = &H21
                        getBlockGroup(wx)(3) = 8
                        putUI(getBlockGroup(wx), 4, wa)
                        putUI(getBlockGroup(wx), 6, subPages)
                        wx += 1
                    Next subPages
                End If
            Next wa

            ' //REad all the blocks that could be affected.
            ' // wx is number of commands we're going to
            If wx Mod 3 > 0 Then Throw New jxErr("Sync: Reply count should be multiple of 3")

            Try
                ExchangeCommands(getBlockGroup, wx, 184, "Memory read")
            Catch ce As jxCommErr
                Throw New jxCommErr("Sync: Failed read block replies", ce)
            End Try

            ' // data is returned in the order of requests, but since the only data
            ' // field in common is the page address, we don't need id numbers for each chunk
            ' // OR at least we don't need to interleave the replies.  All we have to do is sort them currectly

            For wa As Integer = 0 To wx - 1
                ' // each page comes back in three 176 byte chunks
                If getUI(getBlockGroup(wa), 6) <> (176 * (wa Mod 3)) Then Throw New jxDataErr("Sync: Wrong page 0%3 offset (" & wa.ToString & "/" & getUI(getBlockGroup(wa), 6) & ")")
                If wa Mod 3 > 0 Then
                    If getUI(getBlockGroup(wa), 4) <> getUI(getBlockGroup(wa - 1), 4) Then Throw New jxDataErr("Sync: Expected page clustering absent (" & wa.ToString & ")")
                Else
                    If getUI(getBlockGroup(wa), 4) >= newLock.numPages Then Throw New jxDataErr("Sync: invalid page address (" & wa.ToString & "/" & getUI(getBlockGroup(wa), 4) & ")")
                    ' Clearing the flag here leaves 1 only on pages that were flagged for reading
                    ' but got no reply, which the next loop reports.
                    blockOrphanScan(getUI(getBlockGroup(wa), 4)) = 0
                End If
            Next wa

            ' // for every page that we thought had changed, but that we HAVEN'T read,
            ' // we mark the page as zapped

            For wa As Integer = 0 To oldLock.numPages - 1
                Select Case blockOrphanScan(wa)
                    Case 0
                    Case 1
                        Throw New jxDataErr("Sync: Page data mssing (" & wa.ToString & ")")
                    ' States 2 and 3 both zap the model page: blockType &HFF and writeCount all
                    ' ones.
                    Case 2
                        ' // we need to zap it
                        newLock.pages(wa).blockType = &HFF
                        newLock.pages(wa).writeCount = &HFFFFFFFFUI
                    Case 3
                        newLock.pages(wa).blockType = &HFF
                        newLock.pages(wa).writeCount = &HFFFFFFFFUI
                End Select
            Next wa

            Dim lockPage(newLock.pageSize - 1) As Byte

            '// successful finish
            For wa As Integer = 0 To wx - 1 Step 3
                Array.Copy(getBlockGroup(wa + 0), 8, lockPage, 0, 176)
                Array.Copy(getBlockGroup(wa + 1), 8, lockPage, 176, 176)
                Array.Copy(getBlockGroup(wa + 2), 8, lockPage, pageSize - 176, 176)

                newLock.importPageBytes(lockPage, 0, getUI(getBlockGroup(wa), 4))
            Next wa

            newLock.writeCount = lockRevision + 1
            newLock.changeSeed = lockChangeSeed

        Next countTests
        Throw New jxErr("Write count keeps changing!")

    End Function

    ' / returns false on an unstable or odd reading
    ' // We read the page repeatedly to see if its really inconsistant.
    Public Function checkPageStability(ByVal pgNum As Integer) As Boolean
        Dim pgCmd(pageSize - 1) As Byte
        Dim lkPg1(pageSize - 1) As Byte
        Dim lkPg2(pageSize - 1) As Byte
        Dim lkPg3(pageSize - 1) As Byte
        Dim pageReply() As Byte
        Dim dmpStr As New System.Text.StringBuilder
        Dim pgBlkOfst As Integer

        ' lkPg1 starts all ones and is ANDed, lkPg2 starts at zero and is ORed, so after ten reads
        ' a byte differs between them only if some bit changed. Example: reads &H0F and &H0E give
        ' &H0E and &H0F.
        For i As Integer = 0 To 527
            lkPg1(i) = &HFF
        Next

        ' // read the map in 176 byte chunks
        ' //insures that everything gets read.  I think...
        For pgBlkOfst = 0 To 527 Step 176

            For i As Integer = 1 To 10

                pgCmd = New Byte((8 - 1)) {}
                pgCmd(1) = &H21
                pgCmd(3) = 8

                putUI(pgCmd, 4, pgNum)
                putUI(pgCmd, 6, pgBlkOfst)
                ' reqLength -1 turns off the reply length check; the length is checked by hand
                ' below.
                pageReply = exchangeCommand(pgCmd, -1, "Check packet 0AFF")
                If pageReply Is Nothing OrElse pageReply.Length < 8 + 176 Then Throw New jxDataErr("checkPageStability: short page reply")

                For q As Integer = 0 To 175
                    lkPg1(q + pgBlkOfst) = lkPg1(q + pgBlkOfst) And pageReply(q + 8)
                    lkPg2(q + pgBlkOfst) = lkPg2(q + pgBlkOfst) Or pageReply(q + 8)
                Next

            Next i

            dmpStr.Length = 0
            dmpStr.Append("------------------> ")
            For c As Integer = 0 To 175
                If lkPg1(c + pgBlkOfst) <> lkPg2(c + pgBlkOfst) Then
                    dmpStr.Append("##")
                Else
                    dmpStr.Append("--")
                End If
            Next c
            msMainCom.packetLogQueue.write(New clsComm.packetLogItem(dmpStr.ToString))

        Next pgBlkOfst


        For muff As Integer = 0 To 527
            If (lkPg1(muff) <> lkPg2(muff)) Then
                Return False
            End If
        Next muff


        Return True

    End Function

    '// returns true if the change represents a change to the physical code image
    Public Shared Function pagesDifferent(ByVal oldMemPage As clsMemLock.memPage, ByVal newMemPage As clsMemLock.memPage, ByVal ignoreLogs As Boolean) As Boolean
        If Not (oldMemPage.blockType = newMemPage.blockType) Then Return True
        Select Case oldMemPage.blockType
            ' Two zapped pages are equal whatever their data or counts.
            Case &HFF
                ' // if it's zapped, and it used to be zapped, it doesn't count as different
                '' //This can occur if we have zapped a page intelligently before...
                Return False
            Case Else
                ' // parameter and writecount checks for all blocks
                If oldMemPage.iparam <> newMemPage.iparam Then Return True
                If oldMemPage.param1 <> newMemPage.param1 Then Return True
                ' A writeCount of 0 on the new page means not yet stamped, so it is no change;
                ' with ignoreLogs a count change on a &H40 page is also ignored.
                If (oldMemPage.writeCount <> newMemPage.writeCount) AndAlso newMemPage.writeCount <> 0 Then

                    ' // if we aren't ignoring logs, or if they're not logs, return true to log the change
                    If Not ignoreLogs OrElse oldMemPage.blockType <> &H40 Then Return True

                End If
                ' // if the page is the same ;-)
                If oldMemPage.dat Is newMemPage.dat Then Return False
                ' Both being Nothing was caught by the Is test above, so here exactly one is
                ' Nothing.
                If oldMemPage.dat Is Nothing Or newMemPage.dat Is Nothing Then Return True
                If oldMemPage.dat.Length <> newMemPage.dat.Length Then Return True

                For quox As Integer = 0 To oldMemPage.dat.Length - 1
                    If oldMemPage.dat(quox) <> newMemPage.dat(quox) Then Return True
                Next quox

                Return False

        End Select


    End Function

    Public Shared Function pagesDifferent(ByVal oldMemPage As clsMemLock.memPage, ByVal newMemPage As clsMemLock.memPage) As Boolean
        Return pagesDifferent(oldMemPage, newMemPage, False)
    End Function


    '// update the bottom of a lan lock for multiple setups


    Public Shared Function Prep_LanSetupRecords(NumRecs As Integer, ml As clsMemLock) As Boolean
        ' Builds the setup table in ml only: record pages of type 40 with param1 as record number,
        ' and a type 41 header just below lZoneStart. Returns False with ml untouched if there is
        ' no room or the header slot holds another type.
        showMsg("Setup LAN table")

        If NumRecs = 64 Then  'debug trap      this is always true now
            NumRecs = 64    'debug
        End If

        Dim LanTabMap(NumRecs - 1) As Integer   'holds lock address of record n if assigned
        Dim noEmptyRec As Boolean

        '// don't assume the old table exists...
        '// make sure there's room
        If ml.uzoneEnd >= ml.lZoneStart Then
            showErrMsg("No space for setup table")
            Return False
        End If

        ' // check that the head of the table exists and is the right type

        Dim oldlan0_pageType As Integer = ml.pages(ml.lZoneStart - 1).blockType

        If (oldlan0_pageType <> 255) AndAlso (oldlan0_pageType <> 41) Then
            showErrMsg("Setup table exists but is wrong type")
            Return False
        End If

        showMsg(String.Format("Table at {0:X4} type {1:X2}", ml.lZoneStart - 1, ml.pages(ml.lZoneStart - 1).blockType))
        If ml.pages(ml.lZoneStart - 1).dat IsNot Nothing Then showMsg("Header " & hexArr(ml.pages(ml.lZoneStart - 1).dat, 0, 128))

        Dim sb As New System.Text.StringBuilder

        Dim addrI As Integer
        Dim scanI, tmp2 As Integer
        Dim detailpage As clsMemLock.memPage
        Dim reuseList As System.Text.StringBuilder
        Dim orphanList As System.Text.StringBuilder
        Dim freePageIndex, tmp7, pagetype As Integer
        Dim LanRec() As Byte
        Dim tmp5, j As Integer

        '// ok, so we reuse the old block if we can, then, we need to find new pages.

        '//scan old block for all needed records.
        For addrI = ml.lZoneStart To ml.lzoneEnd - 1
            If ml.pages(addrI).blockType = 40 Then
                sb.AppendFormat(" {0}={1}", addrI, ml.pages(addrI).param1)
                ' LanTabMap holds 0 for an unassigned record. If two pages claim one record the
                ' later one wins, and the other is wiped as an orphan below.
                If ml.pages(addrI).param1 < NumRecs Then LanTabMap(ml.pages(addrI).param1) = addrI
            End If
        Next

        showMsg("Old map: " & sb.ToString)

        noEmptyRec = True

        '//scan new block for unused records
        For tmp2 = 0 To NumRecs - 1
            If LanTabMap(tmp2) = 0 Then noEmptyRec = False
        Next

        showMsg("Adding pages for log records")

        tmp5 = ml.lZoneCount - 1
        '//scan to find lock address of the recent log page before the table
        For addrI = 0 To ml.lZoneCount - 1
            If ml.pages(addrI + ml.lZoneStart).blockType = 30 Then tmp5 = addrI
        Next

        ' The free search starts past the 16-page block holding the last type 30 page; the
        ' increment comes first, so with tmp5 = &H23 the first page tried is &H31.
        freePageIndex = (tmp5 Or &HF) + 1

        '// add pages in additions record entries
        For lanPageLoop As Integer = 0 To NumRecs - 1
            If LanTabMap(lanPageLoop) = 0 Then
                Dim freeTries As Integer = 0
                Do ' get another free page
                    freePageIndex += 1
                    If freePageIndex >= ml.lZoneCount Then freePageIndex = 0
                    freeTries += 1
                    If freeTries > ml.lZoneCount Then Throw New jxErr("No free page for setup table")
                    ' Free means type 64, or 128 and up; the page becomes type 40 right below, so
                    ' it is not picked again.
                    pagetype = CInt(ml.pages(ml.lZoneStart + freePageIndex).blockType)
                Loop While Not (pagetype = 64 Or pagetype >= 128)

                ' // tag the empty page into the LanTab list
                LanTabMap(lanPageLoop) = ml.lZoneStart + freePageIndex
                ' // create a LanTab record page to match
                With ml.pages(LanTabMap(lanPageLoop))

                    .dat = New Byte(dataSize - 1) {}
                    For tmp7 = 0 To 511
                        .dat(tmp7) = &HFF
                    Next

                    If lanPageLoop = 1 Then
                        LanRec = HexToArr("FFF00841542B6921534E4D440DFFFFFFFFBABEFACE24601234") ' // real, from the book, Z126
                        Array.Copy(LanRec, .dat, LanRec.Length)

                    End If

                    .param1 = lanPageLoop
                    .blockType = 40


                End With

            End If
        Next

        detailpage = New clsMemLock.memPage
        reuseList = New System.Text.StringBuilder 'list of pages being used

        detailpage.param1 = 0
        detailpage.iparam = NumRecs
        detailpage.blockType = 41
        detailpage.dat = New Byte(dataSize - 1) {}
        For j = 0 To 511
            detailpage.dat(j) = &HFF
        Next

        '// build LanTab from the selected pages
        For j = 0 To NumRecs - 1

            ' Record j's page address goes at offset 2*j; 64 records fill the first 128 bytes and
            ' the rest stays &HFF.
            putUI(detailpage.dat, j * 2, LanTabMap(j))
            reuseList.AppendFormat(" {0}", LanTabMap(j))
        Next

        ' The header is a new memPage, so its writeCount starts at 0 and counts as unstamped.
        ml.pages(ml.lZoneStart - 1) = detailpage

        showMsg("Pages at blocks: " & reuseList.ToString)

        orphanList = New System.Text.StringBuilder

        For tmp7 = 0 To ml.lZoneCount - 1
            With ml.pages(ml.lZoneStart + tmp7)
                If .blockType = 40 Then
                    scanI = .param1
                    ' Any type 40 page that is not the one mapped for its record is wiped to a
                    ' free &HFF page; with NumRecs 0 that is every record page.
                    If scanI >= NumRecs OrElse Not LanTabMap(scanI) = tmp7 + ml.lZoneStart Then
                        orphanList.AppendFormat("{0}/{1} ", tmp7 + ml.lZoneStart, scanI)
                        .blockType = 255
                        .iparam = 0
                        .param1 = 0
                        .writeCount = 0
                        For tmp5 = 0 To 511
                            .dat(tmp5) = &HFF
                        Next
                    End If
                End If
            End With
        Next

        If orphanList.Length > 0 Then
            showMsg("Dead pages: " & orphanList.ToString)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stages a 128-page image into ml's code zone, or into the backup set 128 pages further on.
    ''' Returns False and leaves ml as it was when neither page 0 nor page 119 needs a change.
    ''' </summary>
    Public Shared Function prep_code64(code As Byte(), backupSet As Boolean, ml As clsMemLock) As Boolean
        Dim newPage(127) As clsMemLock.memPage
        Dim upgPList(127) As Byte
        Dim pg0 As Integer
        Dim prepLZoneStart As Integer
        Dim quoxString As System.Text.StringBuilder
        Dim vcsZ0pointer As Integer
        Dim writeVerString As System.Text.StringBuilder
        Dim pg0Check As Integer
        Dim updateverstring As Boolean

        prepLZoneStart = ml.cZoneStart
        If backupSet Then prepLZoneStart = ml.cZoneStart + 128

        updateverstring = False

        For udx As Integer = 0 To 7
            ' Without the "SCRAMBLE" header every page is written; with it, the bytes from 512 on
            ' hold one flag per page.
            If code(udx) <> Asc("SCRAMBLE"(udx)) Then updateverstring = True
        Next

        ' // create list of pages which need updating

        ' // extract code from new file
        If updateverstring Then
            quoxString = New System.Text.StringBuilder
            pg0 = getUI(code, &H410)
            pg0Check = getUI(code, &H412)
            ' The name pointer at &H410 is used only when the word at &H412 equals it XOR &HC0DE.
            If pg0 = (pg0Check Xor &HC0DE) Then
                Do While pg0 < code.Length AndAlso code(pg0) <> 0
                    quoxString.Append(ChrW(code(pg0)))
                    pg0 += 1
                Loop
            End If

            For updateI As Integer = 0 To 127
                upgPList(updateI) = 2

            Next updateI

        Else
            writeVerString = New System.Text.StringBuilder
            vcsZ0pointer = 64
            Do While vcsZ0pointer < 128 AndAlso code(vcsZ0pointer) <> 0
                writeVerString.Append(ChrW(code(vcsZ0pointer)))
                vcsZ0pointer += 1
            Loop

            For updateI As Integer = 0 To 127
                upgPList(updateI) = code(512 + updateI)

            Next updateI

        End If

        For updateI As Integer = 0 To 127

            newPage(updateI) = New clsMemLock.memPage

            newPage(updateI).dat = New Byte(dataSize - 1) {}
            ' Flags: 128 and up is a code page with param1 from the low 7 bits, 2 to 127 a code
            ' page with param1 0, 1 a zapped page, 0 leaves the page alone.
            If upgPList(updateI) >= 128 Then
                newPage(updateI).blockType = &H3D
                newPage(updateI).iparam = 0
                newPage(updateI).param1 = upgPList(updateI) And &H7F
                newPage(updateI).writeCount = 0
                Array.Copy(code, updateI * dataSize, newPage(updateI).dat, 0, dataSize)
            ElseIf upgPList(updateI) >= 2 Then
                newPage(updateI).blockType = &H3D
                newPage(updateI).iparam = 0
                newPage(updateI).param1 = 0
                newPage(updateI).writeCount = 0

                Array.Copy(code, updateI * dataSize, newPage(updateI).dat, 0, dataSize)
            ElseIf upgPList(updateI) = 1 Then


                newPage(updateI).blockType = &HFF
                ' //zapped page
                newPage(updateI).iparam = 0
                newPage(updateI).param1 = 0
                newPage(updateI).writeCount = 0
                For po As Integer = 0 To 511
                    newPage(updateI).dat(po) = &HFF
                Next

            End If
        Next updateI

        updateverstring = False

        '// early prep failure on incompatible code chains, note, we accept VERSION upgrades even when writecount != 0
        For udx As Integer = 0 To 119 Step 119

            ' Step 119 means only pages 0 and 119 are checked.
            If upgPList(udx) Then
                If upgPList(udx) = 1 Then
                    If ml.pages(prepLZoneStart + udx).blockType <> &HFF Then updateverstring = True
                Else
                    If ml.pages(prepLZoneStart + udx).writeCount >= ml.writeCount OrElse pagesDifferent(ml.pages(udx + prepLZoneStart), newPage(udx)) Then updateverstring = True
                End If
            End If
        Next udx

        ' // early return on null updates of any type (version or code)
        If Not updateverstring Then Return False

        ' // every time a new page is added, increase the chain numbers for safety
        For udx = 0 To 127
            If upgPList(udx) Then
                ' //issue of comparing the changes to be put into code and comparing those to the thing
                ' // that's already on the lcok
                If ml.pages(prepLZoneStart + udx).writeCount >= ml.writeCount OrElse pagesDifferent(ml.pages(udx + prepLZoneStart), newPage(udx)) Then
                    ' A page is replaced when it differs or its count is not older than the
                    ' lock's, and is stamped with ml.writeCount before that is advanced.
                    newPage(udx).writeCount = ml.writeCount

                    ml.pages(prepLZoneStart + udx) = newPage(udx)
                End If
            End If
        Next udx

        ml.writeCount += 1

        Return updateverstring

    End Function

    ''' <summary>
    ''' Stages a 256-page image; the header is required. Outside the backup set the pages go into
    ''' free log-zone pages, with page 255 as the map.
    ''' </summary>
    Public Shared Function prep_code128(code As Byte(), backupSet As Boolean, ml As clsMemLock) As Boolean
        '//PrepCode prepares the lock to take the characteristics of the file passed

        Dim newPage(255) As clsMemLock.memPage
        Dim upgPList(255) As Byte

        Dim updateverstring As Boolean
        Dim codename As String
        Dim newpg() As Integer

        updateverstring = False

        For udx As Integer = 0 To 7
            If code(udx) <> Asc("SCRAMBLE"(udx)) Then updateverstring = True
        Next

        If updateverstring Then
            showMsg("Invalid code header")
            Return False
        End If

        Dim codenameString As New System.Text.StringBuilder

        Dim cnx As Integer = &H40
        Do While cnx < &H80 AndAlso code(cnx) <> 0
            codenameString.Append(ChrW(code(cnx)))
            cnx += 1
        Loop
        codename = codenameString.ToString

        showMsg("Prep ver=" & codename)
        ' // create list of pages which need updating

        ' // extract code from new file
        For updateI As Integer = 0 To 255
            upgPList(updateI) = code(512 + updateI)

        Next updateI

        For updateI As Integer = 0 To 255

            newPage(updateI) = New clsMemLock.memPage

            newPage(updateI).dat = New Byte(dataSize - 1) {}
            If upgPList(updateI) >= 128 Then
                newPage(updateI).blockType = &H3D
                newPage(updateI).iparam = 0
                newPage(updateI).param1 = upgPList(updateI) And &H7F
                newPage(updateI).writeCount = 0
                Array.Copy(code, updateI * dataSize, newPage(updateI).dat, 0, dataSize)
            ElseIf upgPList(updateI) >= 2 Then
                newPage(updateI).blockType = &H3D
                newPage(updateI).iparam = 0
                newPage(updateI).param1 = 0
                newPage(updateI).writeCount = 0

                Array.Copy(code, updateI * dataSize, newPage(updateI).dat, 0, dataSize)
            ElseIf upgPList(updateI) = 1 Then


                newPage(updateI).blockType = &HFF
                ' //zapped page
                newPage(updateI).iparam = 0
                newPage(updateI).param1 = 0
                newPage(updateI).writeCount = 0
                For po As Integer = 0 To 511
                    newPage(updateI).dat(po) = &HFF
                Next

            End If
        Next updateI

        newpg = New Integer(255) {}

        ' // for the backupset, prepLZoneStart does the page locations job
        If Not backupSet Then

            Dim maplzone As Integer = ml.lZoneCount - 1
            Dim freelzone, freelzonetype As Integer
            For d As Integer = 0 To ml.lZoneCount - 1
                ' 60 and 61 are &H3C and &H3D, the types this routine gives the map page and the
                ' code pages, so the previous code chain in the log zone is released here. This
                ' runs before the version check, so ml is changed even when the function returns
                ' False.
                If ml.pages(d + ml.lZoneStart).blockType = 61 Or ml.pages(d + ml.lZoneStart).blockType = 60 Then
                    ml.pages(d + ml.lZoneStart).blockType = 255
                End If
                If ml.pages(d + ml.lZoneStart).blockType = 30 Then
                    maplzone = d
                End If
            Next

            freelzone = (maplzone Or &HF) + 1
            ' // find a new page in the lcok zone, and if wr need it, use it
            ' // note that pages may come free any time we do a logwrite, but only one code
            ' // update can be done anytime, so we can have a constant picture of the pages available

            ' //dat is an array number matching one of the in-lcok code pages.
            ' //newpg is teh number of a page in the lockzone.

            For dat As Integer = 0 To 255
                ' The search cursor only moves forward, so no free page is handed out twice even
                ' though chosen pages are not marked used until the write loop below. Page 255
                ' always gets a slot because it becomes the map page.
                If dat = 255 OrElse upgPList(dat) > 1 Then
                    Do
                        freelzone += 1
                        If freelzone >= ml.lZoneCount Then freelzone = 0
                        ' Coming back round to maplzone means the whole zone was searched without
                        ' enough free pages (type 64, or 128 and up).
                        If freelzone = maplzone Then Throw New Exception("No room for code update")
                        freelzonetype = ml.pages(ml.lZoneStart + freelzone).blockType
                    Loop While Not (freelzonetype = 64 Or freelzonetype >= 128)
                    newpg(dat) = ml.lZoneStart + freelzone

                End If
            Next

            updateverstring = True

            Dim letter As String = ml.romVersion
            Dim ib As Integer = letter.IndexOf(")")
            ' Only the part up to the first ")" is compared. Example: "abc(def)ghi" is cut to
            ' "abc(def)".
            If (ib > 0) Then letter = letter.Substring(0, ib + 1) ' // chop to first (xxx) which should be the code rev string.
            If (letter = codename) Then updateverstring = False


            showMsg("Version check (" & letter & "/" & codename & ")")
        Else
            ' // check the map stuff.
            For a As Integer = 0 To 255
                newpg(a) = ml.cZoneStart + a
            Next

            ' For the backup set only page 0 decides whether anything is written.
            updateverstring = False
            If pagesDifferent(ml.pages(newpg(0)), newPage(0), False) Then
                updateverstring = True
            End If
        End If

        If updateverstring Then
            newPage(255).iparam = &HBABE
            newPage(255).param1 = 0
            newPage(255).blockType = &H3C

            For ka As Integer = 0 To 255
                If ka = 255 OrElse upgPList(ka) > 1 Then
                    ' // keep existing pages. and new overwritten pages tied in for "255" because they are new pages
                    newPage(ka).writeCount = ml.writeCount
                    ml.pages(newpg(ka)) = newPage(ka)
                    ' The map page holds one 2-byte lock address per code page at offset 2*ka; 256
                    ' entries fill its 512 data bytes, and entry 255 points at the map page
                    ' itself.
                    putUI(newPage(255).dat, ka * 2, newpg(ka))  ' //fill in new pagenum appropriate to what happened above)
                ElseIf upgPList(ka) = 1 Then
                    putUI(newPage(255).dat, ka * 2, &HFFFF)    ' //old, unClaimed unused pages get ffff
                Else
                    putUI(newPage(255).dat, ka * 2, 0)     '       // deleted versions get targaddr = 0

                End If
            Next

            ' ml.writeCount moves only when something was staged.
            ml.writeCount += 1
        End If

        Return updateverstring

    End Function


    Public Shared Function prep_code(code As Byte(), backupSet As Boolean, ml As clsMemLock) As Boolean
        ' // prep a code update relative to a mem lock.

        ' // file code cmpatibility not checked here.
        ' // if we are updating the backup set, this is not considered an activation


        If code Is Nothing Then Return False

        ' 128 pages of 512 bytes is 65536 and 256 pages is 131072; any other length returns False.
        If code.Length = dataSize * 128 Then Return prep_code64(code, backupSet, ml)
        If code.Length = dataSize * 256 Then Return prep_code128(code, backupSet, ml)
        Return False
    End Function


    ''' <summary>
    ''' Sends the changed code zone groups and rewrites the log-zone code chain in one Code-write
    ''' batch; returns the stamped clone of newLock.
    ''' </summary>
    Public Function doSyncFirmware(ByVal oldLock As clsMemLock, ByVal newLock As clsMemLock) As clsMemLock

        Dim cmdreply(3) As Byte
        Dim sendGroupPtr As Integer
        Dim pageRef As Integer
        Dim pgOfs As Integer
        Dim ofsLimit As Integer
        Dim lockChange As Integer
        Dim pgb As Integer

        Dim updateKey(oldLock.numPages * 4)() As Byte
        Dim quickpage(pageSize - 1) As Byte

        oldLock = oldLock.Clone
        newLock = newLock.Clone


        sendGroupPtr = 0
        ' A group is resent when its page 0 or page 119 changed, and its page 119 is zapped first.
        For zoneBlock As Integer = oldLock.cZoneStart To oldLock.cZoneEnd - 1 Step oldLock.cZoneInterval
            If pagesDifferent(newLock.pages(zoneBlock), oldLock.pages(zoneBlock)) OrElse _
            pagesDifferent(newLock.pages(zoneBlock + 119), oldLock.pages(zoneBlock + 119)) Then

                updateKey(sendGroupPtr) = New Byte(7) {}
                updateKey(sendGroupPtr)(1) = &H52
                updateKey(sendGroupPtr)(3) = 7
                updateKey(sendGroupPtr)(6) = &HEE

                putUI(updateKey(sendGroupPtr), 4, zoneBlock + 119)

                sendGroupPtr += 1

                For pageRef = zoneBlock To zoneBlock + oldLock.cZoneInterval - 1
                    If newLock.pages(pageRef).blockType = &H3D Or newLock.pages(pageRef).blockType = &H3C Then
                        ' Pages are stamped writeCount + 1 before export, so the count is part of
                        ' the bytes written.
                        newLock.pages(pageRef).writeCount = newLock.writeCount + 1
                        newLock.exportPageBytes(quickpage, 0, pageRef)

                        ' // the page data is sent in 176 byte groups, trimmed to the nonzero range of each group

                        For ofsLimit = 0 To dataSize Step 176

                            ' Each 176-byte chunk at 0, 176 and 352 is trimmed to its first and
                            ' last nonzero byte. Example: nonzero bytes 10 to 40 in the first
                            ' chunk give a 37-byte &H50 packet, 6 header and 31 data bytes, length
                            ' field 37. An all-zero first chunk still sends byte 0 to start the
                            ' page; all-zero later chunks are skipped.
                            pgOfs = pageSize
                            ' // store the top of the byte range here
                            lockChange = 0
                            ' // store the index for the first used byte
                            For pgb = ofsLimit To ofsLimit + 175
                                If quickpage(pgb) <> 0 Then
                                    lockChange = pgb
                                    ' // get page offset or cut offset lower if possible
                                    If pgOfs > pgb Then pgOfs = pgb
                                End If
                            Next
                            ' // the first group is always written
                            If (ofsLimit = 0) And (lockChange < pgOfs) Then pgOfs = 0
                            ' Bytes 512 to 527 never go in a data packet; the commit packet
                            ' carries bytes 512 to 524.
                            If lockChange >= dataSize Then lockChange = dataSize - 1
                            If lockChange < pgOfs Then Continue For
                            ' // skip empty rows.

                            updateKey(sendGroupPtr) = New Byte(5 + lockChange - pgOfs + 1) {}
                            If ofsLimit = 0 Then
                                updateKey(sendGroupPtr)(1) = &H50
                                ' //write cmd
                            Else
                                updateKey(sendGroupPtr)(1) = &H51
                                ' //write cont cmd
                            End If

                            updateKey(sendGroupPtr)(3) = byt(6 + lockChange - pgOfs + 1)
                            ' // address of source data = offset into the block
                            ' ' NOTE addresses & writegroups cannot exceed dataSize-1

                            putUI(updateKey(sendGroupPtr), 4, pgOfs)
                            System.Array.Copy(quickpage, pgOfs, updateKey(sendGroupPtr), 6, lockChange - pgOfs + 1)

                            sendGroupPtr += 1

                        Next


                        updateKey(sendGroupPtr) = New Byte(19) {}
                        updateKey(sendGroupPtr)(1) = &H52
                        updateKey(sendGroupPtr)(3) = 20
                        putUI(updateKey(sendGroupPtr), 4, pageRef)
                        System.Array.Copy(quickpage, dataSize, updateKey(sendGroupPtr), 6, 13)
                        ' Byte 19 is 1 here, as in the direct writes of doSyncUpdateLock;
                        ' transaction writes use 2.
                        updateKey(sendGroupPtr)(19) = 1
                        sendGroupPtr += 1

                    Else
                        updateKey(sendGroupPtr) = New Byte(7) {}
                        updateKey(sendGroupPtr)(1) = &H52
                        updateKey(sendGroupPtr)(3) = 7
                        updateKey(sendGroupPtr)(6) = &HEE
                        putUI(updateKey(sendGroupPtr), 4, pageRef)
                        sendGroupPtr += 1
                    End If

                Next
            End If
        Next


        ' // This do the access map as well

        Dim mapReport As New System.Text.StringBuilder

        For pageRef = oldLock.lZoneStart To oldLock.lzoneEnd - 1

            ' Old chain pages (types 60 and 61) are zapped ahead of the new chain in the same
            ' batch.
            If oldLock.pages(pageRef).blockType = 61 OrElse oldLock.pages(pageRef).blockType = 60 Then
                mapReport.Append("e" & pageRef.ToString("X4"))
                updateKey(sendGroupPtr) = New Byte(7) {}
                updateKey(sendGroupPtr)(1) = &H52
                updateKey(sendGroupPtr)(3) = 7
                updateKey(sendGroupPtr)(6) = &HEE
                putUI(updateKey(sendGroupPtr), 4, pageRef)
                sendGroupPtr += 1
            End If

        Next

        For pageRef = oldLock.lZoneStart To oldLock.lzoneEnd - 1

            If newLock.pages(pageRef).blockType = 61 Or newLock.pages(pageRef).blockType = 60 Then

                mapReport.Append("w" & pageRef.ToString("X4"))

                newLock.pages(pageRef).writeCount = newLock.writeCount + 1
                ' // force the new code page to contain forcible write count
                newLock.exportPageBytes(quickpage, 0, pageRef)

                For ofsLimit = 0 To dataSize Step 176    ' //once each 176 chunk
                    pgOfs = pageSize
                    lockChange = 0
                    ' //index of the high nonzero byte varies
                    For oui As Integer = ofsLimit To ofsLimit + 175
                        If quickpage(oui) <> 0 Then
                            lockChange = oui
                            If pgOfs > oui Then pgOfs = oui
                        End If
                    Next oui
                    If ofsLimit = 0 And lockChange < pgOfs Then pgOfs = 0
                    If lockChange >= 512 Then lockChange = 511
                    If lockChange < pgOfs Then Continue For

                    updateKey(sendGroupPtr) = New Byte(5 + lockChange - pgOfs + 1) {}
                    If ofsLimit = 0 Then
                        updateKey(sendGroupPtr)(1) = &H50
                    Else
                        updateKey(sendGroupPtr)(1) = &H51
                    End If
                    updateKey(sendGroupPtr)(3) = byt(6 + lockChange - pgOfs + 1)

                    putUI(updateKey(sendGroupPtr), 4, pgOfs)
                    System.Array.Copy(quickpage, pgOfs, updateKey(sendGroupPtr), 6, lockChange - pgOfs + 1)

                    sendGroupPtr += 1
                Next ofsLimit

                'Still adding last page to update
                updateKey(sendGroupPtr) = New Byte(19) {}
                updateKey(sendGroupPtr)(1) = &H52
                updateKey(sendGroupPtr)(3) = 20
                putUI(updateKey(sendGroupPtr), 4, pageRef)

                ' // the bytes past 511 go in a separate update
                Array.Copy(quickpage, dataSize, updateKey(sendGroupPtr), 6, 13)

                updateKey(sendGroupPtr)(19) = 1
                sendGroupPtr += 1

                ' // record what we did.

                oldLock.pages(pageRef) = newLock.pages(pageRef)
            End If
        Next

        showMsg("Code blocks: " & mapReport.ToString)


        ExchangeCommands(updateKey, sendGroupPtr, 0, "Code-write")
        Return newLock

    End Function

    ''' <summary>
    ''' Writes the differences between oldLock and newLock in three batches: direct log-zone writes,
    ''' the main transaction confirmed by &amp;H53, then zaps of retired log-zone data pages.
    ''' </summary>
    Public Function doSyncUpdateLock(ByVal oldLock As clsMemLock, ByVal newLock As clsMemLock) As clsMemLock
        ' // actual syncmem goes here
        Dim printNum As Integer
        Dim quickpage(pageSize - 1) As Byte
        Dim updateKey(oldLock.numPages * 4)() As Byte
        Dim pgb As Integer
        Dim lockChange As Integer
        Dim cmdreply(3) As Byte
        Dim sendGroupPtr As Integer
        Dim pageRef As Integer
        Dim pgOfs As Integer
        Dim ofsLimit As Integer
        Dim lastypage As Integer
        Dim newWC As Long

        newWC = newLock.writeCount + 1
        msMainCom.packetLogQueue.write(New clsComm.packetLogItem("Begin SyncUpdateLock: " & newWC.ToString("X8")))

        oldLock = oldLock.Clone
        newLock = newLock.Clone


        ' // Verify that the old lock is the base for the change.
        cmdreply(1) = &H22 ' // read lock change status
        cmdreply(3) = 4
        cmdreply = exchangeCommand(cmdreply, 12, "Writecount check")

        ' The lock's revision plus one must still equal oldLock.writeCount, the same offset
        ' DoSyncUpdatePC keeps; otherwise the lock changed and jxBusy is thrown before anything is
        ' sent.
        If CLng(getUL(cmdreply, 4)) + 1 <> oldLock.writeCount Then
            Throw New jxBusy("WriteCount changed!")
        End If
        ' // make sure we don't advance the lock's change count here

        newLock.writeCount = oldLock.writeCount 'technically a nop or a recovery point


        ' //Also this does code updates.
        sendGroupPtr = 0

        For pageRef = newLock.lZoneStart To newLock.lzoneEnd - 1

            If newLock.pages(pageRef).blockType = FBT.MSGDATE OrElse newLock.pages(pageRef).blockType = FBT.MSGTEXT Then

                ' Log-zone data pages (types 32 and 33) go out directly, outside the transaction,
                ' when they land on a page the old model held as free.
                If oldLock.pages(pageRef).blockType = 64 OrElse _
                        newLock.pages(pageRef).blockType = 61 OrElse _
                            newLock.pages(pageRef).blockType = 60 OrElse _
                                oldLock.pages(pageRef).blockType >= 128 Then
                    ' // doesn't get logged into the main model unless it successfullly is changed
                    msMainCom.packetLogQueue.write(New clsComm.packetLogItem("Direct #" & blobTranslators.hex4(pageRef) & "/" & (newLock.writeCount + 1).ToString("X8")))

                    'increment the snowball count and force the correct transaction ID number.
                    newLock.pages(pageRef).writeCount = newLock.writeCount + 1
                    ' // box the page info up into a byte Array
                    newLock.exportPageBytes(quickpage, 0, pageRef)

                    ' // the page data is sent in 176 byte groups, trimmed to the nonzero range of each group

                    For ofsLimit = 0 To dataSize Step 176

                        ' //pgOfs is index of the starting information
                        pgOfs = pageSize
                        lockChange = 0
                        For pgb = ofsLimit To ofsLimit + 175
                            If quickpage(pgb) <> 0 Then
                                lockChange = pgb
                                If pgOfs > pgb Then pgOfs = pgb
                            End If
                        Next

                        ' // We always write the first block and skip empty following blocks.
                        If ofsLimit = 0 And lockChange < pgOfs Then pgOfs = 0
                        If lockChange >= dataSize Then lockChange = dataSize - 1
                        '// skip empty rows.

                        If lockChange >= pgOfs Then
                            updateKey(sendGroupPtr) = New Byte(5 + lockChange - pgOfs + 1) {}
                            If ofsLimit = 0 Then
                                updateKey(sendGroupPtr)(1) = &H50
                                '//write cmd
                            Else
                                updateKey(sendGroupPtr)(1) = &H51
                                '//write cont cmd
                            End If

                            updateKey(sendGroupPtr)(3) = byt(6 + lockChange - pgOfs + 1)

                            ' // data read starts at the offset
                            ' ' NOTE addresses & writegroups cannot exceed dataSize-1
                            putUI(updateKey(sendGroupPtr), 4, pgOfs)
                            System.Array.Copy(quickpage, pgOfs, updateKey(sendGroupPtr), 6, lockChange - pgOfs + 1)

                            sendGroupPtr += 1

                        End If
                    Next ofsLimit

                    updateKey(sendGroupPtr) = New Byte(19) {}
                    updateKey(sendGroupPtr)(1) = &H52
                    updateKey(sendGroupPtr)(3) = 20
                    putUI(updateKey(sendGroupPtr), 4, pageRef)
                    Array.Copy(quickpage, dataSize, updateKey(sendGroupPtr), 6, 13)
                    updateKey(sendGroupPtr)(19) = 1
                    sendGroupPtr += 1

                    ' // record what was done internally

                    oldLock.pages(pageRef) = newLock.pages(pageRef)

                End If

            End If

        Next pageRef

        ' Pages written directly were copied into oldLock, so the diff below does not send them
        ' again.
        ExchangeCommands(updateKey, sendGroupPtr, 0, "Pre-write")

        ' Code zone pages are taken from oldLock, so this routine never writes them.
        For pageRef = newLock.cZoneStart To newLock.cZoneEnd - 1
            ' // "restore" the old code map in the new order
            newLock.pages(pageRef) = oldLock.pages(pageRef)
        Next pageRef

        ' Slot 0 is kept for the &H55 header, filled in only after the batch is counted.
        sendGroupPtr = 1
        For pageRef = 0 To newLock.numPages - 1
            If pagesDifferent(oldLock.pages(pageRef), newLock.pages(pageRef)) Then
                If newLock.pages(pageRef).blockType = &HFF Then
                    'quick write if it is supposed to be zapped
                    msMainCom.packetLogQueue.write(New clsComm.packetLogItem("A-Zap #" & blobTranslators.hex4(pageRef)))
                    ' // log zone data pages are zapped after the validation
                    If (pageRef < newLock.lZoneStart) OrElse (pageRef >= newLock.lzoneEnd) OrElse Not (oldLock.pages(pageRef).blockType = FBT.MSGDATE) And Not (oldLock.pages(pageRef).blockType = FBT.MSGTEXT) Then
                        oldLock.pages(pageRef) = newLock.pages(pageRef)

                        updateKey(sendGroupPtr) = New Byte(19) {}
                        updateKey(sendGroupPtr)(1) = &H52
                        updateKey(sendGroupPtr)(3) = 20
                        putUI(updateKey(sendGroupPtr), 4, pageRef)
                        updateKey(sendGroupPtr)(6) = 31
                        updateKey(sendGroupPtr)(19) = 2
                        sendGroupPtr += 1

                    End If

                Else

                    ' // for each changed page write the page content
                    msMainCom.packetLogQueue.write(New clsComm.packetLogItem("Atomic #" & blobTranslators.hex4(pageRef) & "/" & (newLock.writeCount + 1).ToString("X8")))

                    newLock.pages(pageRef).writeCount = newLock.writeCount

                    newLock.exportPageBytes(quickpage, 0, pageRef)

                    oldLock.pages(pageRef) = newLock.pages(pageRef)


                    For ofsLimit = 0 To dataSize Step 176

                        pgOfs = pageSize
                        ' // store the top of the byte range here
                        lockChange = 0
                        ' // store the index for the first used byte

                        For wy As Integer = ofsLimit To ofsLimit + 175
                            If quickpage(wy) <> 0 Then
                                lockChange = wy
                                ' // get page offset or cut offset lower if possible
                                If pgOfs > wy Then pgOfs = wy
                            End If
                        Next

                        ' // the first group is always written
                        If ofsLimit = 0 And lockChange < pgOfs Then pgOfs = 0

                        If lockChange >= dataSize Then lockChange = dataSize - 1
                        '// skip empty rows.
                        If lockChange >= pgOfs Then
                            updateKey(sendGroupPtr) = New Byte(5 + lockChange - pgOfs + 1) {}
                            If ofsLimit = 0 Then
                                updateKey(sendGroupPtr)(1) = &H50
                                '//write cmd
                            Else
                                updateKey(sendGroupPtr)(1) = &H51
                                '//write cont cmd
                            End If

                            updateKey(sendGroupPtr)(3) = byt(6 + lockChange - pgOfs + 1)

                            ' // data read starts at the offset
                            ' ' NOTE addresses & writegroups cannot exceed dataSize-1
                            putUI(updateKey(sendGroupPtr), 4, pgOfs)
                            Array.Copy(quickpage, pgOfs, updateKey(sendGroupPtr), 6, lockChange - pgOfs + 1)

                            sendGroupPtr += 1
                        End If

                    Next ofsLimit


                    ' // add an extra data transfer for the bytes past the 512 data bytes

                    updateKey(sendGroupPtr) = New Byte(19) {}
                    updateKey(sendGroupPtr)(1) = &H52
                    updateKey(sendGroupPtr)(3) = 20
                    putUI(updateKey(sendGroupPtr), 4, pageRef)
                    Array.Copy(quickpage, dataSize, updateKey(sendGroupPtr), 6, 13)
                    ' Byte 19 = 2 marks transaction pages; direct writes use 1.
                    updateKey(sendGroupPtr)(19) = 2
                    sendGroupPtr += 1

                End If

            ElseIf newLock.pages(pageRef).writeCount = 0 Then
                ' // if the page doesn't change from the (theorized) oldLock, set what the old
                ' // lock thought it's change count should be
                newLock.pages(pageRef).writeCount = oldLock.pages(pageRef).writeCount

            End If

        Next pageRef

        ' // make sure the transaction record doesn't overwrite pages still in use
        Dim oldpageType As Byte
        Dim newpageType As Byte

        lastypage = oldLock.findEndOfLog()

        ' Claims one page free in oldLock (type 4, or 128 and up) per queued command, walking on
        ' from the end of the log and wrapping at lzoneEnd; any page on the way that is free in
        ' oldLock but in use in newLock stops the sync.
        For logloop As Integer = 1 To sendGroupPtr

            Do
                lastypage += 1
                If lastypage >= newLock.lzoneEnd Then lastypage = newLock.lZoneStart
                oldpageType = oldLock.pages(lastypage).blockType
                newpageType = newLock.pages(lastypage).blockType

                ' //If the tentative page is paging type or free type
                If (newpageType <> &H4 AndAlso newpageType < &H80) And (oldpageType = &H4 Or oldpageType >= &H80) Then
                    newLock.showMemLock()
                    oldLock.showMemLock()
                    Throw New jxErr("Transaction record would splatter page (" & sendGroupPtr.ToString & "/" & printNum.ToString & ")")
                End If
            Loop While oldpageType <> &H4 AndAlso oldpageType < &H80

        Next logloop

        updateKey(0) = New Byte(5) {}
        updateKey(0)(1) = &H55
        updateKey(0)(3) = 6
        putUI(updateKey(0), 4, printNum)

        ExchangeCommands(updateKey, sendGroupPtr, 0, "Main write")

        ' //Now the part of the sync that tries to atomically work out the page change register
        ' // and make the withheld page results stick, if possible.

        cmdreply = New Byte(3) {}
        cmdreply(1) = &H53
        cmdreply(3) = 4
        showMsg("Sending validate request")
        ' The validate request is sent by hand so the lock can take up to 60 s, polled in 1 s
        ' steps, without the resend logic of ExchangeCommands.
        msMainCom.sendPacket(cmdreply, 0)

        frmWait.updateMsg("Sending validate request")
        Dim startTime As Date = AdjDateTime.Now

        For backupPoll As Integer = 1 To 60
            cmdreply = msMainCom.tryGetPacket(1000)

            frmWait.updateMsg(backupPoll, 60)
            If cmdreply IsNot Nothing Then Exit For  ' cancel waiting for a reply if we actually get a reply
        Next
        If cmdreply Is Nothing Then Throw New jxCommErr("No response to validate request")
        If cmdreply.Length < 4 Then Throw New jxDataErr("Validate response length (" & cmdreply.Length.ToString & ")")
        If cmdreply(1) <> &HD3 Then Throw New jxDataErr("Validate response (" & hex2(cmdreply(1)) & ")")

        showMsg("Validate complete " & (AdjDateTime.Now - startTime).TotalMilliseconds.ToString & "ms")

        ' // now zap the data pages

        sendGroupPtr = 0


        ' Retired log-zone data pages are zapped only after the validate reply.
        For i As Integer = newLock.lZoneStart To newLock.lzoneEnd - 1

            If newLock.pages(i).blockType = &HFF Then
                If (oldLock.pages(i).blockType = FBT.MSGTEXT) OrElse (oldLock.pages(i).blockType = FBT.MSGDATE) Then
                    updateKey(sendGroupPtr) = New Byte(7) {}
                    msMainCom.packetLogQueue.write(New clsComm.packetLogItem("D-Zap #" & blobTranslators.hex4(i)))
                    updateKey(sendGroupPtr)(1) = &H52
                    updateKey(sendGroupPtr)(3) = 7
                    updateKey(sendGroupPtr)(6) = &HEE

                    putUI(updateKey(sendGroupPtr), 4, i)
                    sendGroupPtr += 1

                End If

            End If
        Next

        ExchangeCommands(updateKey, sendGroupPtr, 0, "Post-write")
        ' This log line reads page 1536, so numPages must be above 1536.
        msMainCom.packetLogQueue.write(New clsComm.packetLogItem("End SyncUpdateLock: " & (newLock.writeCount + 1).ToString("X8") & "/" & oldLock.pages(1536).writeCount.ToString("X8") & "/" & newLock.pages(1536).writeCount.ToString("X8")))
        newLock.writeCount += 1

        Return newLock

    End Function

    ' // IDisposable

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' // mark the object as disposed
        _isDisposed = True
        ' // must dispose the comm port
        msMainCom.Dispose()
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Friend myConInfo As clsLockConnInfo


    Public Sub New(ByVal theProc As clsLockProc, ByVal theComm As clsComm)
        _msMainCom = theComm
        ' Registers this object with clsLockConnInfo so connInfo records can be keyed by it, as
        ' the note above theLock explains.
        myConInfo = clsLockConnInfo.addSyncMem(theProc, Me)
    End Sub

    ' // This code added by Visual Basic to correctly implement the disposable pattern
    Public Sub Dispose() Implements IDisposable.Dispose
        ' // don't change this code.  Put cleanup code into Dispose(disposing As Boolean) above
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
