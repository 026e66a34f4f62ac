' Runs one complete update session against a connected flash lock and holds the lock-maintenance
' routines that session may call. fullUpdateCycle logs in, refuses a serial number already in use,
' and reads the status parameters. It then branches through a whole-memory recovery dump, an
' optional code upload, cache loading from the database, an optional scrub, an alarm status
' exchange, a check with the update service and, if needed, a merge, write and readback of new
' settings. Progress goes to the connection's control through updateValues and updateMessage, and
' a Finally block tries to take the lock out of PC mode on every exit. The two NewFullUpdateCycle
' overloads build a fresh manager per call and delegate to it.
Imports ZenteBex.lvupdate

Module NewUpdateForNewLocks

    ''' <summary>
    ''' Holds one clsUpdate instance and the clsNewLockProc whose control receives progress.
    ''' myConnect must be set before any progress method or fullUpdateCycle runs, since myControl
    ''' dereferences it.
    ''' </summary>
    Private Class newLockSyncManager
        Private lvUpdater As New clsUpdate


        Public myConnect As clsNewLockProc
        Public ReadOnly Property myControl As ctlNewLockConn
            Get
                Return myConnect.myControl
            End Get
        End Property

        ''' <summary>
        ''' Last status sent, kept so the two-argument updateValues can reuse its message text.
        ''' </summary>
        Private ctrlStat As ctlNewLockConn.myStat
        Private Const defaultTimeout As Integer = 5000
        Public Sub updateValues(msg As String, v As Integer, max As Integer)

            If myControl IsNot Nothing Then
                ctrlStat = New ctlNewLockConn.myStat(msg, v, max)
                myControl.setStat(ctrlStat)
            End If

        End Sub
        ''' <summary>
        ''' Keeps the previous message and only replaces the progress numbers, so a message should
        ''' first be set through the three-argument overload.
        ''' </summary>
        Public Sub updateValues(v As Integer, max As Integer)

            If myControl IsNot Nothing Then
                ctrlStat = New ctlNewLockConn.myStat(ctrlStat.st, v, max)
                myControl.setStat(ctrlStat)
            End If

        End Sub

        Public Sub updateMessage(frac As Integer, total As Integer)
            updateValues(frac, total)
        End Sub
        Public Sub updateMessage(msg As String, frac As Integer, total As Integer)
            updateValues(msg, frac, total)
        End Sub

        ''' <summary>
        ''' Logs the updater's version, the serial and the updater's hash code before delegating, so
        ''' each check records which updater instance answered.
        ''' </summary>
        Public Function CheckForUpdate(lockSn As String, lockData As String) As Boolean
            showMsg("DLL version " & lvUpdater.GetVersion)
            showMsg("LaunchDLL sn:" & lockSn)
            showMsg("LaunchDLL gethashcode:" & lvUpdater.GetHashCode)
            Return lvUpdater.CheckForUpdate(lockSn, lockData)
        End Function
        Public Function GetUpdate(lockSn As String, lockData As String) As String
            Return lvUpdater.GetUpdate(lockSn, lockData)
        End Function

        Public Sub NotifyOfUpdateComplete(lockSn As String, lockData As String)
            lvUpdater.NotifyOfCompletedUpdate(lockSn, lockData)
        End Sub

        ''' <summary>
        ''' Empty callback passed to importMemLogs, which takes a MethodInvoker but has nothing to
        ''' call back here.
        ''' </summary>
        Public Sub dummy_proc()
        End Sub

        ''' <summary>
        ''' Labels a result entry with the user count when there is one: with three entries under
        ''' Users, "Old MyWas" becomes "Old MyWas/3". A Nothing collection is still added under the
        ''' bare label.
        ''' </summary>
        Private Shared Sub vcAddList(viewcol As jCol, st As String, col As jCol)
            If col IsNot Nothing Then
                If col.Contains("Users") Then
                    st = st & "/" & col.qi("Users").Count
                End If
            End If
            viewcol.addList(st, col)
        End Sub
        ''' <summary>
        ''' Writes a generated pattern to the lock in 30 packets and sends a closing command without
        ''' reading a reply. It then polls trySync for up to two minutes; a lost connection throws
        ''' jxCommErr, but running out of time just returns.
        ''' </summary>
        Public Sub scrubLock(myConnection As clsNewFlashConnection)

            showEvtMsg("Starting lock scrub")
            showMsg("About to set fast mode for lock scrub")
            myConnection.doSetFastMode(1, "Setting fast mode for lock scrub")
            showMsg("Fast mode set")
            ' 136 bytes: bytes 0-7 are set per packet and bytes 8-135 carry the 128 pattern bytes;
            ' anything not assigned stays zero.
            Dim tca(135) As Byte

            tca(1) = &H59
            tca(3) = &H88
            tca(4) = &H0
            tca(5) = &H0
            Dim p As Long
            ' HB runs 0, 128, ... 3712, giving 30 packets. Bytes 6-7 hold HB little-endian with
            ' &H40 ORed into the high byte, and in the first packet byte 7 becomes &HC0.
            For HB = 0 To &HE80 Step 128
                tca(6) = HB And &HFF
                tca(7) = CByte((HB >> 8) Or &H40)
                If HB = 0 Then
                    tca(7) = tca(7) Or &HC0
                End If
                ' p is never reset, so the pattern carries on across packets: for HB = 0 the bytes
                ' start 0, 1, 3, 6, 10, and only the low 8 bits of the running sum are kept.
                For i = 0 To 127
                    p = p + HB + i
                    tca(8 + i) = CByte(p And 255)

                Next
                myConnection.ExchangePacket(tca, 500)
            Next

            tca = HexToArr("007E000D0700000000EDFEDEC0")
            myConnection.theComm.sendPacket(tca, 0)

            frmWait.updateMsg("Awaiting lock scrub operation")
            showEvtMsg("Awaiting completion of scrub")
            ' The in-memory lock image is emptied before the wait, so nothing read before the
            ' scrub is kept.
            myConnection._theLock.Clear()
            Dim st As Stopwatch
            st = Stopwatch.StartNew
            ' Each pass logs the elapsed time and tries one sync. The loop ends on success, throws
            ' when the link drops, and stops without error once 120000 ms have passed.
            Do
                updateMsg($"Awaiting sync after scrub ({st.ElapsedMilliseconds}ms so far)")
                showMsg($"Awaiting sync after scrub ({st.ElapsedMilliseconds}ms so far)")

                If myConnection.trySync Then
                    Exit Do
                End If

                If Not myConnection.theComm.commAlive Then
                    Throw New jxCommErr("Lock disconnected while awaiting scrub completion")
                End If

            Loop While st.ElapsedMilliseconds <= 2 * 60 * 1000


        End Sub
        ''' <summary>
        ''' Reads every block the lock reports into a 4 MB image, writes it as a hex dump to a text
        ''' file in the common application data folder, then sends the same pattern and closing
        ''' command as scrubLock.
        ''' </summary>
        Public Sub emergencyRecovery(myConnection As clsNewFlashConnection)
            ' Filled with &HFF so areas that are never read show as FF in the dump.
            Dim memImage(1024 * 4096) As Byte
            For i = 0 To memImage.Length - 1
                memImage(i) = &HFF
            Next
            myConnection.doSetFastMode(1, "Setting fast mode for recovery")
            showMsg("Fast mode set")
            updateMessage("RETRIEVING WHOLE LOCK CONTENTS", 0, 1023)
            ' Requests the size table 32 blocks at a time; 32 requests cover blocks 0 to 1023.
            For sector = 0 To 1023 Step 32
                Dim sectorReadCmd = New Byte() {&H0, &H28, 0, 7, sector And 255, sector \ 256, 32}
                Dim sectorData = myConnection.ExchangePacket(sectorReadCmd, 250)
                ' A full reply is 4 header bytes plus 4 bytes per block, 132 in all; any other
                ' length skips all 32 blocks of this group.
                If sectorData.Length <> 4 + 4 * 32 Then
                    Continue For
                End If
                For p = 0 To 31

                    updateMessage(sector + p, 1023)
                    ' Each entry's size sits little-endian at bytes 2-3 of its 4-byte slot after
                    ' the header, so for p = 1 it is bytes 10 and 11. Blocks reporting zero are
                    ' skipped.
                    Dim psize As Integer = sectorData(p * 4 + 6) + 256 * sectorData(p * 4 + 7)
                    If psize <= 0 Then Continue For
                    myConnection.PacketLogMsg($"Block {sector + p} len {psize}")

                    ' All 128-byte read requests for a block are sent first without waiting, and
                    ' the next loop collects the replies in the same order. A size of 300 gives
                    ' requests at offsets 0, 128 and 256.
                    For i = 0 To psize - 1 Step 128
                        ' Equals (sector + p) * 4096 + i, so addrPage is the block number and
                        ' addrOffset is i.
                        Dim readAddr = sector * 4096 + p * 4096 + i

                        Dim addrPage = readAddr \ 4096
                        Dim addrOffset = readAddr And &HFFF


                        Dim sendReaderCommand = New Byte() {&H0, &H28, 0, 9, addrPage And 255, addrPage \ 256, addrOffset And 255, addrOffset \ 256, 128}
                        myConnection.theComm.sendPacket(sendReaderCommand, 0)

                    Next

                    For i = 0 To psize - 1 Step 128
                        Dim readAddr = sector * 4096 + p * 4096 + i
                        Dim addrPage = readAddr \ 4096
                        Dim addrOffset = readAddr And &HFFF
                        Dim sendReaderCommand = New Byte() {&H0, &H28, 0, 9, addrPage And 255, addrPage \ 256, addrOffset And 255, addrOffset \ 256, 128}
                        ' Reply bytes from index 4 on are copied to the block's address. A reply
                        ' of 4 bytes or fewer, or with byte 3 not above 4, aborts the whole
                        ' recovery with jxDataErr.
                        Dim sendReaderData = myConnection.theComm.getPacket(250)
                        If sendReaderData.Length > 4 AndAlso sendReaderData(3) > 4 Then
                            For pi = 0 To sendReaderData.Length - 5
                                memImage(pi + readAddr) = sendReaderData(pi + 4)
                            Next
                        Else
                            Throw New jxDataErr("Recovery read data error!")
                        End If
                    Next
                Next
            Next
            Dim memDump As New System.Text.StringBuilder
            memDump.AppendLine("Lock SN:" & myConnection.lockSN)
            ' Each line holds 32 bytes: an 8-digit hex address, then the bytes in hex with a space
            ' before each group of 8.
            For lineStart = 0 To 1024 * 4096 - 1 Step 32
                memDump.AppendFormat("{0:X8}:", lineStart)
                For linePos = 0 To 31
                    If (linePos And 7) = 0 Then
                        memDump.Append(" ")
                    End If
                    memDump.AppendFormat("{0:X2}", memImage(lineStart + linePos))
                Next
                memDump.AppendLine()
            Next

            ' The name carries the serial and today's date, so a second run on the same day
            ' overwrites the earlier dump.
            Dim fjn = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "BrasaLor", "Lockview5") & "\recoveredLockData-" & myConnection.lockSN & Date.Now.ToString("-yyyyMMdd") & ".txt"
            showMsg(fjn)
            System.IO.File.WriteAllText(fjn, memDump.ToString)

            Dim tca(135) As Byte

            tca(1) = &H59
            tca(3) = &H88
            tca(4) = &H0
            tca(5) = &H0
            Dim sum As Long
            For HB = 0 To &HE80 Step 128
                tca(6) = HB And &HFF
                tca(7) = CByte((HB >> 8) Or &H40)
                If HB = 0 Then
                    tca(7) = tca(7) Or &HC0
                End If
                For i = 0 To 127
                    sum = sum + HB + i
                    tca(8 + i) = CByte(sum And 255)

                Next
                myConnection.ExchangePacket(tca, 500)
            Next

            tca = HexToArr("007E000D0700000000EDFEDEC0")
            myConnection.theComm.sendPacket(tca, 0)
        End Sub

        ''' <summary>
        ''' Sends eight packets with byte 4 set to 0 through 7, bytes 5-6 zero and byte 7 set to
        ''' &amp;HC0, leaving all 128 data bytes zero, then the same closing command as scrubLock.
        ''' </summary>
        Public Sub sabotageLock(myConnection As clsNewFlashConnection)
            myConnection.doSetFastMode(1, "Setting fast mode for recovery")
            showMsg("Fast mode set")

            Dim tca(135) As Byte

            tca(1) = &H59
            tca(3) = &H88
            For p = 0 To 7
                tca(4) = p
                tca(5) = 0
                tca(6) = 0
                tca(7) = &HC0
                myConnection.ExchangePacket(tca, 500)

            Next

            tca = HexToArr("007E000D0700000000EDFEDEC0")
            myConnection.theComm.sendPacket(tca, 0)
        End Sub

        ''' <summary>
        ''' True only when the first status byte is 0.
        ''' </summary>
        Public Function EmergencyRecoveryNeeded(myConnection As clsNewFlashConnection, tparamDat As Byte()) As Boolean
            If tparamDat(0) = 0 Then
                showErrMsg("**LOCK IN EMERGENCY RECOVERY MODE***")
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns True only when status byte 0 is 0 or 1. Zero is reported as recovery mode;
        ''' otherwise a scrub is needed only on a USB-COM connection with the tagged firmware, a
        ''' parseable build date not before the threshold, and byte 0 below 2. Because
        ''' fullUpdateCycle tests EmergencyRecoveryNeeded first, a zero never reaches this method
        ''' from there.
        ''' </summary>
        Public Function LockScrubNeeded(myConnection As clsNewFlashConnection, tparamDat As Byte()) As Boolean
            If tparamDat(0) = 0 Then
                showErrMsg("**LOCK IN EMERGENCY RECOVERY MODE***")
                Return True
            End If
            If Mid(myConnection.theComm.commType, 1, 7) <> "USB-COM" Then
                'NOTE THE FOLLOWING ASSUMES LEMMY AND DOESN'T WORK FOR ILOCS
                showMsg("Not a direct-connected lock; scrub-check disabled.")
                Return False
            End If
            Dim fwst = myConnection._theLock._firmwareVerString
            If Not fwst.ToUpper.Contains("NARC-ID") Then
                showMsg("(Not Lemmy--no scrub check needed)")
                Return False
            End If
            ' The version string is cut just after its first ')' and the 20 characters after the
            ' '(' are parsed as an en-US date. Fewer than 20 characters there make Substring
            ' throw, which fullUpdateCycle's catch turns into a failed cycle.
            Dim i As Integer = fwst.IndexOf(")")
            If i > 0 Then
                fwst = Strings.Left(fwst, i + 1)
            End If

            Dim ds As DateTime
            ' A date that does not parse gives False rather than an error.
            If Not DateTime.TryParse(fwst.ToString.Substring(fwst.IndexOf("(") + 1, 20), System.Globalization.CultureInfo.CreateSpecificCulture("en-US"), Globalization.DateTimeStyles.NoCurrentDateDefault, ds) Then
                Return False
            End If

            If ds < #06/07/2023# Then
                showErrMsg("Firmware too early for scrub (June 7, 2023 or later required; " & ds.ToString("MMMM d, yyyy") & " installed)")
                Return False
            End If
            If tparamDat(0) >= 2 Then
                showMsg("(Scrub cycle not needed)")
                Return False
            End If
            showEvtMsg("Board has new firmware, but hasn't run scrub cycle")
            Return True

        End Function

        ''' <summary>
        ''' Returns True when the session completes. It returns False on login failure, on any
        ''' exception, after a recovery run, after a non-USB upload, or when login fails after a
        ''' scrub. Every one of these exits passes through the Finally block that takes the lock out
        ''' of PC mode.
        ''' </summary>
        Public Function fullUpdateCycle(myConnection As clsNewFlashConnection, updateType As clsNewLockProc.updateCycleActType, ByRef nextCallIn As Integer) As Boolean
            Dim resultCol As New jCol
            showEvtMsg("FULLUPDATECYCLE")
            Dim lockSn As String = "(unknown)"
            Try


                myControl.setStat(New ctlNewLockConn.myStat("PING", 0, 100))
                myConnection.AssertStillConnected()
                If myConnection.tryLogin Then
                    ' The serial is the first 8 bytes of the lock's SN in hex. Until this point
                    ' lockSn stays "(unknown)" for the error message.
                    Dim sn As String = hexArr(myConnection._theLock.lockSN, 0, 8)
                    lockSn = sn
                    ' createNew gives Nothing when another session holds this serial; the throw is
                    ' caught below and the cycle returns False.
                    Using mysnMgr As clsSnLockoutMgr = clsSnLockoutMgr.createNew(sn)
                        If mysnMgr Is Nothing Then
                            Throw New jxErr("Lock SN " & sn & " already in use")
                        End If
                        Using dsm As New clsNewLockProc.DebugSnapshotManager

                            Dim tack = myConnection.GetLockTParams  ' get parameters from lock

                            'This is where we need to get a copy of the T-params 
                            Dim tparamDat As Byte() = myConnection._theLock.myStatus.datAsReadOnly
                            ' ReDim Preserve builds a new 128-byte array, padding with zeros or
                            ' truncating, so index 0 always exists and the read-only source is
                            ' left as it was.
                            ReDim Preserve tparamDat(127)

                            If EmergencyRecoveryNeeded(myConnection, tparamDat) Then
                                showEvtMsg("** RUNNING RECOVERY CYCLE **")
                                emergencyRecovery(myConnection)
                                ' Exit Function returns False, the Boolean default, once the
                                ' Finally block has run.
                                Exit Function
                            End If
                            showMsg("This commType is " & myConnection.theComm.commType)
                            If frmStart.theFrmStart.newFlashCode Then
                                If myConnection.uploadCode(False, iLockConnection.UploadMode.NormalUpload) Then
                                    ' After a successful upload, a connection whose type does not
                                    ' start with USB ends the session here and returns False.
                                    If myConnection.theComm.commType.Substring(0, 3) <> "USB" Then
                                        showMsg("*** Exiting non-USB connection after upload (" & myConnection.theComm.commType & ")")
                                        Exit Function
                                    End If
                                End If

                            End If
                            Dim newLockStat As clsNewFlash = Nothing  'SET TO NOT SAVE THE LOCK
                            ' Taken from the status just read from the lock, before
                            ' loadFromDatabase replaces it, so the comparison below shows whether
                            ' the lock changed after the cache was saved.
                            Dim localChangeSeed As Integer = myConnection._theLock.myStatus.changeSeed

                            ' Each path leaves _theLock either holding the cached image or cleared
                            ' and seeded with the fresh status. Only a matching cache sets
                            ' newLockStat, which is later passed to storeToDatabase.
                            If updateType.anyBits(clsNewLockProc.updateCycleActions.IgnoreCache) Then
                                showMsg("Load cache skipped (force full read from lock)")

                                myConnection._theLock.Clear()
                                myConnection._theLock.myStatus.loadValues(tparamDat, True)

                            Else
                                If myConnection._theLock.loadFromDatabase(0) Then
                                    If localChangeSeed <> myConnection._theLock.myStatus.changeSeed Then
                                        showMsg("Changeseed changed")
                                        myConnection._theLock.Clear()

                                        myConnection._theLock.myStatus.loadValues(tparamDat, True)

                                    Else
                                        Dim pCount = 0
                                        ' On a matching seed the cached pages are cloned. Each
                                        ' data page, with key bits 16-23 equal to 2, is written
                                        ' into _jf at the page number in its low 16 bits, capped
                                        ' at 4096 bytes.
                                        newLockStat = myConnection._theLock.Clone
                                        For Each pg As KeyValuePair(Of Integer, clsNewFlash.memPage) In newLockStat.pages
                                            pCount += 1
                                            Dim pTy = pg.Key And &HFF0000
                                            If pTy = &H20000 Then
                                                'a data page
                                                Dim pDat = pg.Value.datAsReadonly
                                                Dim pLen = pDat.Length
                                                If pLen > &H1000 Then
                                                    pLen = &H1000
                                                End If
                                                myConnection._jf.magicWriteBlock(pg.Key And &HFFFF, 0, pLen, pDat, 0)
                                            End If
                                        Next
                                        showMsg("Load cache from database ok (" & pCount.ToString & " pages)")

                                    End If


                                Else
                                    showMsg("Load cache failed (force full read from lock)")

                                    myConnection._theLock.Clear()
                                    myConnection._theLock.myStatus.loadValues(tparamDat, True)

                                End If
                            End If

                            myConnection.PacketLogMsg("Now main connection")

                            myControl.topMsg = myConnection.lockDescString

                            CurrentThreadInfoHolder.currentThreadInfo2 = myConnection.lockDescString
                            If myConnection.checkTime(300) Then
                                showMsg("Updating time")
                                myConnection.doSetFastSlowMode(1, defaultTimeout)

                                myConnection.doSetTime()

                            End If

                            myConnection.GetLockFormat()
                            myConnection.ReadFromLock()

                            myConnection.readLogs()
                            Dim toDoStuff As String = Nothing ' the .toString of the complete GetUpdate 
                            Dim trueLockSim As jcLock = Nothing



                            If LockScrubNeeded(myConnection, tparamDat) Then
                                scrubLock(myConnection)
                                myConnection._theLock.myStatus.loadValues(tparamDat, True)
                                If myConnection.tryLogin Then
                                    myConnection.ReadFromLock()

                                    trueLockSim = myConnection._theLock.ExportToJcLock()

                                    toDoStuff = trueLockSim.dumpString
                                Else
                                    showErrMsg("** LOGIN FAILED AFTER RECOVERY**")
                                    Return False
                                End If

                            Else
                                clsNewLockProc.importMemLogs(myConnection._theLock, New MethodInvoker(AddressOf dummy_proc))

                                trueLockSim = myConnection._theLock.ExportToJcLock
                            End If


                            vcAddList(resultCol, "Old MyWas", trueLockSim)
                            showMsg("CheckUpdate New: " & sn)

                            frmWait.updateMsg("Polling alarm status")
                            ' Status poll. The reply needs at least 17 bytes because fields are
                            ' read up to offset 16; the two extra fields at offsets 18 and 20 are
                            ' read only when 22 or more bytes arrive.
                            Dim pollalm = New Byte() {&H0, &H7D, 0, 4}
                            myConnection.theComm.sendPacket(pollalm, 0)
                            Dim almst = myConnection.theComm.getPacket
                            showMsg("Exchanged 7D packet got:" & hexArr(almst, 0, almst.Length))
                            If almst.Length >= 17 Then

                                Try
                                    Using theSql As jsql = newJSQL(ConnectString2)
                                        Dim sbFlags As New System.Text.StringBuilder(16)
                                        ' Turns each set bit of the word at offset 6 into a
                                        ' letter, from bit 0 as 'a' up to bit 15 as 'p'; a value
                                        ' of 5 gives "ac".
                                        For i = 0 To 15
                                            If (getUI(almst, 6) >> (i And 15)) And 1 Then
                                                sbFlags.Append(Chr(97 + i))

                                            End If
                                        Next
                                        theSql.startCommand("INSERT INTO LockStatus (LockSN,BreakIn,AjarPeriod,CurrTemp,MinTemp,MaxTemp,BatteryState,MoreData,Flags) " +
                                                            "VALUES (@@LockSN,@@BreakIn,@@AjarPeriod,@@CurrTemp,@@MinTemp,@@MaxTemp,@@BatteryState,@@MoreData,@@Flags)")

                                        theSql.addParam("@@LockSN", sn)

                                        ' BreakIn is bit 2 (value 4) of the same word, the bit
                                        ' written as 'c' in Flags.
                                        theSql.addParam("@@BreakIn", (getUI(almst, 6) And 4) <> 0)
                                        theSql.addParam("@@AjarPeriod", 0 + getUI(almst, 14))
                                        theSql.addParam("@@CurrTemp", 0 + getUI(almst, 8))
                                        theSql.addParam("@@MinTemp", 0 + getUI(almst, 10))
                                        theSql.addParam("@@MaxTemp", 0 + getUI(almst, 12))
                                        theSql.addParam("@@BatteryState", 0 + almst(16))
                                        theSql.addParam("@@MoreData", "F=" & blobTranslators.hex4(getUI(almst, 6)) & ";")
                                        theSql.addParam("@@Flags", sbFlags.ToString)
                                        theSql.doCmd(Nothing)
                                        If frmStart.theFrmStart.theTalsanixOk AndAlso almst.Length >= 22 Then
                                            frmStart.theFrmStart.theTalsanix.updateLock(sn, getUI(almst, 8), getUI(almst, 10), getUI(almst, 12), almst(16), getUI(almst, 6), getUI(almst, 18), getUI(almst, 20))
                                        End If
                                    End Using
                                Catch ex As Exception
                                    ' Database and status-consumer errors are only logged, so the
                                    ' confirming packet below is still sent.
                                    showErrMsg("LockStatus update failed:" & ex.ToString)
                                End Try
                                ' The received reply is sent back as the confirmation with byte 1
                                ' set to &H7D and byte 3 to &H08; the answer is only logged.
                                almst(1) = &H7D
                                almst(3) = &H8
                                myConnection.theComm.sendPacket(almst, 0)
                                almst = myConnection.theComm.getPacket
                                showMsg("Confirming 7D packet got:" & hexArr(almst, 0, almst.Length))
                            End If
                            frmWait.updateMsg("Check for update")
                            If toDoStuff IsNot Nothing OrElse SpecialVersionLabeler.ForceSetupMode() OrElse (Not frmStart.ForceDetailCapture) AndAlso CheckForUpdate(sn, trueLockSim.dumpString) Then
                                If toDoStuff IsNot Nothing Then
                                    showEvtMsg("Forcing update because of auto-load")
                                Else
                                    'ugh!  this makes no sense. If we don't want to capture detail on an update-ok lock 
                                    '  (as indicated by frmStart.ForceDetailCapture) we don't get here!!
                                    '  If it says we don't NEED to capture detail and we do it anyway, 
                                    '  then things just get out of whack!@#
                                    showMsg("CheckForUpdate reported true")
                                End If


                                ' The lock is reread here so the dump sent to GetUpdate and the
                                ' later merge both start from its current memory.
                                myConnection.doSetFastSlowMode(1, defaultTimeout)
                                If myConnection.checkTime(5) Then
                                    myConnection.doSetTime()
                                End If
                                myConnection.ReadFromLock()
                                trueLockSim = myConnection._theLock.ExportToJcLock()
                                vcAddList(resultCol, "Reread MyWas", trueLockSim)

                                Dim wtDo As String
                                Dim wtAsJc As jcLock

                                If toDoStuff Is Nothing Then
                                    frmWait.updateMsg("Getting new update")

                                    wtDo = GetUpdate(sn, trueLockSim.dumpString)

                                    frmWait.updateMsg("Got new update:" & wtDo.Length.ToString & vbCrLf & wtDo)
                                Else
                                    wtDo = toDoStuff
                                    showEvtMsg("Importing:" & toDoStuff.Length.ToString & vbCrLf & toDoStuff)
                                End If
                                wtAsJc = New jcLock
                                ' Both sources are parsed into a jcLock, so the steps below are
                                ' the same for a service answer and a post-scrub dump.
                                wtAsJc.ImportString(wtDo)
                                vcAddList(resultCol, "From GetUpdate", wtAsJc)

                                frmWait.updateMsg("Polling alarm status")
                                Dim pollalm2 = New Byte() {&H0, &H7D, 0, 4}
                                myConnection.theComm.sendPacket(pollalm2, 0)
                                Dim almst2 = myConnection.theComm.getPacket
                                showMsg("Exchanged 7D packet got:" & hexArr(almst2, 0, almst2.Length))
                                ' The poll reply is reused as the write packet: bytes 1 and 3 are
                                ' set as for the earlier confirmation, and the word at offset 4
                                ' carries the new alert bits.
                                If almst2.Length >= 6 Then
                                    almst2(1) = &H7D
                                    almst2(3) = &H8
                                    If wtAsJc IsNot Nothing And wtAsJc.Contains("Alerts") Then


                                        Dim newAlertBits As Integer = 0
                                        showMsg(String.Format("Checking new alerts", wtAsJc.qi("Alerts").vs(0)))
                                        'just need to find the significant "new" alerts
                                        If wtAsJc.qi("Alerts").qi("TempAlert").i(0) <> 0 Then
                                            newAlertBits = newAlertBits Or 2
                                            showMsg("ThermAlert On")
                                        End If
                                        If wtAsJc.qi("Alerts").qi("Ajar").i(0) <> 0 Then
                                            newAlertBits = newAlertBits Or 16
                                            showMsg("AjarAlert On")
                                        End If
                                        If wtAsJc.qi("Alerts").qi("BreakIn").i(0) <> 0 Then
                                            newAlertBits = newAlertBits Or 32
                                            showMsg("BreakinAlert On")
                                        End If
                                        putUI(almst2, 4, newAlertBits)
                                        showMsg($"Setting new alerts {newAlertBits:X4}")
                                    Else
                                        putUI(almst2, 4, 0)
                                        showMsg("Setting new alerts off")
                                    End If
                                    ' The write is followed by one more poll, so the log shows the
                                    ' state the lock ended in.
                                    myConnection.theComm.sendPacket(almst2, 0)
                                    almst2 = myConnection.theComm.getPacket
                                    showMsg("Exchanged another 7D packet got:" & hexArr(almst2, 0, almst2.Length))
                                    myConnection.theComm.sendPacket(pollalm2, 0)
                                    almst2 = myConnection.theComm.getPacket
                                    showMsg("Exchanged third 7D packet got:" & hexArr(almst2, 0, almst2.Length))

                                End If


                                ' The clone leaves _theLock unchanged during the merge; only
                                ' WriteChangesToLock changes the lock. The reread afterwards is
                                ' what the service is notified with and what trueLockSim ends as.
                                Dim outLock As clsNewFlash = myConnection._theLock.Clone
                                outLock.MergeWithJcLock(wtAsJc)
                                Dim outLockAsJc = outLock.ExportToJcLock()
                                vcAddList(resultCol, "As merged", outLockAsJc)
                                myConnection.WriteChangesToLock(outLock)

                                myConnection.ReadFromLock()
                                Dim readBackAsJc = myConnection._theLock.ExportToJcLock()
                                vcAddList(resultCol, "As read back", readBackAsJc)

                                frmWait.updateMsg("Notifying of updates")

                                NotifyOfUpdateComplete(sn, readBackAsJc.dumpString)

                                trueLockSim = readBackAsJc
                            Else
                                showMsg("No further action required on " & sn)
                            End If
                            ' newLockStat is Nothing unless the cache matched, so only that case
                            ' passes a previous image to storeToDatabase.
                            If myConnection.theLock IsNot Nothing Then
                                myConnection.theLock.storeToDatabase(0, newLockStat)
                            End If
                        End Using
                    End Using
                    frmColView.ShowACollection("Results", resultCol)
                Else
                    showMsg("Login failed: " & myConnection.theLock.lockDescString)

                    Return False
                End If
            Catch ex As Exception
                showErrMsg("Update failed " & lockSn & ":" & ex.ToString)
                Return False
            Finally
                showEvtMsg("Finishing up update cycle")
                ' Runs on every exit; errors in this block are logged and never change the return
                ' value.
                updateMessage("Tell lock to exit PC mode", 0, 0)
                Try
                    ' Both waits share one 60-second deadline, and each spins until tryMiniPing
                    ' answers, the link drops or the deadline passes. The switch to mode 0 is sent
                    ' only while the link is still alive.
                    Dim timeLimit As DateTime = AdjDateTime.Now.AddSeconds(60)
                    Do
                    Loop While myConnection.theComm.commAlive AndAlso Not myConnection.tryMiniPing AndAlso AdjDateTime.AdjNow <= timeLimit
                    If myConnection.theComm.commAlive Then
                        myConnection.doSetFastSlowMode(0, defaultTimeout)
                    End If
                    Do
                    Loop While myConnection.theComm.commAlive AndAlso Not myConnection.tryMiniPing AndAlso AdjDateTime.AdjNow <= timeLimit

                Catch ex As Exception
                    showErrMsg("Exit PC mode failed: " & ex.ToString)

                End Try

            End Try
            showEvtMsg("(seems to be ok...)")
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Builds a new manager, and with it a new clsUpdate, on every call.
    ''' </summary>
    Public Function NewFullUpdateCycle(nlProc As clsNewLockProc, myConnection As clsNewFlashConnection, updateType As clsNewLockProc.updateCycleActType, ByRef nextCallIn As Integer) As Boolean

        Dim nlMgr As New newLockSyncManager With {.myConnect = nlProc}
        Return nlMgr.fullUpdateCycle(myConnection, updateType, nextCallIn)

    End Function
    ''' <summary>
    ''' Overload for callers that do not need nextCallIn; a local 0 is passed in its place.
    ''' </summary>
    Public Function NewFullUpdateCycle(nlProc As clsNewLockProc, myConnection As clsNewFlashConnection, updateType As clsNewLockProc.updateCycleActType) As Boolean
        Dim nci As Integer = 0
        Dim nlMgr As New newLockSyncManager With {.myConnect = nlProc}
        Return nlMgr.fullUpdateCycle(myConnection, updateType, nci)

    End Function

End Module
