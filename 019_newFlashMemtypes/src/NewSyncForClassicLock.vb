''' <summary>
''' Runs one polling sync with a lock through a clsLockProc's sync memory and communication objects;
''' doClassicSync hands each call to a new classicLockNewSyncManager. doSync first tries a manual
''' code upload through do_codeSync. It then starts a session, reads serial and version, logs in and
''' reads the lock into a clsMemLock that is cached in the database. It stores a polled status reply
''' in the LockStatus table, and then either writes back contents supplied by lvUpdater or only sets
''' the clock and stores logs. Progress goes to the handler's message fields and to the packet log
''' queue.
''' </summary>
Module NewSyncForClassicLock
    Public Function doClassicSync(ByVal lockHandler As clsLockProc, ByVal forceFull As Boolean, ByRef NextCallIn As Integer) As Boolean
        Return classicLockNewSyncManager.doSync(lockHandler, forceFull, NextCallIn)
    End Function

    ''' <summary>
    ''' Bundles the state of one sync: the lock handler, the sync memory and communication objects
    ''' reached through it, and an updater used for the update check, fetch and completion notice.
    ''' The Shared doSync creates a new instance for every call, so nothing here carries over
    ''' between syncs.
    ''' </summary>
    Private Class classicLockNewSyncManager
        Private lvUpdater As New ZenteBex.lvupdate.clsUpdate
        Private myLockProc As clsLockProc


        Private logQueue As clsQueue(Of clsComm.packetLogItem)

        Private mySyncMem As clsSyncMem
        Private myComm As clsComm

        Private nextCallIn As Integer

        ''' <summary>
        ''' Bound once per instance to pingBack and passed to every jcLock.importMemLogs call in
        ''' do_codeSync and doSync.
        ''' </summary>
        Private pingBackDelegate As MethodInvoker = AddressOf pingBack

        Public Sub PacketLog_ShowString(ByVal st As String)
            myComm.packetLogQueue.write(New clsComm.packetLogItem(st))
        End Sub
        Public Sub ShowPendingCommand(ByVal st As String)
            myLockProc.pendingCommand = st
        End Sub
        ''' <summary>
        ''' Reads theLockProc.mySyncMem and its msMainCom at once, so both must already be set.
        ''' logQueue ends up as the same queue that PacketLog_ShowString and the ping routines write
        ''' to.
        ''' </summary>
        Public Sub New(ByVal theLockProc As clsLockProc)
            myLockProc = theLockProc
            mySyncMem = myLockProc.mySyncMem
            myComm = mySyncMem.msMainCom
            logQueue = myComm.packetLogQueue
        End Sub

        Sub UpdateCodeIfNeeded()

        End Sub

        Sub ShowStatMsg(ByVal st As String)
            myLockProc.statMsg = st
        End Sub

        Function FirmwareType(ByVal st As String) As String
            Return myLockProc.firmwareType(st)
        End Function

        Private Sub vcAddList(viewcol As jCol, ByVal st As String, ByVal col As jCol)
            ' Appends a count to the label when the collection contains "Users". With st = "Staff"
            ' and a Count of 3 from qi("Users"), the entry is labelled "Staff/3". A null col
            ' leaves st unchanged.
            If col IsNot Nothing AndAlso col.Contains("Users") Then st &= "/" & col.qi("Users").Count()
            viewcol.addList(st, col)
        End Sub

        ''' <summary>
        ''' Sends a four-byte packet and tries to read one reply. Any exception is shown through
        ''' showErrMsg rather than thrown, so a failed ping never escapes into the code that invokes
        ''' the delegate.
        ''' </summary>
        Private Sub pingBack()
            Dim pingPacket As Byte() = New Byte(3) {}
            Try
                mySyncMem.msMainCom.packetLogQueue.write(New clsComm.packetLogItem("(pingback)"))
                pingPacket(1) = 0
                pingPacket(3) = 4
                mySyncMem.msMainCom.sendPacket(pingPacket, 0)
                mySyncMem.msMainCom.tryGetPacket()
            Catch e As Exception
                showErrMsg("Pingback exception: " & e.ToString())
            End Try
        End Sub
        ''' <summary>
        ''' Checks that the link answers. It returns False at once if the connection is not alive;
        ''' otherwise it sends a three-byte preamble with sendData, then a fixed packet, and waits
        ''' with a limit of 500 for any reply.
        ''' </summary>
        Public Function doMiniPing() As Boolean
            Dim miniPing As Byte() = HexToArr("0000000C4D494E4950494E47")
            Dim preShit As Byte() = HexToArr("252E0D")

            If Not mySyncMem.msMainCom.commAlive Then Return False
            updateValues("miniSend", 0, 0)
            mySyncMem.msMainCom.sendData(preShit, 0, 3)
            mySyncMem.msMainCom.sendPacket(miniPing, 0)
            updateValues("miniRecv", 0, 0)

            If mySyncMem.msMainCom.tryGetPacket(500) IsNot Nothing Then
                updateValues("miniYep", 0, 0)
                Return True
            End If

            mySyncMem.msMainCom.packetLogQueue.write(New clsComm.packetLogItem("(MiniPing failed)"))
            ' doSync reads theLock as the previously seen serial, so after this reset the next
            ' poll compares the serial it reads against sixteen dashes.
            mySyncMem.theLock = New String("-", 16)
            updateValues("miniNope", 0, 0)
            Return False
        End Function
        Sub updateValues(ByVal msg As String, ByVal v As Integer, ByVal max As Integer)
            myLockProc.updateMessage(msg, v, max)
        End Sub
        Sub updateValues(ByVal msg As String)
            myLockProc.updateValues(msg)
        End Sub
        Sub updateValues(ByVal v As Integer, ByVal max As Integer)
            myLockProc.updateMessage(v, max)
        End Sub

        Sub pingCheck1()
            mySyncMem.msMainCom.packetLogQueue.write(New clsComm.packetLogItem("*MIN-PING TEST"))

            If doMiniPing() Then
                mySyncMem.msMainCom.packetLogQueue.write(New clsComm.packetLogItem("*MIN-PING PASSED"))
                Return
            End If

            mySyncMem.msMainCom.packetLogQueue.write(New clsComm.packetLogItem("*MIN-PING FAILED"))
        End Sub

        Sub pingCheck2()
            mySyncMem.msMainCom.packetLogQueue.write(New clsComm.packetLogItem("SILLYPING TEST"))
        End Sub
        Sub doBoringPing()
            myLockProc.doBoringPing()
        End Sub

        Private Sub ReqViewMemLock(ByVal theLock As clsMemLock, ByVal viewName As String)
            myLockProc.ReqViewMemLock(theLock, viewName)
        End Sub

        Function CheckForUpdate(ByVal lockSn As String, ByVal lockData As String) As Boolean
            showMsg("LaunchDLL sn:" & lockSn)
            Dim result As Boolean = lvUpdater.CheckForUpdate(lockSn, lockData)
            showMsg("LaunchDLL result=" & result.ToString())

            Return result
        End Function

        Function GetUpdate(ByVal lockSn As String, ByVal lockData As String) As String
            Return lvUpdater.GetUpdate(lockSn, lockData)
        End Function

        Sub NotifyOfUpdateComplete(ByVal lockSn As String, ByVal lockData As String)
            lvUpdater.NotifyOfCompletedUpdate(lockSn, lockData)
        End Sub

        ''' <summary>
        ''' Converts the memory image to a jcLock and shows it in the collection viewer. Only the
        ''' display step is guarded, so an exception from importFromMem reaches the caller; doSync
        ''' wraps two of its five calls in its own Try.
        ''' </summary>
        Public Sub showMemLockAsCollection(ByVal title As String, ByVal content As clsMemLock)
            Dim z As New jcLock

            z.importFromMem(content)
            Try
                frmColView.ShowACollection(title, z)
            Catch ex As Exception
                showErrMsg("ShowCollection:EXCEPTION:" & ex.GetType.ToString & "/" & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Checks each index from 0 to ffMax - 1 and stops at the first one whose findFParamPage
        ''' result is zero or negative. At that point the lock is exported with 201 and jxDataErr is
        ''' thrown. With ffMax = 0 nothing is checked.
        ''' </summary>
        Sub ValidateFPages(ByVal theLock As clsMemLock)
            Dim i As Integer

            For i = 0 To theLock.ffMax - 1
                If theLock.findFParamPage(i) <= 0 Then
                    theLock.exportDatabase(201)
                    Throw New jxDataErr("Unable to find f-page " & i.ToString)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Attempts a manual code upload: it starts a sync, reads serial and version, logs in with
        ''' the cached password when the lock is in the database, and reads the lock into a
        ''' clsMemLock. It then prepares the MANUAL code for the lock's firmware type into a clone
        ''' and writes it. The result is True only when prep_code accepted the code and no exception
        ''' escaped; every failure is logged and gives False.
        ''' </summary>
        Function do_codeSync(ByVal page As Integer) As Boolean
            Dim realLockSn As Byte() = New Byte(-1) {},
            realLockVer As String = Nothing,
            lockFlashFormat As UShort() = New UShort(-1) {}

            Dim lockTypeZ As clsMemLock = Nothing, newLock As clsMemLock

            showMsg("Codesync: STARTING")
            If mySyncMem.doStartSync() < 0 Then
                mySyncMem.theLock = New String("-", 16)
                ShowStatMsg("FAIL")
                showMsg("CodeSync: StartSync failed")
                Return False
            End If

            showMsg("Codesync: StartSync OK")
            Try
                mySyncMem.doGetLockInfo(realLockSn, realLockVer)
                ' The cached copy is looked up by the hex of the first eight serial bytes. When it
                ' is found, its lockPW is used for login; otherwise login is tried with Nothing.
                lockTypeZ = clsMemLock.importDatabase(hexArr(realLockSn, 0, 8), 1)
                Dim lpw As Integer
                If lockTypeZ IsNot Nothing Then
                    lpw = mySyncMem.doLogin(lockTypeZ.lockPW)
                Else
                    lpw = mySyncMem.doLogin(Nothing)
                End If

                If lpw < 0 Then
                    Throw New jxRefused("Lock refused connection--code " & lpw.ToString())
                End If

                mySyncMem.doGetLockFlashFormat(lockFlashFormat)
                ' Without a cached copy, a new clsMemLock is built from the flash format and from
                ' the password the sync object holds after login.
                If lockTypeZ Is Nothing Then lockTypeZ = New clsMemLock(lockFlashFormat, realLockSn, mySyncMem.lockPW)
                lockTypeZ.romVersion = realLockVer

                lockTypeZ = mySyncMem.DoSyncUpdatePC(lockTypeZ)
                jcLock.importMemLogs(lockTypeZ, pingBackDelegate)

                ' prep_code changes only the clone, so lockTypeZ keeps the state just read from
                ' the lock, and both are handed to doSyncFirmware.
                newLock = lockTypeZ.Clone
                Dim codeIsGood As Boolean, binaryData As Byte(),
                            tb As DateTime = Nothing


                ' The code comes from the database entry for this firmware type under MANUAL, and
                ' tb is not read afterwards. When no entry comes back, the method returns False
                ' before anything is written to the lock.
                Dim codeIs As String = get_cxf_from_database(FirmwareType(lockTypeZ.romVersion), "MANUAL", tb)
                If codeIs = Nothing Then
                    showMsg("ERROR: MANUAL CODE UPLOAD--CODE NOT IN DATABASE")
                    Return False
                End If

                binaryData = load_cxf_file(codeIs)

                ' page And 1 is nonzero for odd pages. With page = 2 the first call gets 0
                ' (False), and the next line prepares again with True; that second result alone
                ' decides codeIsGood. With page = 0 the code is prepared once, with False.
                codeIsGood = clsSyncMem.prep_code(binaryData, page And 1,
                                                 newLock)
                If page = 2 Then codeIsGood = clsSyncMem.prep_code(binaryData, True, newLock)
                Try
                    If codeIsGood Then
                        Dim part2 As Byte()
                        ' Mode 1 is set before the firmware write, and the Finally below puts back
                        ' reqFastValue whether or not the write succeeds.
                        mySyncMem.doSetFastSlowMode(1, 1000)
                        part2 = HexToArr("007E000907FFFF0001")

                        ' One fixed packet goes out and its reply is read before doSyncFirmware.
                        ' The second fixed packet, sent after the database export, is sent without
                        ' reading a reply.
                        mySyncMem.msMainCom.sendPacket(part2, 0)
                        part2 = mySyncMem.msMainCom.getPacket()

                        ' The written image is read back with DoSyncUpdatePC, and that result, not
                        ' the prepared clone, is exported to the database.
                        newLock = mySyncMem.doSyncFirmware(lockTypeZ, newLock)
                        newLock = mySyncMem.DoSyncUpdatePC(newLock)
                        newLock.exportDatabase(1)
                        part2 = HexToArr("007E00090140BFFAFE")

                        mySyncMem.msMainCom.sendPacket(part2, 0)
                    End If
                Finally
                    Try
                        ' A jxErr while restoring the mode is ignored, so it cannot replace the
                        ' method's result.
                        mySyncMem.doSetFastSlowMode(mySyncMem.reqFastValue, 1000)
                    Catch ex As jxErr
                    End Try
                End Try

                Return codeIsGood
            Catch ex As Exception
                ' Any exception, including jxRefused from a refused login, is logged here and ends
                ' in False; the Finally still logs LEAVING.
                showErrMsg("(ERR: " & ex.GetType.ToString() & "/" & ex.ToString() & ")")
                Return False
            Finally
                showMsg("Codesync: LEAVING")
            End Try

        End Function

        ''' <summary>
        ''' ls starts empty and must be filled by doGetLockInfo. The constructor throws jxDataErr
        ''' unless it ends up exactly eight bytes long, so a bad reply stops the caller here.
        ''' </summary>
        Function GetSerialNumberAndVersion() As LockSerialNumberAndVersion
            Dim ls As Byte() = New Byte(-1) {}
            Dim lv As String = ""

            mySyncMem.doGetLockInfo(ls, lv)
            Return New LockSerialNumberAndVersion(ls, lv)
        End Function

        ''' <summary>
        ''' Performs one poll: an optional code upload, session start, serial check, and login while
        ''' holding a clsSnLockoutMgr for the serial. It then reads and caches the lock, polls its
        ''' status, and either writes an update or checks the clock and stores logs. nextCallIn is
        ''' always set to 0. Early exits return False. An ApplicationException handled inside still
        ''' ends in True, while other exceptions propagate after the SYNC DONE log.
        ''' </summary>
        Function doSync(ByVal forceFull As Boolean, ByRef nextCallIn As Integer) As Boolean
            Dim syncOk As Boolean = False
            Dim realLockSn As New LockSerialNumberAndVersion
            Dim songBook As New jCol
            Dim lockFlashFormat As UShort() = New UShort(-1) {}
            Dim lastSn As String
            Dim theLock As clsMemLock

            nextCallIn = 0
            lastSn = mySyncMem.theLock

            PacketLog_ShowString("POLLING")
            ShowPendingCommand("POLL")

            showMsg("DLL version: " & lvUpdater.GetVersion().ToString())

            ' do_codeSync(0) runs on every poll. When it uploads code and forceFull is False, the
            ' poll ends here with False. With forceFull, the session is restarted by trying
            ' doStartSync up to 60 times before the normal sync.
            If do_codeSync(0) Then
                If Not forceFull Then Return False

                Dim restarted As Boolean = False

                showEvtMsg("Restarting comms after code upload")
                For i As Integer = 1 To 60
                    frmWait.updateMsg("Establishing communication", i, 60)
                    restarted = mySyncMem.doStartSync() >= 0

                    If restarted Then
                        showEvtMsg(String.Format("Restarted on attempt {0}", i))
                        Exit For
                    End If
                Next

                If Not restarted Then
                    showEvtMsg("Didn't restart after 60 attempts")
                    Return False
                End If
            End If

            ' Read again because do_codeSync can reset theLock.
            nextCallIn = 0
            lastSn = mySyncMem.theLock

            Try
                ShowStatMsg("BUSY")
                frmWait.updateMsg("Establishing communication")

                If mySyncMem.doStartSync() < 0 Then
                    mySyncMem.theLock = New String("-", 16)
                    ShowStatMsg("FAIL")
                    showMsg("StartSync failed")
                    Return False
                End If

                realLockSn = GetSerialNumberAndVersion()

                ' When the serial read differs from the one recorded in theLock, a %L: message
                ' goes to the main service queue before lastSn is updated.
                If lastSn <> realLockSn.SnString Then
                    ' WE HAVE TO SWITCH
                    mainServQueue.write(New clsServQueueInfo _
                          (enumServQueueMsg.fromLocks, Nothing, "%L:" & mySyncMem.theLock))

                    lastSn = realLockSn.SnString
                End If

                showEvtMsg("POLL: " & realLockSn.SnString & ":" & realLockSn.VerString)
                theLock = Nothing

                ' A failed or empty database import is only reported. theLock then stays Nothing
                ' and the lock is handled as new.
                Try
                    theLock = clsMemLock.importDatabase(realLockSn.SnString, 1)
                    If theLock Is Nothing Then showErrMsg("Lock (" & realLockSn.SnString & ") not in mem-cache database.")
                Catch ex As Exception
                    showErrMsg("Import failure (" & realLockSn.SnString & "):" & ex.ToString)
                End Try
                Dim pwi As Byte() = clsMemLock.getPassword(realLockSn.SnString),
                mustMakePwRecord As Boolean = pwi Is Nothing

                Dim loginResult As Integer = mySyncMem.doLogin(pwi)
                ' Login happens before the lockout manager is taken. If createNew returns Nothing,
                ' jxErr is thrown and the refusal check below is never reached. The Using block
                ' disposes the manager on every path out of it.
                Using lockoutMgr As clsSnLockoutMgr = clsSnLockoutMgr.createNew(realLockSn.SnString)
                    If lockoutMgr Is Nothing Then Throw New jxErr("Lock SN " & realLockSn.SnString & " already in use")
                    If loginResult < 0 Then
                        mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, Nothing, "%L:" & realLockSn.SnString & ":REFUSED"))
                        Throw New jxRefused("Lock refused connection--code " & loginResult.ToString())
                    End If
                    If theLock Is Nothing Then
                        mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, Nothing, "%L:" & realLockSn.SnString & ":NEW"))
                    End If
                    pwi = mySyncMem.lockPW


                    Try
                        mySyncMem.doGetLockFlashFormat(lockFlashFormat)
                        ' A lock not in the cache gets a new image built from the flash format,
                        ' and forceFull is set. A cached image only has its format and password
                        ' refreshed.
                        If theLock Is Nothing Then
                            theLock = New clsMemLock(lockFlashFormat, realLockSn.AsBytes, mySyncMem.lockPW)

                            forceFull = True
                        Else
                            theLock.setupMemFormat(lockFlashFormat)
                            theLock.lockPW = pwi
                        End If

                        If mustMakePwRecord AndAlso mySyncMem.lockPW IsNot Nothing Then
                            showMsg("Creating password record in database")
                            theLock.savePassword()
                        End If

                        showMsg("Preliminaries accomplished!")

                        theLock.romVersion = realLockSn.VerString


                        Try
                            showMemLockAsCollection("As read from DB", theLock)
                        Catch ex As Exception
                            showMsg("Couldn't show DB copy of lock as collection: " & ex.ToString)
                        End Try

                        showMsg("Trying sync update from PC")
                        ' The image is refreshed from the lock, its logs are imported with
                        ' pingBack as the callback, and the result is cached with
                        ' exportDatabaseFast. All of this happens before the validation below, so
                        ' the cache is written even if validation throws.
                        theLock = mySyncMem.DoSyncUpdatePC(theLock)

                        jcLock.importMemLogs(theLock, pingBackDelegate)
                        theLock.exportDatabaseFast(1)

                        showMsg("Validate fpages")
                        ValidateFPages(theLock)

                        Dim theLockClass As New jcLock
                        showMsg("import from mem")
                        theLockClass.importFromMem(theLock)

                        showMsg("Showing newly-read lock as collection")

                        frmWait.updateMsg("Polling alarm status")
                        ' A fixed status poll. The reply is parsed only when it has at least 17
                        ' bytes, because byte 16 is read directly.
                        Dim poll7D As Byte() = New Byte() {&H0, &H7D, &H0, &H4}
                        mySyncMem.msMainCom.sendPacket(poll7D, 0)
                        Dim result7D As Byte() = mySyncMem.msMainCom.getPacket()
                        If result7D.Length >= 17 Then
                            Try
                                Using jl As jsql = newJSQL(ConnectString2)
                                    Dim ssFlag As New Text.StringBuilder(16)
                                    ' Bit n of the value at offset 6 adds the letter a + n. A
                                    ' value of 5 has bits 0 and 2 set and gives "ac", and because
                                    ' bit 2 (value 4) is also tested for BreakIn, that row stores
                                    ' BreakIn = True.
                                    For n As Integer = 0 To 15
                                        If ((getUI(result7D, 6) >> n) And 1) <> 0 Then
                                            ssFlag.Append(Chr(Asc("a") + n))
                                        End If
                                    Next

                                    jl.startCommand("INSERT INTO LockStatus (LockSN,BreakIn,AjarPeriod,CurrTemp,MinTemp,MaxTemp,BatteryState,MoreData,Flags) VALUES (@@LockSN,@@BreakIn,@@AjarPeriod,@@CurrTemp,@@MinTemp,@@MaxTemp,@@BatteryState,@@MoreData,@@Flags)")
                                    jl.addParam("@@LockSN", realLockSn.SnString)
                                    jl.addParam("@@BreakIn", (getUI(result7D, 6) And 4) <> 0)
                                    jl.addParam("@@AjarPeriod", 0 + getUI(result7D, 14))
                                    jl.addParam("@@CurrTemp", 0 + getUI(result7D, 8))
                                    jl.addParam("@@MinTemp", 0 + getUI(result7D, 10))
                                    jl.addParam("@@MaxTemp", 0 + getUI(result7D, 12))
                                    jl.addParam("@@BatteryState", 0 + result7D(16))
                                    jl.addParam("@@MoreData", "F=" & blobTranslators.hex4(getUI(result7D, 6)) & ";")
                                    jl.addParam("@@Flags", ssFlag.ToString())
                                    jl.doCmd(Nothing)

                                    If frmStart.theFrmStart.theTalsanixOk Then
                                        frmStart.theFrmStart.theTalsanix.updateLock(realLockSn.SnString,
                                                      getUI(result7D, 8), getUI(result7D, 10), getUI(result7D, 12),
                                                      result7D(16), getUI(result7D, 6),
                                                      getUI(result7D, 18), getUI(result7D, 20))

                                    End If

                                End Using
                            Catch ex As Exception
                                showErrMsg("LockStatus update failed:" & ex.ToString())
                            End Try

                            ' The reply buffer is reused as the next request: byte 1 is set to
                            ' &H7D, byte 3 to 8, and 50 is written at offset 4, while the other
                            ' reply bytes stay as they were.
                            result7D(1) = &H7D
                            result7D(3) = 8
                            putUI(result7D, 4, 50)
                            mySyncMem.msMainCom.sendPacket(result7D, 0)
                            result7D = mySyncMem.msMainCom.getPacket()
                            showMsg("Exchanged another 7D packet got:" & hexArr(result7D, 0, result7D.Length))


                            ' Finally we're supposed to send the original 7D packet we started with.
                            mySyncMem.msMainCom.sendPacket(poll7D, 0)
                            result7D = mySyncMem.msMainCom.getPacket()
                            showMsg("Exchanged third 7D packet got:" & hexArr(result7D, 0, result7D.Length))
                        End If

                        Try
                            showMemLockAsCollection("As read from lock", theLock)
                        Catch ex As Exception
                            showMsg("Couldn't show synced copy of lock as collection: " & ex.ToString)
                        End Try

                        ' The update check receives the lock's current contents as a jcLock dump
                        ' string. True leads to a full re-read, a fetch of new contents, a merge
                        ' and a write. False leads only to an optional clock set and a log store.
                        If CheckForUpdate(realLockSn.SnString, theLockClass.dumpString()) Then
                            Dim updStr As String

                            showMsg("CheckForUpdate reported true")
                            ' Mode 1 stays set for the whole update branch, and the outer Finally
                            ' restores reqFastValue. The clock is set when checkTime(3) reports
                            ' True.
                            mySyncMem.doSetFastSlowMode(1, 5000)
                            If mySyncMem.checkTime(3) Then mySyncMem.doSetTime()

                            theLock = mySyncMem.DoSyncUpdatePC(theLock)
                            jcLock.importMemLogs(theLock, pingBackDelegate)
                            theLock.exportDatabaseFast(1)

                            theLockClass = New jcLock
                            theLockClass.importFromMem(theLock)
                            showMemLockAsCollection("As reread from lock", theLock)
                            updStr = GetUpdate(realLockSn.SnString, theLockClass.dumpString())

                            Dim newLock As New jcLock
                            newLock.ImportString(updStr)

                            ' exportToMem combines the current image with the fetched contents,
                            ' and Prep_LanSetupRecords, called with 64, adds records to that
                            ' result before it is shown and written.
                            Dim newLockMem As clsMemLock = jcLock.exportToMem(theLock, newLock)
                            showMsg("About to try to add LAN-setup records")
                            clsSyncMem.Prep_LanSetupRecords(64, newLockMem)

                            showMemLockAsCollection("Before write", newLockMem)

                            ' doSyncUpdateLock receives both the old and new images. Its returned
                            ' image is the one that is cached and reported to the updater as
                            ' completed.
                            Dim newLockMem2 As clsMemLock = mySyncMem.doSyncUpdateLock(theLock, newLockMem)
                            newLockMem2.exportDatabaseFast(1)
                            showMemLockAsCollection("After write", newLockMem2)

                            Dim lockUpd As New jcLock
                            lockUpd.importFromMem(newLockMem2)
                            NotifyOfUpdateComplete(realLockSn.SnString, lockUpd.dumpString())
                        Else
                            ' Without an update, the clock is set only when checkTime(90) reports
                            ' True, with the set bracketed by mode 1 and mode 0.
                            If mySyncMem.checkTime(90) Then
                                mySyncMem.doSetFastSlowMode(1, 5000)
                                mySyncMem.doSetTime()
                                mySyncMem.doSetFastSlowMode(0, 5000)
                            End If
                            jcLock.importMemLogs(theLock, pingBackDelegate)
                            theLock.exportDatabaseFast(1)
                        End If

                    Catch ex As ApplicationException
                        ' The exception is logged and a %E: message tagged with lastSn is queued.
                        ' Execution then continues, so doSync still returns True.
                        showErrMsg("(ERR: " & ex.GetType.ToString() & "/" & ex.ToString() & ")")
                        mainServQueue.write(New clsServQueueInfo(enumServQueueMsg.fromLocks, lastSn, "%E:"))
                    Finally
                        Try
                            ' Runs on every exit path: doStartSync is called again and the mode is
                            ' set back to reqFastValue, and any jxErr here is ignored.
                            mySyncMem.doStartSync()
                            mySyncMem.doSetFastSlowMode(mySyncMem.reqFastValue, 1000)
                        Catch ex As jxErr
                        End Try
                        ShowStatMsg("")
                    End Try
                End Using
                PacketLog_ShowString("NEW SYNC DONE")

                syncOk = True
            Finally
                ' And, send this even if 
                ' my silly looking above code sends something which kills the thread I can't find.
                Try
                    showEvtMsg("SYNC DONE")
                    mySyncMem.msMainCom.packetLogQueue.write(New clsComm.packetLogItem("SYNC DONE"))
                Catch ex As Exception

                End Try
                ShowPendingCommand(Nothing)
            End Try

            Return syncOk
        End Function

        ''' <summary>
        ''' Entry point used by doClassicSync. A new manager is built for each call, so all fields
        ''' start fresh, and NextCallIn is passed through ByRef.
        ''' </summary>
        Public Shared Function doSync(ByVal lockHandler As clsLockProc, ByVal forceFull As Boolean, ByRef NextCallIn As Integer) As Boolean
            Dim service As New classicLockNewSyncManager(lockHandler)

            Return service.doSync(forceFull, NextCallIn)
        End Function
    End Class
End Module
