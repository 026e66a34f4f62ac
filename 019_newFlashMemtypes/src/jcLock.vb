' Converts a lock's configuration between a logical tree (jcLock, built on jCol) and the paged
' flash image held by clsMemLock, and moves lock records and event logs between that image and SQL
' tables. importFromMem and exportToMem pick one of two page layouts from structInfo(0), either 1
' or 3. Each import reads user records, per-user stat areas and the parameter pages into named
' entries. Each export clones the old image, assigns user slots, places shared reminder text
' through lpaiSearchInfo, rewrites user pages only where their bytes differ, fills the parameter
' pages and finally blanks message pages that nothing references. Credentials and PINs travel as
' z-prefixed hex text that does not depend on the lock's password, and are re-encrypted with that
' password on the way into memory, while importMemLogs decodes log pages into lsLog rows and
' resumes after the last event ID stored in lsLockLogInfo.
Imports ZenteBex
Imports System.Text
Imports System.Security.Cryptography

''' <summary>
''' Holds one lock's logical configuration as a jCol tree: users, settings and statistics live in
''' child entries, while the serial number is kept in a separate field that the imports fill and
''' clone copies.
''' </summary>
Class jcLock
    Inherits jCol
    ''' <summary>
    ''' Hex text of the first eight bytes of the memory image's serial, set by both import routines;
    ''' importMemLogs keys its tables on the same form.
    ''' </summary>
    Public lockSN As String
    ''' <summary>
    ''' One decoded event from a log page. evtActor and evtTarget hold credential text in the z form
    ''' that CredToString produces, and an empty evtActor is filled from the previous event while
    ''' posting.
    ''' </summary>
    Private Class oneLogEntry
        Implements System.IComparable
        Public evtID As Double
        Public evtWhen As DateTime
        Public evtWhat As String
        Public evtActor As String
        Public evtTarget As String
        Public evtMore As String

        ''' <summary>
        ''' Orders entries by evtID ascending for allLogs.Sort: it returns -1 when the other entry's
        ''' ID is larger and 1 in every other case.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' Return > 0 if sorting higher, < 0 if lower
            If CType(obj, oneLogEntry).evtID > Me.evtID Then Return -1
            Return 1
        End Function
    End Class

    ''' <summary>
    ''' Bit order of the permission masks. The name at index k controls bit 1&lt;&lt;k, so
    ''' OpenInAlarm is bit 0 (1) and SetUserOpenTime is bit 9 (0x200). permissionsVal and
    ''' makePermissions walk this list in the same order, so reordering it changes the meaning of
    ''' stored masks.
    ''' </summary>
    Private Shared PermissionNames() As String = {"OpenInAlarm", "Mute", "SetLimits", "SetVol", "SetAlarmOnOff", "ResetMinMax", "SelectFC", "Choice7", "ExtendOpenTime", "SetUserOpenTime"}

    ''' <summary>
    ''' Maps the reader-type byte of the lockparam page to the short key used under CardAccessType.
    ''' Codes 2 and 8 both give MAG, so the key alone cannot tell them apart; any code not listed
    ''' comes back as X followed by hex2 of the value.
    ''' </summary>
    Public Shared Function readerType(n As Integer) As String
        Select Case n
            Case 0
                Return "UNK"
            Case &H2
                Return "MAG"
            Case &H4
                Return "PRX"
            Case &H6
                Return "BAR"
            Case &H8
                ' Phase II rev magstripe
                Return "MAG"
            Case &HA
                ' New style
                Return "NIL"
        End Select
        Return "X" + hex2(n)
    End Function

    ''' <summary>
    ''' Text paired with readerType; both imports store it under the key readerType returns, so a
    ''' new code needs a case in both functions.
    ''' </summary>
    Public Shared Function readerDescription(n As Integer) As String
        Select Case n
            Case 0
                Return "Unknown"
            Case &H2
                Return "Old magstripe"
            Case &H4
                Return "Prox reader"
            Case &H6
                Return "Barcode reader"
            Case &H8
                ' Phase II rev magstripe
                Return "New magstripe"
            Case &HA
                ' New style
                Return "No reader"
        End Select
        Return "Unknown type " + hex2(n)
    End Function

    ''' <summary>
    ''' Builds a mask by running an all-FF block through three skipjack_encrypt passes with lockPW
    ''' at key offsets 0, 3 and 6. It runs a clone of cred through the same three passes and then
    ''' XORs indexes 0 to 7 with the mask. The clone leaves the caller's array untouched and keeps
    ''' its length, so a nine-byte PIN array stays nine bytes.
    ''' </summary>
    Public Shared Function encryptedCredential(lockPW() As Byte, cred() As Byte) As Byte()
        Dim loci() As Byte = {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}
        Dim tmp(7) As Byte
        tmp = CType(cred.Clone, Byte())
        skipjack_encrypt(loci, 0, lockPW, 0)
        skipjack_encrypt(loci, 0, lockPW, 3)
        skipjack_encrypt(loci, 0, lockPW, 6)
        skipjack_encrypt(tmp, 0, lockPW, 0)
        skipjack_encrypt(tmp, 0, lockPW, 3)
        skipjack_encrypt(tmp, 0, lockPW, 6)
        For i As Integer = 0 To 7
            tmp(i) = tmp(i) Xor loci(i)
        Next i
        Return tmp
    End Function

    ''' <summary>
    ''' Inverse of encryptedCredential. The same mask is derived and XORed off first, then the three
    ''' passes are undone in reverse key-offset order 6, 3, 0. This must mirror encryptedCredential
    ''' exactly, or decryption no longer returns the original bytes.
    ''' </summary>
    Public Shared Function decryptedCredential(lockPW() As Byte, cred() As Byte) As Byte()
        Dim loci() As Byte = {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}
        Dim tmp(7) As Byte
        tmp = CType(cred.Clone, Byte())
        skipjack_encrypt(loci, 0, lockPW, 0)
        skipjack_encrypt(loci, 0, lockPW, 3)
        skipjack_encrypt(loci, 0, lockPW, 6)
        For i As Integer = 0 To 7
            tmp(i) = tmp(i) Xor loci(i)
        Next i
        skipjack_decrypt(tmp, 0, lockPW, 6)
        skipjack_decrypt(tmp, 0, lockPW, 3)
        skipjack_decrypt(tmp, 0, lockPW, 0)
        Return tmp
    End Function

    ''' <summary>
    ''' Turns credential text into lock-encrypted bytes. Only a z prefix is handled: the rest is
    ''' hex, where 17 characters give 8 bytes and 19 give 9. Those bytes are decrypted with the
    ''' fixed hex key and then encrypted under lockPW. Null, any other length, or any other first
    ''' character returns Nothing.
    ''' </summary>
    Public Shared Function stringToCred(st As String, lockPW() As Byte) As Byte()
        Dim tmp() As Byte = Nothing

        If (st Is Nothing) OrElse (st.Length <> 17 And st.Length <> 19) Then Return Nothing

        If (st(0) = "z"c) Then
            tmp = HexToArr(st.Substring(1))
            skipjack_decrypt(tmp, 0, HexToArr("4265726E616465747465"), 0)
            tmp = encryptedCredential(lockPW, tmp)
        End If
        Return tmp
    End Function

    ''' <summary>
    ''' Inverse of stringToCred: strips the lock encryption with lockPW, encrypts with the same
    ''' fixed key, and returns z plus hex of the first eight bytes. Because the lock password is
    ''' removed, the same card bytes give the same text on locks with different passwords, so user
    ''' entries keyed by this text match across locks.
    ''' </summary>
    Public Shared Function CredToString(cred() As Byte, lockPW() As Byte) As String
        Dim hold() As Byte = Nothing
        hold = decryptedCredential(lockPW, cred)
        skipjack_encrypt(hold, 0, HexToArr("4265726E616465747465"), 0)
        Return "z" + hexArr(hold, 0, 8)
    End Function

    ''' <summary>
    ''' Deep copy that both exports work on, so slot renumbering and the DEFAULT rebuild do not
    ''' touch the caller's tree. Children with myType 1 are copied through their own clone, and
    ''' every other child is re-added by name, value and type. lockSN is copied separately because
    ''' it is not a child entry.
    ''' </summary>
    Public Function clone() As jcLock
        checkClean()
        Dim NewList As New jcLock
        NewList.myName = myName
        NewList.lockSN = lockSN
        For Each kv As KeyValuePair(Of String, jCol) In children
            Dim st As jCol = kv.Value
            If st.myType = 1 Then
                NewList.addListNC(st.myName, st.clone)
            Else
                NewList.addItem(st.myName, st.myValue, st.myType)
            End If
        Next kv
        Return NewList
    End Function

    ''' <summary>
    ''' Return the number of users in a jCol (as exported from getLockExportWithChangeSeed) If >=-1, it's OK. If <-1, there was an error
    ''' </summary>
    Public Shared Function inferUserCount(colString As String) As Integer
        ' Returns the Users count when the text parses and has a Users list, -2 when it parses but
        ' has none, and -1 when ImportString or the count throws.
        Try
            ' Create a jCol, load it with our backup data, and make sure that it seems OK
            Dim tCol As New jCol
            tCol.ImportString(colString)
            If tCol.Contains("Users") Then
                Return tCol.qi("Users").Count
            Else
                Return -2
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Builds a compact summary of a serialized lock for the debug table. There is one entry per
    ''' user whose name is at least 17 characters, the length of z plus 16 hex digits, valued
    ''' NameText:AccessLevel@Slot, with Anon and -1 filling gaps. Shorter names such as DEFAULT are
    ''' dropped, and a Debug list is carried over when present.
    ''' </summary>
    Public Shared Function getShrunkDb(theDb As String) As jCol
        Dim intDB As New jCol
        Dim backDB As New jCol
        intDB.ImportString(theDb)
        For Each usr As jCol In intDB.qi("Users")
            Dim tName As String = usr.name
            If tName.Length >= 17 Then
                ' Example: a user with NameText User 4, AccessLevel 9 and Slot 4 becomes User
                ' 4:9@4, and a user with none of the three becomes Anon:-1@-1.
                backDB.qi(tName).st = usr.qi("NameText")("Anon") & ":" & usr.qi("AccessLevel").i(-1) & "@" & usr.qi("Slot").i(-1)
            End If
        Next
        ' If there are any debug records, let's add them
        If intDB.Contains("Debug") Then backDB.addList("Debug", intDB.qi("Debug"))
        Return backDB
    End Function

    ''' <summary>
    ''' Writes one row to lsLocksDebug holding the shrunken forms of LockIs and LockWas plus the
    ''' record's times; the LockIs and LockWas columns receive getShrunkDb dumps, not the full text.
    ''' Any exception is reported through showErrMsg and swallowed, so callers cannot tell whether
    ''' the row was written.
    ''' </summary>
    Public Shared Sub copyLockRecToLogDatabase(logType As Char, recType As Integer, lockSn As String, dbRec As LockDbRecord)
        Try
            Using SQ As jsql = newJSQL(ConnectString2)
                Dim intDb As New jCol, backDb As New jCol

                intDb = getShrunkDb(dbRec.LockIs)
                backDb = getShrunkDb(dbRec.LockWas)

                SQ.startCommand("")
                SQ.append("INSERT INTO lsLocksDebug (")
                SQ.append("DebugRecordType,DebugRecordTime,IsUserCount,WasUserCount,recordType,LockSN,PollTime,LockIs,IsTime,LockWas,WasTime,UpdateTime")
                ' The first six values use named @@ parameters. The remaining six are appended
                ' with insertParam in the column-list order, so PollTime, LockIs, IsTime, LockWas,
                ' WasTime and UpdateTime must stay in this sequence.
                SQ.append(") VALUES (@@debugRecType,@@debugRecTime,@@isCount,@@wasCount,@@recType,@@LockSN")

                SQ.append(SQ.insertParam(dbRec.PollTime))
                SQ.append(SQ.insertParam(intDb.dumpString))
                SQ.append(SQ.insertParam(dbRec.IsTime))
                SQ.append(SQ.insertParam(backDb.dumpString))
                SQ.append(SQ.insertParam(dbRec.WasTime))
                SQ.append(SQ.insertParam(dbRec.UpdateTime))
                SQ.append(");")

                SQ.addParam("@@debugRecType", logType)
                SQ.addParam("@@debugRecTime", dbNow())
                SQ.addParam("@@isCount", intDb.Count)
                SQ.addParam("@@wasCount", backDb.Count)

                SQ.addParam("@@recType", recType)
                SQ.addParam("@@LockSN", lockSn)
                SQ.doCmd()
            End Using
            showMsg("***" & lockSn & ": Copy lock to lockLog (" & recType.ToString & "/" & logType.ToString)
        Catch ex As Exception
            showErrMsg("Copy lock to lockLog exception: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the lsLocks row for this serial and recordType into dbRec; LockDbRecord is a
    ''' structure, so the ByRef parameter is what lets the caller see the values. When no row
    ''' exists, the record is replaced by a fresh one with a fixed early date in all four time
    ''' fields and empty LockIs and LockWas. handlePreWriteCheck reads that as previous status
    ''' unknown.
    ''' </summary>
    Public Shared Sub getLockRecFromDatabase(recType As Integer, lockSN As String, ByRef dbRec As LockDbRecord)
        ' Retreive a lock record from the database
        frmWait.updateMsg("Import logical from database vx", 0, 0)
        ' Set before the query so the serial is present on the found path, which fills only the
        ' six selected columns.
        dbRec.LockSN = lockSN

        Using SQ As jsql = newJSQL(ConnectString2)
            SQ.startCommand("SELECT PollTime,LockIs,IsTime,LockWas,WasTime,UpdateTime FROM lsLocks WHERE lockSN=@@LockSN AND recordType=@@recType;")
            SQ.addParam("@@lockSN", lockSN)
            SQ.addParam("@@recType", recType)
            Dim DR As IDataReader = SQ.doReader()
            ' Only the first matching row is read; the column order in the SELECT fixes DR indexes
            ' 0 to 5.
            If (DR.Read) Then
                dbRec.PollTime = DR(0)
                dbRec.LockIs = DR(1)
                dbRec.IsTime = DR(2)
                dbRec.LockWas = DR(3)
                dbRec.WasTime = DR(4)
                dbRec.UpdateTime = DR(5)
            Else
                dbRec = New LockDbRecord
                dbRec.LockSN = lockSN
                dbRec.WasTime = #1/1/1900#
                dbRec.IsTime = #1/1/1900#
                dbRec.PollTime = #1/1/1900#
                dbRec.UpdateTime = #1/1/1900#
                ' Clear out lockIs and lockWas as well
                dbRec.LockIs = ""
                dbRec.LockWas = ""
            End If
            DR = Nothing
        End Using

    End Sub

    ''' <summary>
    ''' Decodes every log page of a memory image into events and appends the new ones to lsLog. For
    ''' each lock, lsLockLogInfo keeps the change seed, a count of seed changes, the ID base and the
    ''' last posted ID. The routine loads or creates that row, deletes lsLog rows beyond the last
    ''' posted ID, decodes and sorts the events, posts only IDs above the last one, and saves the
    ''' new state. pingProc runs no sooner than one second after its previous call.
    ''' </summary>
    Public Shared Sub importMemLogs(memLock As clsMemLock, pingProc As MethodInvoker)
        ' Log tables key a lock by hex of the first eight serial bytes, the same form the imports
        ' store in lockSN.
        Dim hash As String = hexArr(memLock.lockSN, 0, 8)
        Dim tEntry As oneLogEntry
        Dim allLogs As New List(Of oneLogEntry)
        Dim cnt As Integer
        Dim cur As Integer
        Dim baseID As Double
        Dim lastID As Double
        Dim logPtr As UInteger
        Dim newLogInfo As Boolean = False
        ' Sometimes the process gets frozen after processing a block of data. This is to prevent that from exploding
        Dim cmdCount As Integer = 0
        ' Posting batches its statements. cmdCount is checked before it is incremented, so a batch
        ' is flushed just before a 32nd insert would be appended and each doCmd carries up to 31
        ' inserts.
        Const maxCmdCount As Integer = 30
        ' Keep track of what credential info we have so far
        Dim credDic As New Dictionary(Of String, String)

        Using SQ2 As jsql = newJSQL(ConnectString2)


            frmWait.updateMsg("Mem->Logs")
            ' changeSeed is compared with the image's seed; ChangeSeedCount, baseLogId and
            ' lastLogId carry over between imports.
            SQ2.startCommand("SELECT changeSeed,ChangeSeedCount,baseLogId,lastLogId from lsLockLogInfo where LockSN=@@lockSN;")
            SQ2.addParam("@@lockSn", hash)
            Using DR2 As IDataReader = SQ2.doReader()

                If (DR2.Read) Then
                    cnt = DR2(0)
                    cur = DR2(1)
                    baseID = DR2(2)
                    lastID = DR2(3)
                    ' Does it seem like same as block?
                    If (cnt <> memLock.changeSeed) Then
                        ' A new seed means the lock's log numbering restarted. The seed count goes
                        ' up and baseID moves to lastID + 1, so IDs computed for the new log start
                        ' above every stored ID. Example: lastID 5000 gives baseID 5001, and an
                        ' event whose page-derived part is 10 gets ID 5011.
                        showEvtMsg("LOCK SEED CHANGED: " & hash & ":" & cnt.ToString & "/" & memLock.changeSeed.ToString)
                        cnt = memLock.changeSeed
                        cur = cur + 1
                        baseID = lastID + 1
                    End If
                Else
                    ' First import for this lock: all counters start at zero, and a row is
                    ' inserted below with lastLogId -1. lastID stays 0 in memory, so the later
                    ' filter posts only IDs above 0.
                    showEvtMsg("LOCK NOT IN LOG DB: " & hash)
                    newLogInfo = True
                    cnt = memLock.changeSeed
                    cur = 0
                    baseID = 0
                    lastID = 0
                End If
            End Using
            If newLogInfo Then
                showEvtMsg("CREATING LOCK IN LOG DB: " & hash)
                SQ2.startCommand("INSERT INTO lsLockLogInfo (lockSN,changeSeed,ChangeSeedCount,baseLogId,lastLogId) VALUES (")
                SQ2.append("@@lockSN,@@changeSeed,@@ChangeSeedCount,@@baseLogID,@@lastLogID)")
                SQ2.addParam("@@lockSN", hash)
                SQ2.addParam("@@changeSeed", cnt)
                SQ2.addParam("@@changeSeedCount", cur)
                SQ2.addParam("@@baseLogID", baseID)
                SQ2.addParam("@@lastLogID", -1)
                SQ2.doCmd()
            End If

            ' Any rows above the stored last ID are removed, so events re-posted from memory do
            ' not appear twice.
            SQ2.startCommand("DELETE FROM lsLog where (LockSN=@@lockSN) and (eventID>@@lastID);")
            SQ2.addParam("@@lockSN", hash)
            SQ2.addParam("@@lastID", lastID)
            SQ2.doCmd()

            ' Now retreive all the valid entries and post them
            Dim offset As Double
            ' Estimates the first page worth decoding by inverting the ID formula below, roughly
            ' ID = dataSize × pageIndex / 2 + baseID, and backing off five pages. Example:
            ' dataSize 512 and lastID - baseID = 2560 give 2560 / 512 × 2 - 5 = 5, so pages
            ' stamped with index 5 or more are decoded. Older entries that slip through are
            ' dropped by the ID filter during posting.
            offset = (lastID - baseID) / memLock.dataSize * 2 - 5
            If offset < 0 Then
                logPtr = 0
            Else
                logPtr = CUInt(offset)
            End If

            With memLock
                Dim myMsg As New StringBuilder("Log page start indices:")
                ' Walks every page in the log zone in physical order. Only pages of block type
                ' 0x40 hold events, and their first four bytes carry the page's running index,
                ' which is compared with logPtr.
                For i As Integer = .lZoneStart To .lzoneEnd - 1
                    frmWait.updateMsg(i - .lZoneStart, .lzoneEnd - .lZoneStart)
                    With memLock.pages(i)
                        If .blockType = &H40 Then
                            myMsg.Append(" " + getUL(memLock.pages(i).dat, 0).ToString)
                            If (getUL(memLock.pages(i).dat, 0) >= logPtr) Then
                                Dim theEnd As Integer
                                Dim dataPtr As Integer
                                Dim eventType As Integer
                                ' The event time accumulates within one page and restarts at 0 on
                                ' each page, so relative deltas are added to 0 until an absolute
                                ' time is read.
                                Dim val As UInteger = 0 ' Base time=0

                                theEnd = 4 ' Skip over page. If no events, go to next page

                                ' Each record is a length byte counting the whole record, an
                                ' event-type byte, time bytes, an optional credential and extra
                                ' bytes. A zero length byte or reaching iparam ends the page.
                                ' theEnd moves to the next record before the fields are read, so
                                ' evtID is based on the record's end offset.
                                Do While theEnd < .iparam
                                    If .dat(theEnd) = 0 Then Exit Do
                                    dataPtr = theEnd + 1
                                    theEnd = theEnd + .dat(theEnd)
                                    eventType = .dat(dataPtr)
                                    dataPtr = dataPtr + 1
                                    tEntry = New oneLogEntry
                                    ' Example: dataSize 512, page index 3 and a record ending at
                                    ' offset 20 give Int((512 × 3 + 20) / 2) = 778, plus baseID.
                                    ' IDs grow along a page and across pages with the index, which
                                    ' the sort and the lastID filter rely on.
                                    tEntry.evtID = Int((memLock.dataSize * CDbl(getUL(memLock.pages(i).dat, 0)) + theEnd) / 2) + baseID

                                    ' Bits 0x60 of the event type select the time encoding. 0x00
                                    ' adds a one-byte delta, 0x20 adds a two-byte little-endian
                                    ' delta, 0x60 replaces the time with a four-byte value, and
                                    ' 0x40 has no time bytes and reuses the previous time.
                                    ' Example: an absolute 1000 followed by a 0x00 event with byte
                                    ' 5 gives 1005.
                                    Select Case eventType And &H60
                                        Case &H0
                                            val = val + .dat(dataPtr)
                                            dataPtr = dataPtr + 1
                                        Case &H20
                                            val = val + .dat(dataPtr) + &H100 * .dat(dataPtr + 1)
                                            dataPtr = dataPtr + 2
                                        Case &H60
                                            val = getUL(.dat, dataPtr)
                                            dataPtr = dataPtr + 4
                                        Case &H40
                                    End Select

                                    ' val counts seconds after a fixed base date.
                                    tEntry.evtWhen = DateAdd(DateInterval.Second, val, #1/1/2000#)

                                    ' The time-encoding bits are cleared before the code is
                                    ' formatted, so event type 0xA5 becomes SV85 and bit 0x80 plus
                                    ' the low five bits survive.
                                    tEntry.evtWhat = "SV" & hex2(eventType And (Not &H60))

                                    tEntry.evtActor = "" ' Assume "same as above"
                                    tEntry.evtTarget = ""
                                    ' If a credential is being defined here, process it
                                    If (eventType And &H80) > 0 Then
                                        ' A credential follows
                                        Dim credString As String = hexArr(.dat, dataPtr, 8)
                                        ' Bit 0x80 in the event type means eight bytes of
                                        ' lock-encrypted credential follow. credDic maps hex of
                                        ' the raw bytes to the converted z text, so each distinct
                                        ' credential is decrypted only once per import.
                                        Dim realCredString As String = ""
                                        If Not (credDic.TryGetValue(credString, realCredString)) Then
                                            Dim hex(7) As Byte
                                            Array.Copy(.dat, dataPtr, hex, 0, 8)
                                            realCredString = CredToString(hex, memLock.lockPW)
                                            credDic.Add(credString, realCredString)
                                        End If
                                        ' Masking with 0x9F drops the time bits, and a result of
                                        ' 0x9E marks the credential as the target; anything else
                                        ' makes it the actor. Example: 0xBE gives 0x9E, a target,
                                        ' while 0xA5 gives 0x85, an actor.
                                        If (eventType And &H9F) = &H9E Then
                                            ' It's a target
                                            tEntry.evtTarget = realCredString
                                        Else
                                            ' It's an actor
                                            tEntry.evtActor = realCredString
                                        End If
                                        dataPtr = dataPtr + 8
                                    End If
                                    tEntry.evtMore = ""
                                    ' Whatever lies between the parsed fields and the record end
                                    ' is kept as hex in evtMore.
                                    If (dataPtr < theEnd) Then
                                        tEntry.evtMore = hexArr(.dat, dataPtr, theEnd - dataPtr)
                                    End If
                                    allLogs.Add(tEntry)
                                Loop
                            End If
                        End If
                    End With
                Next
                showMsg(myMsg.ToString)
                frmWait.updateMsg("Mem->Logs: Sort")
                ' Pages are visited in zone order, not by their stored index. Events are therefore
                ' sorted by evtID before the actor carry-forward and the lastID filter, both of
                ' which assume ascending order.
                allLogs.Sort()
            End With

            ' copy xl data from the temp file to the table. Hope the SN is already in there!
            Dim startTime As Date = AdjDateTime.AdjNow
            Dim pingTime As Date = AdjDateTime.AdjNow
            Dim lastActor As String = ""
            Dim recNum As Integer = 0
            Dim recCount As Integer

            cmdCount = 0
            recCount = allLogs.Count
            ' Two posting paths share the same per-event logic. Without sqlCon, insert statements
            ' are built and run through jsql; with sqlCon, rows go into a DataTable and are sent
            ' with SqlBulkCopy.
            If SQ2.sqlCon Is Nothing Then
                frmWait.updateMsg("Mem->Logs: Postprocess")
                ' Do individual command set
                For Each tEntry In allLogs
                    recNum += 1
                    ' Progress is reported every 256 events, and at those points pingProc runs
                    ' only when more than a second has passed since its last run.
                    If (recNum And &HFF) = 0 Then
                        frmWait.updateMsg(recNum, recCount)
                        If (AdjDateTime.AdjNow - pingTime).TotalSeconds > 1 Then
                            pingTime = AdjDateTime.AdjNow
                            pingProc()
                        End If
                    End If
                    ' An event without a credential inherits the most recent actor. This runs for
                    ' every sorted event, including ones at or below lastID that are not posted,
                    ' so the first posted event can inherit an actor from an older one.
                    If tEntry.evtActor = "" Then
                        tEntry.evtActor = lastActor
                    Else
                        lastActor = tEntry.evtActor
                    End If

                    ' Only IDs above the last posted one are written, and lastID advances with
                    ' each. Repeated IDs are therefore written once, and the final lastID is
                    ' stored back in lsLockLogInfo.
                    If (tEntry.evtID > lastID) Then
                        lastID = tEntry.evtID
                        If cmdCount > maxCmdCount Then
                            SQ2.doCmd()
                            cmdCount = 0
                        End If
                        ' Each batch begins with a new command, and the two values shared by every
                        ' insert in it are added once as parameters.
                        If cmdCount = 0 Then
                            SQ2.startCommand("")
                            SQ2.addParam("@@lockSN", hash)
                            SQ2.addParam("@@changeseed", memLock.changeSeed)
                        End If
                        cmdCount = cmdCount + 1
                        SQ2.append("INSERT INTO lsLog (")
                        SQ2.append("lockSN,changeSeed,eventID,eventWhen,eventWhat,eventActor,eventTarget,eventMore")
                        SQ2.append(") values (")
                        SQ2.append("@@lockSN,@@changeSeed")
                        SQ2.append(SQ2.insertParam(tEntry.evtID))
                        SQ2.append(SQ2.insertParam(tEntry.evtWhen))
                        SQ2.append(SQ2.insertParam(tEntry.evtWhat))
                        SQ2.append(SQ2.insertParam(tEntry.evtActor))
                        SQ2.append(SQ2.insertParam(tEntry.evtTarget))
                        SQ2.append(SQ2.insertParam(tEntry.evtMore))
                        SQ2.append(");")
                        ' When nowFunction is NOW each insert runs at once and the batch count
                        ' resets, so batching applies only otherwise.
                        If nowFunction = "NOW" Then
                            SQ2.doCmd()
                            cmdCount = 0
                        End If
                    End If
                Next tEntry
                ' Sends the last partial batch.
                If cmdCount > 0 Then
                    SQ2.doCmd()
                    cmdCount = 0
                End If
            Else
                ' Do turbo command set
                frmWait.updateMsg("Mem->Logs: Turboprocess")
                ' The column order must match lsLog, because SqlBulkCopy without column mappings
                ' maps source columns to the table by position.
                Using logTable As New DataTable()
                    logTable.Columns.Add("logSN", "STRING".GetType)
                    logTable.Columns.Add("changeSeed", (1).GetType)
                    logTable.Columns.Add("eventID", (1.4).GetType)
                    logTable.Columns.Add("when", (#1/1/2000#).GetType)
                    logTable.Columns.Add("what", "STRING".GetType)
                    logTable.Columns.Add("actor", "STRING".GetType)
                    logTable.Columns.Add("target", "STRING".GetType)
                    logTable.Columns.Add("more", "STRING".GetType)

                    For Each tEntry In allLogs
                        recNum += 1
                        If (recNum And &HFF) = 0 Then
                            frmWait.updateMsg(recNum, recCount)
                            If (AdjDateTime.AdjNow - pingTime).TotalSeconds > 1 Then
                                pingTime = AdjDateTime.AdjNow
                                pingProc()
                            End If
                        End If
                        If tEntry.evtActor = "" Then
                            tEntry.evtActor = lastActor
                        Else
                            lastActor = tEntry.evtActor
                        End If

                        If (tEntry.evtID > lastID) Then
                            lastID = tEntry.evtID
                            ' Same ID filter and actor carry-forward as the statement path, so
                            ' both paths post identical rows.
                            logTable.Rows.Add(hash, memLock.changeSeed, tEntry.evtID, tEntry.evtWhen, tEntry.evtWhat, tEntry.evtActor, tEntry.evtTarget, tEntry.evtMore)
                        End If
                    Next
                    frmWait.updateMsg("Mem->Logs: DO IT!")
                    Using s As New SqlClient.SqlBulkCopy(SQ2.sqlCon)
                        s.DestinationTableName = "lsLog"
                        Using r As IDataReader = logTable.CreateDataReader()
                            s.WriteToServer(r)
                        End Using
                    End Using
                End Using
            End If

            If recCount > 1000 Then showMsg("Time for " & recCount.ToString & " records=" & (AdjDateTime.AdjNow - startTime).TotalSeconds.ToString & " seconds")
            ' Saves the seed, seed count, base and last posted ID so the next import resumes after
            ' this one; for a new lock the row was inserted above.
            SQ2.startCommand("UPDATE lsLockLogInfo SET ")
            SQ2.append("changeSeed=@@changeSeed,")
            SQ2.append("changeSeedCount=@@changeSeedCount,")
            SQ2.append("baseLogID=@@baseLogID,")
            SQ2.append("lastLogID=@@lastLogID WHERE LockSN=@@LockSN;")
            SQ2.addParam("@@changeSeed", cnt)
            SQ2.addParam("@@changeSeedCount", cur)
            SQ2.addParam("@@baseLogID", baseID)
            SQ2.addParam("@@lastLogID", lastID)
            SQ2.addParam("@@lockSN", hash)
            SQ2.doCmd()
        End Using
    End Sub

    ''' <summary>
    ''' Compare theCol vs. theString. Return True if there's no problem. Throw a jxErr if there is, in which case theString gets put in the error log.
    ''' </summary>
    Public Shared Function validateCollectionAgainstString(theCol As jCol, theString As String, msg As String) As Boolean
        ' Parses theString and diffs it against theCol in both directions to depth 3, and a
        ' non-Nothing result either way raises jxErr. The Catch logs and rethrows, so the function
        ' returns True or throws and never returns False.
        frmWait.updateMsg("Comparing " & msg, 0, 0)
        Try
            Dim tempCol As New jCol
            Dim jdd As New jCol
            Dim jdd2 As New jCol
            tempCol.ImportString(theString)
            jdd = jCol.jcDiff(theCol, tempCol, 3)
            jdd2 = jCol.jcDiff(tempCol, theCol, 3)
            If (Not (jdd Is Nothing)) OrElse (Not (jdd2 Is Nothing)) Then
                Throw New jxErr("Comparison failure on " & msg)
            End If
            showMsg("Checked " & msg & "(count=" & tempCol.qi("Users").Count & ")")
        Catch ex As Exception
            frmWait.updateMsg("Failure comparing " & msg, 0, 0)
            showErrMsg("Failure in LockIs validation (" & msg & "):" & ex.ToString)
            Throw
        End Try
        frmWait.updateMsg("Compared " & msg, 0, 0)
        Return True
    End Function


    ''' <summary>
    ''' Writes dbRec as a staging row with recordType 126, then promotes it to recType. Leftover 126
    ''' and 124 rows are deleted first, so the swap below touches only this write's rows. A Nothing
    ''' LockWas is turned into an empty string, and because dbRec is ByRef the caller sees that
    ''' change.
    ''' </summary>
    Public Shared Sub writeLockRecToDatabase(recType As Integer, LockSN As String, ByRef dbRec As LockDbRecord)
        ' Write a lock record into the database
        frmWait.updateMsg("Export logical to database vx", 0, 0)
        Using SQ As jsql = newJSQL(ConnectString2)
            ' Clear out any old pending junk.
            SQ.startCommand("DELETE FROM lsLocks WHERE lockSN = @@LockSN AND (recordType=126 or recordType=124);")
            SQ.addParam("@@LockSN", LockSN)
            SQ.doCmd()

            SQ.startCommand("")
            frmWait.updateMsg("Export logical to database vx2", 0, 0)
            SQ.append("INSERT INTO lsLocks (")
            SQ.append("recordType,LockSN,PollTime,LockIs,IsTime,LockWas,WasTime,UpdateTime")
            SQ.append(") VALUES (126,@@LockSN")
            SQ.append(SQ.insertParam(dbRec.PollTime))
            SQ.append(SQ.insertParam(dbRec.LockIs))
            SQ.append(SQ.insertParam(dbRec.IsTime))
            If (dbRec.LockWas Is Nothing) Then dbRec.LockWas = ""
            SQ.append(SQ.insertParam(dbRec.LockWas))
            SQ.append(SQ.insertParam(dbRec.WasTime))
            SQ.append(SQ.insertParam(dbRec.UpdateTime))
            SQ.append(");")
            SQ.addParam("@@LockSN", LockSN)
            SQ.doCmd()
            ' NOW that we've written the data to the database, do the right thing
            frmWait.updateMsg("Export logical to database vx3", 0, 0)
            ' With nowFunction NOW the swap takes two statements: the current recType row becomes
            ' 124, then the 126 row becomes recType.
            If nowFunction = "NOW" Then
                ' Just set the reccord type to 124 'cuz that's where it counts. They should both be the same anyway.
                SQ.startCommand("UPDATE lsLocks SET recordType=124 WHERE lockSN = @@LockSN AND recordType=@@RecType; ")
                SQ.addParam("@@LockSN", LockSN)
                SQ.addParam("@@RecType", recType)
                SQ.doCmd()

                SQ.startCommand("UPDATE lsLocks SET recordType=@@RecType WHERE lockSN = @@LockSN AND recordType=126; ")
                SQ.addParam("@@LockSN", LockSN)
                SQ.addParam("@@RecType", recType)
                SQ.doCmd()
            Else
                ' Just make the 126 record active!
                SQ.startCommand("UPDATE lsLocks SET recordType=126-recordType+@@RecType WHERE lockSN = @@LockSN AND (recordType=@@RecType or recordType=126);")
                SQ.addParam("@@LockSN", LockSN)
                SQ.addParam("@@RecType", recType)
                SQ.doCmd()
            End If
        End Using
        frmWait.updateMsg("Export logical to database vx done", 0, 0)
    End Sub


    ''' <summary>
    ''' Reverses the code built in handlePreWriteCheck. A 16-character text starting with ! holds 11
    ''' Base64 characters of serial, made into 8 bytes once an = restores the padding, then 4
    ''' characters of a three-byte minute count. Any other input is returned unchanged.
    ''' </summary>
    Public Shared Function decodeCompressedSN(compressedSn As String) As String
        ' Try to decode an SN compressed with !xxxxxxxxxxx@xxxxx
        If compressedSn.Length <> 16 Then Return compressedSn
        If Not (compressedSn(0) = "!"c) Then Return compressedSn

        Dim longHex() As Byte = Convert.FromBase64String(compressedSn.Substring(1, 11) + "=")
        Dim timeBytes() As Byte = Convert.FromBase64String(compressedSn.Substring(12, 4))
        ReDim Preserve timeBytes(3)
        ' ReDim Preserve added a zero fourth byte, so getSL reads the three decoded bytes as an
        ' integer counting minutes from a fixed base date.
        Dim timeInt As Integer = getSL(timeBytes, 0)

        Dim snHex As String = hexArr(longHex)
        Dim baseDate As Date = #1/1/2011#
        baseDate = baseDate.AddMinutes(timeInt)
        Return snHex + " at " + baseDate.ToString
    End Function


    ''' <summary>
    ''' Reads the stored record type 2 for this lock and logs a partial update when its PollTime is
    ''' later than myRec's. Every exception except OutOfMemoryException is logged and swallowed, so
    ''' this check does not stop the caller.
    ''' </summary>
    Public Shared Sub handlePreWriteCheck(ByRef myRec As LockDbRecord, pcRec As LockDbRecord, lockSnString As String)
        Dim otherRec As New LockDbRecord
        Try
            ' See what's up
            showMsg("Seeing what happened lst time lock " + lockSnString + " checked in")
            getLockRecFromDatabase(2, lockSnString, otherRec)
            Dim tb(3) As Byte
            ' Minutes since a fixed base date; only the three bytes kept below go into the code,
            ' which decodeCompressedSN turns back into a date.
            Dim check As Integer = CInt((AdjDateTime.Now - #1/1/2011#).TotalSeconds / 60)
            Dim tb2() As Byte = HexToArr(lockSnString)
            putL(tb, 0, check)
            ' Eight serial bytes encode to 12 Base64 characters ending in one =, so the first 11
            ' keep all the data, and three bytes of minutes encode to exactly 4 characters. With
            ' the ! that makes 16, the length decodeCompressedSN checks.
            Dim tsCode As String = "!" + Convert.ToBase64String(tb2).Substring(0, 11) + Convert.ToBase64String(tb, 0, 3)
            ' An empty LockIs is how getLockRecFromDatabase marks a missing row.
            If String.IsNullOrEmpty(otherRec.LockIs) Then
                showMsg("Lock " + lockSnString + " previous status unknown")
            ElseIf (otherRec.PollTime > myRec.PollTime) Then
                showEvtMsg("*** Lock " + lockSnString + "(" + tsCode + ") was partially-processed last time " + AdjDateTime.Now.ToString)
                My.Application.LogString("PARTIAL_UPDATE: Lock " + lockSnString + "(" + tsCode + ")" + AdjDateTime.Now.ToString)
            Else
                ' Only the first 12 characters, the ! and the serial part, are shown here; the
                ' time part is left out.
                showMsg("Lock " + lockSnString + "(" + tsCode.Substring(0, 12) + "....) completed normally last time")
            End If
        Catch ex As OutOfMemoryException
            Throw
        Catch ex As Exception
            showEvtMsg("*** Problem checking previous write of lock " + lockSnString + ":" + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Hashes the text in chunks of 16384 characters, UTF-8 encoding each chunk separately and
    ''' appending the hex MD5 of each, so the output grows with the input. Example: 40000 characters
    ''' make chunks of 16384, 16384 and 7232, giving three digests. An empty string gives an empty
    ''' result.
    ''' </summary>
    Public Shared Function hashString(st As String) As String
        Dim sb As New Text.StringBuilder
        Using md5 As New MD5CryptoServiceProvider
            For i As Integer = 0 To st.Length - 1 Step 16384
                Dim l As Integer = st.Length - i
                If l > 16384 Then l = 16384
                Dim hash() As Byte = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(st.Substring(i, l)))
                sb.Append(hexArr(hash))
            Next
        End Using
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Clears a lock tree and fills it with ten generated users in slots 1 to 10, each at access
    ''' level 9 with the same TimeRest value on all seven days. The credential bytes carry the slot
    ''' number as packed decimal digits and are encrypted with the fixed hex key, which gives the
    ''' same z text form that CredToString produces.
    ''' </summary>
    Public Shared Sub prepE5Mem(theLock As jcLock)
        Dim hold() As Byte
        theLock.ZAP()

        For i As Integer = 1 To 10
            ReDim hold(7)
            For j As Integer = 0 To 7
                hold(j) = &HFF
            Next
            ' Packed decimal: byte 0 holds the thousands and hundreds digits, byte 1 the tens and
            ' units. Example i = 10: byte 0 = 0 + 16 × 0 = 0x00 and byte 1 = 0 + 16 × 1 = 0x10.
            hold(0) = byt((i \ 100) Mod 10 + 16 * ((i \ 1000) Mod 10))
            hold(1) = byt(i Mod 10 + 16 * ((i \ 10) Mod 10))
            hold(2) = 0 ' User
            hold(7) = &HEA ' Pin OK
            skipjack_encrypt(hold, 0, HexToArr("4265726E616465747465"), 0)
            Dim credString As String = "z" + hexArr(hold, 0, 8)
            Dim dst As jCol = theLock.qi("Users").qi(credString).mk
            dst.qi("Slot").i = i
            dst.qi("AccessLevel").i = 9
            ' When the exports parse these day strings, each splits into a start of 0000 and an
            ' end of 1440.
            dst.qi("TimeRest").qi("D0").st = "00001440"
            dst.qi("TimeRest").qi("D1").st = "00001440"
            dst.qi("TimeRest").qi("D2").st = "00001440"
            dst.qi("TimeRest").qi("D3").st = "00001440"
            dst.qi("TimeRest").qi("D4").st = "00001440"
            dst.qi("TimeRest").qi("D5").st = "00001440"
            dst.qi("TimeRest").qi("D6").st = "00001440"
            dst.qi("NameText").st = "User " + i.ToString
        Next
    End Sub

    ''' Logic to place random data on the lock, part 2: Put actual bits of data on the page, and calculate where they all went
    Public Shared Sub placeDataBlocks(newLock As clsMemLock, mdic As Dictionary(Of String, lockDataRef), lpaiSearch As lpaiSearchInfo, newBlockType As FBT)

        ' Places each text in mdic that some user references but that has no page yet. A block
        ' holds a table of 4-byte entries growing up from offset 0 (a 2-byte text offset, then a
        ' 2-byte length with 0x8000 set when more than one user shares it) and the texts packed
        ' downward from the end. A new block is allocated from lpaiSearch and cleared whenever the
        ' next entry and its text would overlap. Every referenced entry, old or newly placed, is
        ' registered with lpaiSearch so the final pass can tell which message pages are still in
        ' use.
        Dim currentBlock As Integer
        Dim freeInCurrentBlock As Integer = 0
        Dim pageOffset As Integer = 0

        For Each kvp In mdic
            If kvp.Value.useCount > 0 Then
                If kvp.Value.pagenum < 0 Then
                    Dim len As Integer = kvp.Key.Length + 1
                    ' Keys of 480 characters or more are cut, since only len - 1 = 479 characters
                    ' are copied.
                    If len >= 480 Then len = 480
                    ' Do we have space here for another item?
                    freeInCurrentBlock = freeInCurrentBlock - len
                    If (pageOffset + 4 > freeInCurrentBlock) Then
                        ' No; need to create a new block
                        currentBlock = lpaiSearch.allocBlock
                        pageOffset = 0
                        freeInCurrentBlock = newLock.dataSize - len
                        Array.Clear(newLock.pages(currentBlock).dat, 0, newLock.dataSize)
                    End If
                    ' At this point, put the ncmsg text in that block, and put the pointer in the tl block
                    With newLock.pages(currentBlock)
                        .blockType = CType(newBlockType, Byte)
                        putUI(.dat, pageOffset, freeInCurrentBlock)
                        If (kvp.Value.useCount > 1) Then
                            putUI(.dat, pageOffset + 2, len Or &H8000)
                        Else
                            putUI(.dat, pageOffset + 2, len)
                        End If
                        ' len - 1 bytes is the whole key; keys built by exportE5ToMem already end
                        ' in a null character, which serves as the terminator on the page.
                        For i As Integer = 0 To (len - 2)
                            .dat(freeInCurrentBlock + i) = byt(kvp.Key(i))
                        Next
                        ' Show that we've already reserved this data at a given location
                        kvp.Value.pagenum = currentBlock
                        kvp.Value.pageofs = pageOffset
                        pageOffset = pageOffset + 4
                    End With
                End If
                ' Entries found on the lock by importMemDict that no user refers to keep useCount
                ' 0 and are skipped entirely, so their pages count as unreferenced unless other
                ' text is registered there.
                lpaiSearch.addBlockReference(kvp.Value.pagenum, kvp.Value)
            End If
        Next

    End Sub
    ''' We have (some) data (msgs, dates, ...) from memory. Import them into "mdic" to prepare for comparisons
    Public Shared Sub importMemDict(newLock As clsMemLock, mDic As Dictionary(Of String, lockDataRef), blockType As FBT)
        ' Reads the entry tables of existing message-text pages into mDic, mapping each text to
        ' its page and entry offset so an export can reuse text already on the lock. Each 4-byte
        ' entry gives the text offset and the length with the 0x8000 sharing flag masked off, and
        ' an offset of 0 ends the table. When a text appears more than once, the first page and
        ' entry found are kept.
        Dim tData() As Byte
        Dim ldr As datRW
        For pageNum As Integer = newLock.lZoneStart To newLock.lzoneEnd - 1
            If newLock.pages(pageNum).blockType = FBT.MSGTEXT Then
                Dim ptr As Integer
                Dim dataPtr As Integer
                Dim dataLen As Integer
                Dim itemName As String
                Dim newRef As lockDataRef
                tData = newLock.pages(pageNum).dat
                ldr = New datRW(tData)
                ptr = 0
                Do
                    ldr.Seek(ptr)
                    dataPtr = ldr.getUI
                    dataLen = ldr.getUI And &H7FFF
                    If dataPtr = 0 Then Exit Do

                    ldr.Seek(dataPtr)
                    itemName = ldr.getNS(dataLen)
                    If (Not mDic.ContainsKey(itemName)) Then
                        newRef = New lockDataRef
                        newRef.pagenum = pageNum
                        newRef.pageofs = ptr
                        mDic.Add(itemName, newRef)
                    End If
                    ptr = ptr + 4
                Loop
            End If
        Next pageNum
    End Sub


    ''' <summary>
    ''' Works out the permission mask for one user level. It starts from the stored supFlags for
    ''' levels above 1, or userFlags otherwise, falling back to Defaults. Each name in
    ''' PermissionNames with a stored value of 0 or more then overrides its bit: set when 1 &lt;=
    ''' value &lt;= userLevel and cleared otherwise. Example: SetVol = 9 clears bit 3 (0x08) at
    ''' level 1 and sets it at level 9, and a missing name keeps the starting bit.
    ''' </summary>
    Private Shared Function permissionsVal(theList As jCol, Defaults As Integer, userLevel As Integer) As Integer
        If userLevel > 1 Then
            Defaults = theList.qi("supFlags").i(Defaults)
        Else
            Defaults = theList.qi("userFlags").i(Defaults)
        End If
        showMsg("Permissionsval: " + Defaults.ToString("X4") + "/" + userLevel.ToString + ":" + theList.vs(0))
        Dim userBit As Integer = 1
        Dim res As Integer = Defaults
        Dim valA As Integer
        Dim sb As New StringBuilder
        For Each flagName In PermissionNames
            valA = theList.qi(flagName).i(-1)
            sb.Append(flagName + "=" + valA.ToString + "; ")
            If valA >= 0 Then
                If (valA > 0) AndAlso (valA <= userLevel) Then
                    res = res Or userBit
                Else
                    res = res And (Not userBit)
                End If
            End If
            userBit = userBit << 1
        Next
        showMsg("PermissionsvalResult: " + res.ToString("X4") + ": " + sb.ToString)
        Return res
    End Function

    ''' <summary>
    ''' Inverse of permissionsVal: a bit in the user mask stores 1, else a bit in the supervisor
    ''' mask stores 9, else 0, and the raw masks are kept too. Read back through permissionsVal, a 1
    ''' sets the bit at both levels, a 9 only at level 9, and a 0 at neither.
    ''' </summary>
    Private Shared Sub makePermissions(theList As jCol, userPermissions As Integer, supPermissions As Integer)

        Dim userBit As Integer = 1
        theList.mk()
        For Each flagName In PermissionNames
            If (userPermissions And userBit) > 0 Then
                theList.qi(flagName).i = 1
            ElseIf (supPermissions And userBit) > 0 Then
                theList.qi(flagName).i = 9
            Else
                theList.qi(flagName).i = 0
            End If
            userBit = userBit << 1
        Next
        theList.qi("userFlags").i = userPermissions
        theList.qi("supFlags").i = supPermissions

    End Sub

    ' Export from "lgLock" into "memLock"

    Const myE5RecLength As Integer = 60

    ''' <summary>
    ''' Builds a new E5-layout image from a clone of oldMemLock and a clone of lgLock, and the steps
    ''' must run in this order. Slots are assigned first, keeping each credential's old slot where
    ''' possible. Reminder texts and per-user date lists are then placed in log-zone pages, and user
    ''' pages are rebuilt, being replaced only where their bytes differ. Finally the lockparam,
    ''' statparam and netparam pages and the per-user pointer table are written, and message pages
    ''' that nothing references are blanked.
    ''' </summary>
    Private Shared Function exportE5ToMem(oldMemLock As clsMemLock, lgLock As jcLock) As clsMemLock

        Dim retLock As clsMemLock = CType(oldMemLock.Clone, clsMemLock)
        lgLock = lgLock.clone
        Dim userSlots As New Dictionary(Of String, Integer)
        ' We want to assign slots to all of our users, but "preserve" any users already assigned.
        retLock.lockSN = CType(oldMemLock.lockSN.Clone, Byte())
        retLock.lockPW = CType(oldMemLock.lockPW.Clone, Byte())
        ' Slot 0 always belongs to DEFAULT. It is rebuilt to hold the lock-level Reminders with
        ' access level 0, so lock-wide reminders are written through the same per-user date-list
        ' path; importE5FromMem moves them back.
        userSlots.Add("DEFAULT", 0)
        lgLock.qi("Users").mk().qi("DEFAULT").ZAP()
        lgLock.qi("Users").qi("DEFAULT").addList("Reminders", lgLock.qi("Reminders"))
        lgLock.qi("Users").qi("DEFAULT").qi("AccessLevel").i = 0


        Dim sbDebug As New System.Text.StringBuilder

        sbDebug.Append("Lock: " & vbCrLf)
        ' Each E5 page holds dataSize \ 128 user records, so slot j lives on page uZoneStart + j ×
        ' 128 \ dataSize at offset j × 128 mod dataSize. Example dataSize 512: slot 5 is on the
        ' second user page at offset 128. A status byte at offset 8 other than 0xFF marks the
        ' record as used, and slot 0 is not scanned.
        For j As Integer = 1 To retLock.numUsers - 1
            With retLock.pages(j * 128 \ retLock.dataSize + retLock.uZoneStart)
                ' Only consider user records that are actually currently used
                Dim iStartPos As Integer = j * 128 Mod retLock.dataSize
                If .blockType = 3 Then
                    Dim hold() As Byte = New datRW(.dat, iStartPos).getBA(9)
                    If hold(8) <> &HFF Then
                        Dim credString As String = CredToString(hold, retLock.lockPW)
                        If Not (userSlots.ContainsKey(credString)) Then
                            userSlots.Add(credString, j)
                            sbDebug.AppendFormat("  {1:0000}={0}" + vbCrLf, credString, j)
                        End If
                    End If
                End If
            End With
        Next
        sbDebug.Append(vbCrLf)

        ' Clear the slots for all users in the temporary structure since we have assigned slots
        For Each usr As jCol In lgLock.qi("Users")
            ' Every Slot is cleared here and set again by the two passes below, so stale slot
            ' numbers in the tree are not written.
            usr.qi("Slot").i = -1
        Next

        ' Clear out all FC bits for every user.
        Dim pnum As Integer
        ' Per-user stat areas are cleared before being refilled, so users that left the lock do
        ' not keep old lockout counters.
        For p As Integer = 0 To retLock.ffUTCount - 1
            pnum = retLock.findFParamPage(p + retLock.ffUTStart)
            If (pnum < 0) Then Throw New jxErr("Missing F page in UT clear" + p.ToString)
            Array.Clear(retLock.pages(pnum).dat, 0, retLock.dataSize - 1)
        Next

        ' Allocate user blocks for user entries
        Dim newUsers(retLock.numUsers + retLock.dataSize \ 128) As jCol
        Array.Clear(newUsers, 0, newUsers.Length)

        ' First, go through the users we already have, and merge them into the "newUsers" collection
        sbDebug.Append("Merge: " & vbCrLf)
        ' First pass: a user whose credential was already on the lock keeps that slot if it is
        ' inside numUsers and not yet taken. DEFAULT is skipped here because its slot is 0, and it
        ' keeps Slot -1 until the next pass.
        For Each usr As jCol In lgLock.qi("Users")
            If (usr.Contains("AccessLevel")) Then
                With usr
                    Dim theSlot As Integer = -1
                    If (userSlots.TryGetValue(.name, theSlot)) AndAlso (theSlot > 0) Then
                        If ((theSlot < retLock.numUsers) AndAlso (newUsers(theSlot) Is Nothing)) Then
                            ' The slot is available
                            sbDebug.AppendFormat("  {1:0000}={0}/{2}" + vbCrLf, .name, theSlot, .qi("NameText")(""))
                            newUsers.SetValue(usr, theSlot)
                            .qi("Slot").i = theSlot
                        Else
                            ' Something bad happened.
                            sbDebug.AppendFormat("  {1:0000}={0}/{2}" + vbCrLf, "?" + .name + "?", theSlot, .qi("NameText")(""))
                            .qi("Slot").i = -1
                        End If
                    End If
                End With
            End If
        Next usr
        sbDebug.Append(vbCrLf)
        ' Then, go through every user we haven't seen yet and assign the next available slot to that user
        sbDebug.Append("New: " & vbCrLf)
        Dim newSlot As Integer
        newSlot = 0
        For Each usr As jCol In lgLock.qi("Users")
            If (usr.Contains("AccessLevel")) Then
                With usr
                    ' Second pass: DEFAULT and any user whose Slot is still -1 are resolved here.
                    ' DEFAULT finds 0 in userSlots, and a user not yet on the lock takes the next
                    ' free slot.
                    Dim theSlot As Integer = .qi("Slot").i(-1)
                    Dim theName As String
                    If theSlot < 0 Then
                        theName = .name
                        ' It wasn't already set
                        If Not (userSlots.TryGetValue(theName, theSlot)) Then
                            ' It wasn't somewhere else either. Put it at the next available space
                            Do
                                newSlot = newSlot + 1

                            Loop While (newSlot < retLock.numUsers) AndAlso (Not (newUsers(newSlot) Is Nothing))
                            ' newSlot starts at 0 and is incremented before testing, so new users
                            ' fill slots from 1 upward and slot 0 stays with DEFAULT. A user who
                            ' finds no free slot gets -1 and is not written to the lock.
                            If newSlot < retLock.numUsers Then theSlot = newSlot Else theSlot = -1
                            sbDebug.AppendFormat("  {1:0000}={0}/{2}" + vbCrLf, theName, theSlot, .qi("NameText")(""))
                        End If
                        .qi("Slot").i = theSlot
                        If theSlot >= 0 Then newUsers.SetValue(usr, theSlot)
                    End If
                End With
            End If
        Next usr
        sbDebug.Append(vbCrLf + "Result:" + vbCrLf)
        For i As Integer = 0 To retLock.numUsers - 1
            If Not (newUsers(i) Is Nothing) Then
                sbDebug.AppendFormat("  {1:0000}={0}" + vbCrLf, newUsers(i).name, i)
            End If
        Next

        ' Do a "tldata" and allocate space to "newLock" for the reminder lists (DEFAULT last so it wins if there's a conflict)
        Dim mDic As New Dictionary(Of String, lockDataRef)
        ' Existing message text is indexed first, so placeDataBlocks can reuse what is already on
        ' the lock and place only new text.
        Dim mDicUnsnapped As New Dictionary(Of String, lockDataRef)
        Dim lpaiSearch As New lpaiSearchInfo(retLock)
        importMemDict(retLock, mDic, FBT.MSGTEXT)
        importMemDict(retLock, mDicUnsnapped, FBT.MSGDATE)

        ' Now the big work! First, add T/L data for user's reminders
        For Each lgUser As jCol In lgLock.qi("Users")
            ' Counts, for each distinct reminder text, how many placed users reference it.
            ' Reminder names have the form time:text, and the key is the text after the first
            ' colon plus a trailing null character. Example: time:Deposit gives the key Deposit
            ' followed by a null.
            If (lgUser.Contains("AccessLevel")) Then
                With lgUser
                    If (.qi("Slot").i >= 0) AndAlso (.Contains("Reminders")) Then
                        For Each rmd As jCol In .qi("Reminders")
                            ' Right now, just size the message. Then, when we have all data, fill in the pointer with the code.
                            Dim tlRef As lockDataRef = Nothing
                            Dim tlStartPos As Integer = InStr(rmd.name, ":")
                            Dim nsRef As String = Mid(rmd.name, tlStartPos + 1) + vbNullChar
                            If (Not mDic.TryGetValue(nsRef, tlRef)) Then
                                tlRef = New lockDataRef
                                tlRef.pagenum = -1
                                tlRef.useCount = 0
                                mDic.Add(nsRef, tlRef)
                            End If
                            tlRef.useCount = tlRef.useCount + 1
                        Next
                    End If
                End With
            End If
        Next
        ' put away all text in "mDic"
        placeDataBlocks(retLock, mDic, lpaiSearch, FBT.MSGTEXT)

        ' At this point, all messages have been assigned space on our page. Add "T" (1-2-3-4...) entries
        Dim mDicUserDates As New Dictionary(Of String, lockDataRef)
        ' Builds one date list per placed user with reminders. Each reminder adds its binary time
        ' from ReminderTimeTextToBin, a null, then the text's page as packuistring and its entry
        ' offset as one character. Reminders that would push the list past dataSize - 9 are left
        ' out. Identical lists share one entry in mDicUnsnapped, and mDicUserDates maps the user
        ' name to that entry for the record writer below.
        For Each lgUser As jCol In lgLock.qi("Users")
            If (lgUser.Contains("AccessLevel")) Then
                With lgUser
                    If (.qi("Slot").i >= 0) AndAlso (.Contains("Reminders")) Then
                        Dim tString As New Text.StringBuilder
                        Dim tlRef As New lockDataRef
                        For Each rmd As jCol In .qi("Reminders")
                            Dim tlStartPos As Integer = InStr(rmd.name, ":")
                            Dim remtime As String
                            Dim nsRef As String = Mid(rmd.name, tlStartPos + 1) + vbNullChar
                            remtime = modTimeConvert.ReminderTimeTextToBin(Left(rmd.name, tlStartPos - 1))
                            ' Now "remtime" holds the month, day, and time for the reminder.
                            If (remtime.Length + tString.Length < (retLock.dataSize - 9)) Then
                                tString.Append(remtime)
                                tString.Append(vbNullChar)
                                ' mDic was placed above, so the text's page and entry offset are
                                ' final here.
                                tlRef = mDic(nsRef)
                                tString.Append(packuistring(tlRef.pagenum) + ChrW(tlRef.pageofs))
                            End If
                        Next

                        Dim tKey As String = tString.ToString + vbNullChar
                        ' The list plus a final null is the key, and lists already indexed by
                        ' importMemDict are reused.
                        If Not (mDicUnsnapped.TryGetValue(tKey, tlRef)) Then
                            tlRef = New lockDataRef
                            tlRef.pagenum = -1
                            tlRef.useCount = 0
                            mDicUnsnapped.Add(tKey, tlRef)
                        End If
                        tlRef.useCount = tlRef.useCount + 1
                        mDicUserDates.Add(lgUser.name, tlRef)
                    End If
                End With
            End If
        Next
        placeDataBlocks(retLock, mDicUnsnapped, lpaiSearch, FBT.MSGDATE)

        ' At this point, all messages and date lists have been assigned space on our page. Add "U" (1-2-3-4...) entries

        ' Step 1: create dictionary of card data
        Dim pinUsageCountDic As New Dictionary(Of String, Integer())

        ' Counts how many users share each PIN text. The one-element array lets the count be
        ' updated in place inside the dictionary. A count above 1 later sets flag bit 0x80 on
        ' every user with that PIN.
        For j As Integer = 0 To retLock.numUsers - 1
            Dim userPin As String = Nothing
            Dim uPinArr() As Integer = Nothing
            If Not (newUsers(j) Is Nothing) AndAlso (newUsers(j).Contains("Pin")) Then
                userPin = newUsers(j).qi("Pin")("")
                If pinUsageCountDic.TryGetValue(userPin, uPinArr) Then
                    uPinArr(0) = uPinArr(0) + 1
                Else
                    ReDim uPinArr(0)
                    uPinArr(0) = 1
                    pinUsageCountDic.Add(userPin, uPinArr)
                End If
            End If
        Next

        ' Each user page is rebuilt from scratch, with userBase as the slot held by the page's
        ' first record. The page starts as 0xFF and becomes 3 as soon as one record on it is used.
        For j As Integer = retLock.uZoneStart To retLock.uzoneEnd - 1
            Dim userBase As Integer = (j - retLock.uZoneStart) * (retLock.dataSize \ 128)
            Dim outPage As New clsMemLock.memPage

            outPage.dat = New Byte(retLock.dataSize - 1) {}
            outPage.blockType = &HFF
            For k As Integer = 0 To retLock.dataSize \ 128 - 1
                Dim userX As Integer = userBase + k
                Dim mw As New datRW(outPage.dat, k * 128)
                Dim usr As jCol

                If userX < retLock.numUsers Then
                    usr = newUsers(userX)
                Else
                    usr = Nothing
                End If

                ' Record layout, 80 bytes padded to 128: credential 8, status byte 2, access
                ' level, flags, PIN marker byte, CanOpen mask 4, PIN 8, seven start words, seven
                ' end words, relock time, two skipped bytes, two zero words, date-list page and
                ' entry offset, and 16 name bytes. importE5FromMem reads the fields in this same
                ' order.
                If (Not usr Is Nothing) AndAlso (usr.Contains("AccessLevel")) Then
                    ' If the user has no RDU data, just use nulls
                    With usr
                        ' The credential is re-encrypted under the old image's password, which the
                        ' clone kept.
                        Dim cred As Byte() = stringToCred(.name, oldMemLock.lockPW)
                        Dim pin() As Byte = Nothing
                        Dim rpin As String = Nothing

                        If (.Contains("PIN")) Then
                            rpin = .qi("Pin").st
                            pin = stringToPin(rpin, cred, oldMemLock.lockPW)
                        End If
                        ' Without a PIN nine zero bytes are written, and a zero marker byte tells
                        ' importE5FromMem to skip PIN decoding.
                        If pin Is Nothing Then ReDim pin(8)
                        mw.putBA(cred, 0, 8)
                        mw.putB(2)
                        ' Severe quadword/word packing issue going on here
                        mw.putB(.qi("AccessLevel").i)

                        Dim trueflags As Integer
                        trueflags = .qi("Flags").i(0)
                        ' PassageMode, when present, overrides flag bit 0 and otherwise the stored
                        ' bit passes through. Bit 7 ends up set only from RedFlag or from a shared
                        ' PIN below.
                        If .qi("PassageMode").i(trueflags And 1) > 0 Then trueflags = trueflags Or 1 Else trueflags = trueflags And (Not 1)
                        If .qi("RedFlag").i(0) > 0 Then trueflags = trueflags Or &H80 Else trueflags = trueflags And Not (&H80)

                        If (Not rpin Is Nothing) Then
                            Dim pinCount() As Integer = Nothing
                            ' A PIN shared by more than one user also sets bit 0x80.
                            If (pinUsageCountDic.TryGetValue(rpin, pinCount)) AndAlso pinCount(0) <> 1 Then trueflags = trueflags Or &H80
                        End If
                        mw.putB(trueflags)
                        mw.putB(pin(8))

                        ' Can open list
                        Dim canOpen As Long
                        ' The loop runs from L32 down to L1, shifting left each time, so L1 lands
                        ' in bit 0 and L32 in bit 31. Example: only L1 and L3 set gives 5. The
                        ' import reads bit 0 as L1, which matches this order.
                        canOpen = 0
                        If .Contains("CanOpen") Then
                            Dim tmp As Integer = 32
                            Do
                                canOpen = canOpen * 2
                                If (.qi("CanOpen").qi("L" + tmp.ToString).i(0) > 0) Then canOpen = canOpen Or &H1
                                tmp = tmp - 1
                            Loop While tmp >= 1
                        End If
                        mw.putL(canOpen)
                        mw.putBA(pin, 0, 8)
                        ' Time restrictions
                        Dim rsth() As UShort = New UShort(6) {}, rstl() As UShort = New UShort(6) {}

                        Dim ii As Integer = 0
                        Do
                            rsth(ii) = 0
                            rstl(ii) = 0
                            If (.Contains("TimeRest")) And (.qi("TimeRest").Contains("D" + ii.ToString)) Then
                                Dim rs As String = .qi("TimeRest").qi("D" + ii.ToString).st
                                ' TimeRest values are eight digits, a four-digit start then a
                                ' four-digit end, and other lengths leave both at 0. The start is
                                ' turned from hours and minutes into minutes of the day by
                                ' subtracting 40 per hundred, so 0830 gives 830 - 8 × 40 = 510.
                                ' The end is written as given, and importE5FromMem adds the 40s
                                ' back to the start.
                                If Len(rs) = 8 Then
                                    rsth(ii) = CUShort(rs.Substring(0, 4))
                                    rstl(ii) = CUShort(rs.Substring(4, 4))
                                    ' If "special times" not allowed, adjust the time appropriately
                                    rsth(ii) = rsth(ii) - CUShort(rsth(ii) \ 100 * 40)
                                End If
                            End If
                            ii = ii + 1
                        Loop While ii <= 6
                        ' Write time restrictions start
                        For ii = 0 To 6
                            mw.putI(rsth(ii))
                        Next
                        ' Write time restriction end
                        For ii = 0 To 6
                            mw.putI(rstl(ii))
                        Next

                        Dim rltm As Integer
                        rltm = .qi("RelockTime").i(0)
                        ' A negative relock time is written as 0xFFFF.
                        If rltm < 0 Then rltm = &HFFFF
                        mw.putI(rltm)
                        mw.SkipOver(2)
                        mw.putI(0) ' unsnappedDat ptr
                        mw.putI(0) ' unsnappedDat len

                        If .Contains("Reminders") Then
                            ' The date-list entry was placed earlier; if a user with reminders has
                            ' a list without a page, the export aborts with jxErr.
                            Dim mDicItem As lockDataRef = mDicUserDates(usr.name)
                            If (mDicItem.pagenum < 0) Then Throw New jxErr("Page not allocated")
                            mw.putI(mDicItem.pagenum)
                            mw.putI(mDicItem.pageofs)
                        Else
                            mw.putI(0)
                            mw.putI(0)
                        End If
                        Dim nametext As String
                        nametext = .qi("NameText")("")
                        ' Only the first 16 characters of NameText are stored, one byte each
                        ' through Asc and padded with zeros; longer names are cut.
                        For i As Integer = 0 To 15
                            If i < nametext.Length Then
                                mw.putB(Asc(nametext(i)))
                            Else
                                mw.putB(0)
                            End If
                        Next

                        ' Uh-oh, no more room for stat or name here
                        ' Write stat
                        Dim statPage As New clsMemLock.memPage
                        ' Stat areas take 16 bytes per slot in F-parameter pages starting at
                        ' ffUTStart, with dataSize \ 16 slots per page. Example dataSize 512: slot
                        ' 40 is on page ffUTStart + 1 at offset 128. The page found must be type 2
                        ' with param1 equal to that page number.
                        Dim pagenum As Integer = .qi("Slot").i \ (retLock.dataSize \ 16) + retLock.ffUTStart
                        Dim n As Integer = retLock.findFParamPage(pagenum)
                        If n <= 0 Then Throw New jxErr("F page missing?" + .qi("Slot").i.ToString)
                        statPage = retLock.pages(n)
                        If (statPage.blockType <> &H2) Or (statPage.param1 <> pagenum) Then
                            Throw New jxErr("F page block goofy?" + .qi("Slot").i.ToString)
                        End If
                        Dim mws As New datRW(statPage.dat, (.qi("Slot").i * 16) Mod retLock.dataSize)
                        mws.putL(.qi("Stat").qi("LockoutTime").i(0))
                        mws.putL(.qi("Stat").qi("LastAccess").i(0))
                        mws.putB(.qi("Stat").qi("BadTries").i(0))
                    End With
                    ' Fill in all bytes of user record
                    While (mw.ptr And &H7F) <> 0
                        mw.putB(0)
                    End While
                    ' The padding runs to the next 128-byte boundary so the next record starts
                    ' aligned. A used record marks the whole page as type 3, and unused records
                    ' are all 0xFF.
                    outPage.blockType = 3 ' Claim a full s-record
                Else
                    Dim p As Integer
                    For p = 1 To 128
                        mw.putB(&HFF)
                    Next
                End If
            Next

            ' Fill in all bytes of page record
            outPage.writeCount = retLock.pages(j).writeCount
            ' The old writeCount is copied before the comparison, and the page is replaced only
            ' when its bytes differ. A replaced page gets writeCount 0, and an identical one keeps
            ' the old page object.
            If (clsSyncMem.pagesDifferent(outPage, retLock.pages(j))) Then
                outPage.writeCount = 0
                retLock.pages(j) = outPage
            End If
        Next

        Dim lockParamPage As Integer
        ' F-parameter page 0 holds the lock settings; version byte 2 marks this layout, while
        ' exportSnap5ToMem writes 1.
        lockParamPage = retLock.findFParamPage(0)
        If lockParamPage <= 0 Then Throw New jxErr("F page missing (lockparam)?")

        Dim mwg As New datRW(retLock.pages(lockParamPage).dat, 0)
        mwg.putB(2)
        Dim myTz As Integer
        ' The time zone is stored offset by 12 in five bits, with DST in bit 7. Example: -5 with
        ' DST gives (7 And 0x1F) + 128 = 135, and the import subtracts 12 from the low bits to get
        ' -5 back.
        myTz = (lgLock.qi("Time").qi("Timezone").i + 12) And &H1F
        If lgLock.qi("Time").qi("UseDST").i = 1 Then myTz = myTz + 128
        mwg.putB(myTz)

        mwg.putB(lgLock.qi("Time").qi("firstSpring").i)
        mwg.putB(lgLock.qi("Time").qi("lastFall").i)
        mwg.putI(lgLock.qi("badKeyPenalties").qi("Count").i)
        mwg.putI(lgLock.qi("badKeyPenalties").qi("BaseTime").i)
        mwg.putI(lgLock.qi("badKeyPenalties").qi("Penalty").i)
        mwg.putI(lgLock.qi("badCardPenalties").qi("Count").i)
        mwg.putI(lgLock.qi("badCardPenalties").qi("BaseTime").i)
        mwg.putI(lgLock.qi("badCardPenalties").qi("Penalty").i)
        mwg.putI(lgLock.qi("badPinPenalties").qi("Count").i)
        mwg.putI(lgLock.qi("badPinPenalties").qi("BaseTime").i)
        mwg.putI(lgLock.qi("badPinPenalties").qi("Penalty").i)
        mwg.putB(lgLock.qi("audVolume").i(1))
        mwg.putB(lgLock.qi("maxPinTries").i(&HFF))
        myTz = 0
        ' Feature byte bits: 1 no PIN required, 2 drawer alarm, 4 lock on shake, 8 passage mode,
        ' 16 latch 2 mode 2, 32 use CanOpen, 64 require CanOpen, 128 setup mode.
        If (lgLock.qi("noPinReq").i(0) > 0) Then myTz = myTz Or 1
        If (lgLock.qi("drawerAlarm").i(0) > 0) Then myTz = myTz Or 2
        If (lgLock.qi("lockOnShake").i(0) > 0) Then myTz = myTz Or 4
        If (lgLock.qi("PassageMode").i(0) > 0) Then myTz = myTz Or 8
        If lgLock.Contains("LatchFunc") Then
            If (lgLock.qi("LatchFunc").qi("Latch2Mode").i(0) = 2) Then myTz = myTz Or 16
        End If
        If (lgLock.qi("UseCanOpen").i(0) > 0) Then myTz = myTz Or 32
        ' Requiring CanOpen, or Latch2Mode 3, sets bit 0x40 and clears 0x10; the import turns bit
        ' 0x40 back into Latch2Mode 3.
        If (lgLock.qi("RequireCanOpen").i(0) > 0) OrElse (lgLock.qi("LatchFunc").qi("Latch2Mode").i(0) = 3) Then myTz = (myTz Or 64) And (Not 16)
        If (lgLock.qi("SetupMode").i(0) > 0) Then myTz = myTz Or 128
        mwg.putB(myTz)
        myTz = lgLock.qi("TiltSens").i(0)
        ' Scales 0 to 99 down to 0 to 8, and the import multiplies by 12.375 (99 / 8). Example: 50
        ' becomes CInt(4.04) = 4 here and CInt(49.5) = 50 on import, because CInt rounds halves to
        ' even.
        myTz = CInt(myTz / 99.0 * 8)
        If myTz < 0 Then myTz = 0
        If myTz > 99 Then myTz = 99
        mwg.putB(myTz)
        myTz = lgLock.qi("lockOpenTime").i
        ' Stored as an unsigned word: values above 65534 are capped, and a negative value becomes
        ' 65535, which the import reads back as -1.
        If myTz > 65534 Then myTz = 65534
        If myTz < 0 Then myTz = 65535
        mwg.putI(myTz)
        ' The reader-type byte keeps its old value; the import only reads it.
        mwg.SkipOver(1)
        If (lgLock.Contains("LatchFunc")) Then
            ' Latch1 goes in the low nibble (default 1) and Latch2 in the high nibble.
            myTz = (lgLock.qi("LatchFunc").qi("Latch1").i(1) And 15) + 16 * (lgLock.qi("LatchFunc").qi("Latch2").i(0) And 15)
            mwg.putB(myTz)
        Else
            mwg.SkipOver(1)
        End If
        mwg.putI(lgLock.qi("TiltAlarmTime").i(0))
        mwg.putI(lgLock.qi("DrawerAlarmTime").i(0))

        ' Add display options
        myTz = mwg.dat(mwg.ptr)
        ' The display byte is read-modify-write: the old value is read without advancing, and bits
        ' not named in the tree keep their old state. The DateStyle expression replaces only the
        ' low five bits, so an old 0xC3 with style 5 gives 0xC3 Xor ((0xC3 Xor 5) And 0x1F) =
        ' 0xC5. An AmPm value of 2, the default, leaves bit 0x80 alone.
        If lgLock.Contains("DispOptions") Then
            myTz = myTz Xor ((myTz Xor lgLock.qi("DispOptions").qi("DateStyle").i(myTz And &H1F)) And &H1F)
            Dim ampm As Integer
            ampm = lgLock.qi("DispOptions").qi("AmPm").i(2)
            If (ampm = 1) Then
                myTz = myTz Or &H80
            ElseIf ampm = 0 Then
                myTz = myTz And Not &H80
            End If
        End If

        ' Define temp units
        If lgLock.Contains("TempList") Then
            ' Units defaulting to Q matches neither case, so bit 0x40 keeps its old value.
            Select Case lgLock.qi("TempList").qi("Units")("Q")
                Case "F"
                    myTz = myTz Or &H40
                Case "C"
                    myTz = myTz And (Not &H40)
            End Select
        End If
        mwg.putB(myTz)

        If lgLock.Contains("DispOptions") Then
            ' The current byte is the default, so a missing Brightness or Contrast keeps the old
            ' setting.
            mwg.putB(lgLock.qi("DispOptions").qi("Brightness").i(mwg.dat(mwg.ptr)))
            mwg.putB(lgLock.qi("DispOptions").qi("Contrast").i(mwg.dat(mwg.ptr)))
        Else
            mwg.SkipOver(2)
        End If

        ' Add in sound options
        myTz = mwg.dat(mwg.ptr)
        ' In the sound byte, Enables replaces the whole byte. AlarmEnabled (bit 0x01) and
        ' ChirpEnabled (bit 0x02) then override single bits when they are 0 or 1, and the default
        ' 2 leaves them as they are.
        If lgLock.Contains("TempList") Then
            myTz = lgLock.qi("TempList").qi("Enables").i(myTz)
            Dim tmp As Integer
            tmp = lgLock.qi("TempList").qi("AlarmEnabled").i(2)
            If tmp = 1 Then
                myTz = myTz Or 1
            ElseIf tmp = 0 Then
                myTz = myTz And Not (1)
            End If

            tmp = lgLock.qi("TempList").qi("ChirpEnabled").i(2)
            If tmp = 1 Then
                myTz = myTz Or 2
            ElseIf tmp = 0 Then
                myTz = myTz And Not (2)
            End If
        End If

        ' Drawer break-in
        If lgLock.Contains("DoorAlarm") Then
            ' BreakIn, when 0 or 1, sets or clears bit 0x04 of the same sound byte.
            Dim tmp As Integer = lgLock.qi("DoorAlarm").qi("BreakIn").i(2)
            If tmp = 1 Then
                myTz = myTz Or 4
            ElseIf tmp = 0 Then
                myTz = myTz And Not (4)
            End If
        End If

        mwg.putB(myTz)

        myTz = mwg.dat(mwg.ptr)
        ' Length byte of the extended parameter record, at least 60, followed by a check byte
        ' equal to the length Xor 0xA5. Example: 60 (0x3C) is followed by 0x99. importE5FromMem
        ' reads the extra fields only when the check matches.
        If (myTz < myE5RecLength) Then myTz = myE5RecLength
        mwg.putB(myTz)
        mwg.putB(myTz Xor &HA5)
        If lgLock.Contains("TempList") Then
            ' The supervisor mask comes first, starting from 0xFFFF at level 9, then the user
            ' mask, starting from 3 at level 1. The import passes them to makePermissions in
            ' swapped argument order to match.
            mwg.putI(permissionsVal(lgLock.qi("TempList"), &HFFFF, 9))
            mwg.putI(permissionsVal(lgLock.qi("TempList"), &H3, 1))
            mwg.putB(lgLock.qi("TempList").qi("AlarmVolume").i(3))
            ' Chirp volume goes in the low nibble and escalation in the high nibble, both
            ' defaulting to 3.
            mwg.putB((lgLock.qi("TempList").qi("ChirpVolume").i(3) And &HF) + 16 * (lgLock.qi("TempList").qi("ChirpEscalate").i(3) And 15))
            mwg.putI(lgLock.qi("TempList").qi("AlarmDelay").i(myE5RecLength))
            mwg.putI(lgLock.qi("TempList").qi("AlarmTime").i(180))
        Else
            ' Defaults written when the tree has no TempList.
            mwg.putI(&HFFF7)
            mwg.putI(1)
            mwg.putB(3)
            mwg.putB(3)
            mwg.putI(myE5RecLength)
            mwg.putI(180)
        End If

        mwg.putB(lgLock.qi("Voltage").i(9))
        ' Bits 0x01, 0x02, 0x04, 0x10 and 0x20 are rebuilt from the tree, while 0x08 and the top
        ' two bits keep their old values.
        myTz = mwg.dat(mwg.ptr) And Not &H37
        If lgLock.qi("PwrSave").i(0) > 0 Then myTz = myTz Or 1
        If lgLock.qi("LowBattProt").i(0) > 0 Then myTz = myTz Or 2
        If lgLock.qi("DoorAlarm").qi("AuxSwitch").i(0) > 0 Then myTz = myTz Or 4
        If lgLock.qi("TempLock").i(1) > 0 Then myTz = myTz Or 16
        If lgLock.qi("NetworkLock").i(1) = 0 Then myTz = myTz Or 32 'inverted because same bit is used for different purposes in S5/E5

        mwg.putB(myTz)
        mwg.putI(lgLock.qi("DoorAlarm").qi("Ajar").i(0))
        mwg.putB(lgLock.qi("DoorAlarm").qi("DoorVolume").i(2))
        mwg.putB(lgLock.qi("DoorAlarm").qi("BreakinVolume").i(2))

        ' Galletec specifics
        myTz = lgLock.qi("Galletec").qi("TimeSpecific").i(-1)
        ' TimeSpecific is minutes of the day, stored as hour and minute bytes, so 605 becomes 10
        ' and 5. Out-of-range or missing values store 0xFF and 0, which the import reads back as
        ' -1 because the hour exceeds 24.
        If (myTz < 0) Or (myTz > 1439) Then
            mwg.putB(&HFF)
            mwg.putB(0)
        Else
            mwg.putB(myTz \ myE5RecLength)
            mwg.putB(myTz Mod myE5RecLength)
        End If
        ' RelockWarn is clamped to the range 0 through 3600.
        myTz = lgLock.qi("Galletec").qi("RelockWarn").i(0)
        If myTz < 0 Then myTz = 0
        If myTz > 3600 Then myTz = 3600
        mwg.putI(myTz)

        Dim statParamPage As Integer
        statParamPage = retLock.findFParamPage(1)
        If statParamPage <= 0 Then Throw New jxErr("F page missing (statparam)?")
        ' Leave the first 12 bytes alone (was 20 bytes on s5 and below)
        Dim mws1 As New datRW(retLock.pages(statParamPage).dat, 0)
        mws1.Seek(12)
        ' The temperature limits default to 27315 and 27415, and the log intervals are stored in
        ' 15-unit steps rounded to nearest. So 3600 gives (3600 + 7) \ 15 = 240 and is read back
        ' as 3600, while 100 gives 7 and is read back as 105.
        mws1.putI(lgLock.qi("TempList").qi("minK").i(27315))
        mws1.putI(lgLock.qi("TempList").qi("maxK").i(27415))
        mws1.putI((lgLock.qi("TempList").qi("logFreqIn").i(3600) + 7) \ 15)
        mws1.putI((lgLock.qi("TempList").qi("logFreqOut").i(300) + 7) \ 15)

        Dim netParamPage As Integer
        netParamPage = retLock.findFParamPage(2)
        If netParamPage <= 0 Then Throw New jxErr("F page missing (netparam)?")
        Dim mws2 As New datRW(retLock.pages(netParamPage).dat, 0)
        ' Netparam layout: version, an untouched byte, retry count, another untouched byte, four
        ' untouched bytes, then the next-connection time at offset 8 followed by the repeat and
        ' timeout values.
        mws2.putB(1) ' Version
        mws2.SkipOver(1) 'INFO (S17+)
        mws2.putB(lgLock.qi("LanTimes").qi("RetryCount").i(3))
        mws2.SkipOver(1) 'PCCount (S17+)
        mws2.SkipOver(4) 'subPage (S3-16)

        Dim nextNetTime As Integer
        ' nextNetTime is read, then the pointer steps back four bytes so the adjusted value
        ' overwrites the same field. The time is moved later by OtherConnectionCount unless it is
        ' negative or the addition would pass Integer.MaxValue.
        nextNetTime = mws2.getSL
        mws2.SkipOver(-4)
        If nextNetTime >= 0 AndAlso nextNetTime < Integer.MaxValue - clsTcpConn.OtherConnectionCount Then nextNetTime += clsTcpConn.OtherConnectionCount
        Dim nextTime As Date = #1/1/2000#
        nextTime = nextTime.AddSeconds(nextNetTime)
        showMsg(String.Format("Updated {2} nextupdate={0} {1} (UTC) [{3} others]", nextNetTime, nextTime.ToLongTimeString, lgLock.lockSN, clsTcpConn.OtherConnectionCount))
        mws2.putL(nextNetTime) 'nextNetTime
        mws2.putL(lgLock.qi("LanTimes").qi("FailureRepeat").i(3600))
        mws2.putI(lgLock.qi("LanTimes").qi("RetryRepeat").i(300))
        ' CommTimeout is stored multiplied by 16, and the import does not read it back.
        mws2.putI(lgLock.qi("LanTimes").qi("CommTimeout").i(45) * 16)
        mws2.putL(lgLock.qi("LanTimes").qi("SuccessRepeat").i(12 * 3600))


        ' Take care of user page block pointers and shortUserDat ptr (S3-16)
        Dim lastHCPage As Integer
        For n As Integer = 0 To retLock.numUsers - 1
            Dim lockStatPage As New clsMemLock.memPage

            ' Each per-user pointer is two bytes, so one HC page covers dataSize \ 2 slots counted
            ' from ffHCStart.
            Dim curHCPage As Integer = n \ (retLock.dataSize \ 2) + retLock.ffHCStart
            If (curHCPage <> lastHCPage) Then
                Dim hcPg As Integer = retLock.findFParamPage(curHCPage)
                If hcPg <= 0 Then Throw New jxErr("F page missing?" + n.ToString)
                lockStatPage = retLock.pages(hcPg)
                If (lockStatPage.blockType <> &H2) Or (lockStatPage.param1 <> curHCPage) Then
                    Throw New jxErr("F page block goofy?" + n.ToString)
                End If
            End If
            With retLock.pages(retLock.uZoneStart + n * 128 \ retLock.dataSize)
                Dim uPagePtr As Integer
                ' A used record gets a non-zero pointer taken from its first word, else its
                ' second, else 1. A free record (0xFF at offset 9) or a page of type 0xFF gets 0.
                If (.dat(n * 128 Mod retLock.dataSize + 9) <> &HFF) AndAlso (.blockType <> &HFF) Then
                    uPagePtr = getUI(.dat, n * 128 Mod retLock.dataSize)
                    If (uPagePtr = 0) Then uPagePtr = getUI(.dat, n * 128 Mod retLock.dataSize + 2)
                    If (uPagePtr = 0) Then uPagePtr = 1
                Else
                    uPagePtr = 0
                End If

                putUI(lockStatPage.dat, (n * 2) Mod retLock.dataSize, uPagePtr)
            End With
        Next

        ' After everything, delete all "now unused" log pages
        For i As Integer = retLock.lZoneStart To retLock.lzoneEnd - 1
            ' Message pages that were on the lock but received no reference from placeDataBlocks
            ' are released, their status and block type going back to blank.
            If lpaiSearch(i) = lpaiStat.Already Then
                If lpaiSearch.getBlockUsers(i) Is Nothing Then
                    lpaiSearch(i) = lpaiStat.Blank
                    retLock.pages(i).blockType = 255
                End If
            End If
        Next

        Return retLock
    End Function

    ''' <summary>
    ''' Rebuilds this tree from an E5-layout image. Every user record whose status is not 0xFF
    ''' becomes a Users entry keyed by its z credential text, or DEFAULT for slot 0, with stat, PIN,
    ''' time restrictions and reminders decoded. The sysparam, lockparam, statparam and netparam
    ''' pages are read after that. The field order mirrors exportE5ToMem, so a change in one must be
    ''' made in the other.
    ''' </summary>
    Private Sub importE5FromMem(memLock As clsMemLock)

        Dim sbDebug As New System.Text.StringBuilder

        frmWait.updateMsg("Mem->Logical")
        Me.ZAP()
        With memLock
            ' The tree is cleared first, so anything not read back from the image is gone.
            lockSN = hexArr(.lockSN, 0, 8)
            Me.qi("lockPW").st = "zz"

            ' Handle all the users
            For i As Integer = 0 To .numUsers - 1
                Dim uStat As Byte
                Dim rsth(), rstl() As UShort
                Dim relockTime As Integer
                Dim accessLevel, userFlags As Byte
                Dim cred() As Byte
                Dim pin(8) As Byte
                Dim longCanOpen As Long
                Dim nameKey As String
                Dim mp As clsMemLock.memPage

                ' Same slot addressing as the export: record i is on page uZoneStart + i × 128 \
                ' dataSize at offset i × 128 mod dataSize.
                mp = memLock.pages(i * 128 \ memLock.dataSize + memLock.uZoneStart)
                Dim uStart As Integer = (i * 128 Mod memLock.dataSize)
                If mp.blockType = 3 Then
                    Dim mr As New datRW(mp.dat, uStart)
                    cred = mr.getBA(8)
                    ' Slot 0 is renamed DEFAULT whatever its credential, so its reminders can be
                    ' moved to lock level at the end.
                    nameKey = CredToString(cred, memLock.lockPW)
                    ' If it's the DEFAULT user (slot 0) use "DEFAULT" as login name
                    If (i = 0) Then nameKey = "DEFAULT"

                    uStat = mr.getB
                    ' Status 0xFF marks a free record; the export writes 2 here for every used
                    ' one.
                    If uStat <> &HFF Then
                        Dim theUser As jCol
                        theUser = Me.qi("Users").qi(nameKey).mk
                        accessLevel = mr.getB
                        userFlags = mr.getB
                        pin(8) = mr.getB
                        longCanOpen = mr.getUL

                        mr.readBA(pin, 0, 8)
                        rsth = mr.getIA(7)
                        rstl = mr.getIA(7)

                        relockTime = mr.getUI
                        ' Skips the two unused bytes and the two zero words that the export
                        ' writes.
                        mr.getUI()
                        mr.getUI()
                        mr.getUI()
                        Dim begRef As Integer = mr.getUI
                        Dim begOfs As Integer = mr.getUI

                        Dim ns As String
                        ns = mr.getNS(16).Replace(vbNullChar, "")

                        theUser.qi("Slot").i = i
                        theUser.qi("Version").i = uStat
                        theUser.qi("AccessLevel").i = accessLevel
                        theUser.qi("Flags").i = userFlags
                        ' PassageMode is bit 0 and RedFlag bit 7 of the flags byte, the same bits
                        ' the export sets.
                        theUser.qi("PassageMode").i = (userFlags \ &H1) And &H1
                        theUser.qi("RedFlag").i = (userFlags \ &H80) And &H1
                        theUser.qi("RelockTime").i = relockTime
                        theUser.qi("NameText").st = ns

                        ' Bit 0 is L1 and bit 31 is L32, mirroring the export; only set bits
                        ' create entries.
                        For ii As Integer = 1 To 32
                            If (longCanOpen And &H1) > 0 Then
                                theUser.qi("CanOpen").qi("L" + ii.ToString).i = 1
                            End If
                            longCanOpen = longCanOpen \ 2
                        Next

                        ' A zero marker byte means the user has no PIN.
                        If (pin(8) <> 0) Then
                            theUser.qi("Pin").st = pinToString(pin, cred, memLock.lockPW)
                        End If
                        For j As Integer = 0 To 6
                            ' Turns stored minutes back into hours and minutes by adding 40 per 60
                            ' minutes, so 510 gives 510 + 8 × 40 = 830; values of 4799 or more are
                            ' left as they are. The stored text is start × 10000 + end as eight
                            ' digits, so 830 and 1700 give 08301700.
                            If rsth(j) < 4799 Then
                                rsth(j) += CUShort(rsth(j) \ myE5RecLength * 40)
                            End If
                            theUser.qi("TimeRest").qi("D" + j.ToString).st = String.Format("{0:00000000}", (rsth(j) * 10000 + rstl(j)))
                        Next

                        Try
                            ' Reminder chain: begRef and begOfs name an entry whose first word is
                            ' the date list's offset on that page. Each list item is a
                            ' zero-terminated binary time, a page word and an entry-offset byte,
                            ' and that entry's first word locates the text. Bad page numbers or
                            ' offsets are logged and stop the walk, and any exception here is
                            ' logged so the rest of the user still imports.
                            If begRef > 0 Then
                                Dim br As datRW
                                If begRef >= memLock.pages.Length OrElse begOfs >= 512 Then
                                    showErrMsg(String.Format("Sub-page value invalid: {0:X4}", begRef))
                                Else
                                    br = New datRW(memLock.pages(begRef).dat, begOfs)
                                    br = New datRW(memLock.pages(begRef).dat, br.getUI)
                                    Do
                                        Dim nTime As String
                                        Dim ofs As Integer
                                        Dim subRef As Integer
                                        nTime = br.getZS
                                        If nTime.Length = 0 Then Exit Do
                                        nTime = modTimeConvert.ReminderTimeBinToText(nTime)
                                        subRef = br.getUI
                                        ofs = br.getB
                                        If subRef > memLock.pages.Length Then
                                            showErrMsg(String.Format("Sub-sub-page value invalid: {0:X4}", subRef))
                                            Exit Do
                                        End If
                                        Dim br2 As New datRW(memLock.pages(subRef).dat, ofs)
                                        ofs = br2.getUI
                                        br2.getUI()
                                        br2.Seek(ofs)
                                        Dim ns2 As String
                                        ns2 = br2.getZS
                                        ' The key rebuilds the time:text form that the export
                                        ' splits on the first colon.
                                        theUser.qi("Reminders").qi(nTime + ":" + ns2).qi("SnapVSegs").st = ""
                                    Loop
                                End If
                            End If
                        Catch ex As Exception
                            showErrMsg("Invalid reminder records: " + ex.ToString)
                        End Try

                        Dim uPw As Integer
                        Dim n As Integer
                        ' Same stat area address as the export: page ffUTStart + i \ (dataSize \
                        ' 16), offset i × 16 mod dataSize.
                        uPw = i \ (memLock.dataSize \ 16) + memLock.ffUTStart
                        n = memLock.findFParamPage(uPw)
                        If n <= 0 Then Throw New jxErr("F page missing?" + uPw.ToString)
                        mr = New datRW(memLock.pages(n).dat, (i * 16) Mod memLock.dataSize)
                        theUser.qi("Stat").qi("LockoutTime").i = mr.getSL
                        theUser.qi("Stat").qi("LastAccess").i = mr.getSL
                        theUser.qi("Stat").qi("BadTries").i = mr.getB

                        theUser = Nothing
                    End If
                End If
            Next i
            Me.qi("Stat").qi("writeCount").i = CInt(.writeCount)
            Dim n2 As Integer
            n2 = memLock.findSysParamPage
            ' Sysparam bytes: 0 is the version, 1 holds feature bits (bit 0 temperature, bit 1
            ' network), 4 to 7 the change seed, and 8 to 11 the total access count.
            If (n2 < 0) Then Throw (New jxErr("Can't find sysparam page!"))
            Me.qi("verInfo").qi("romVersion").st = memLock.romVersion
            Me.qi("verInfo").qi("sysParamVer").i = memLock.pages(n2).dat(0)
            Me.qi("hardTempEnable").i = (memLock.pages(n2).dat(1) And 1) \ 1
            Me.qi("hardNetEnable").i = (memLock.pages(n2).dat(1) And 2) \ 2
            Me.qi("Stat").qi("changeSeed").i = getSL(memLock.pages(n2).dat, 4)
            Me.qi("Stat").qi("totalAccess").i = getSL(memLock.pages(n2).dat, 8)
            Me.qi("FeatureByte").i = memLock.pages(n2).dat(1)

            ' Now handle the lockparam page
            n2 = memLock.findFParamPage(0)
            If (n2 < 0) Then Throw (New jxErr("Can't find lockparam page!"))
            Dim mr0 As New datRW(memLock.pages(n2).dat, 0)
            Me.qi("verInfo").qi("lockParamVer").i = mr0.getB
            Dim iparams As Integer
            iparams = mr0.getB
            ' Subtracting 12 reverses the export's offset; bit 7 is the DST flag.
            Me.qi("Time").qi("TimeZone").i = (iparams And &H7F) - 12
            Me.qi("Time").qi("UseDST").i = (iparams And &H80) >> 7

            Me.qi("Time").qi("FirstSpring").i = mr0.getB 'month
            Me.qi("Time").qi("LastFall").i = mr0.getB 'month

            Me.qi("badKeyPenalties").qi("Count").i = mr0.getUI
            Me.qi("badKeyPenalties").qi("BaseTime").i = mr0.getUI
            Me.qi("badKeyPenalties").qi("Penalty").i = mr0.getUI
            Me.qi("badCardPenalties").qi("Count").i = mr0.getUI
            Me.qi("badCardPenalties").qi("BaseTime").i = mr0.getUI
            Me.qi("badCardPenalties").qi("Penalty").i = mr0.getUI
            Me.qi("badPinPenalties").qi("Count").i = mr0.getUI
            Me.qi("badPinPenalties").qi("BaseTime").i = mr0.getUI
            Me.qi("badPinPenalties").qi("Penalty").i = mr0.getUI

            Me.qi("AudVolume").i = mr0.getB

            ' Volumes above 9 are clamped and logged.
            If Me.qi("AudVolume").i > 9 Then
                showErrMsg("Adjusting E5 volume")
                clsAppLogging.LogToFile(String.Format("Weird E5 volume ({0}:{1})" + vbCrLf, hexArr(memLock.lockSN), Me.qi("AudVolume").i), clsAppLogging.SOURCE_APP.LockServ)
                Me.qi("AudVolume").i = 9
            End If
            Me.qi("MaxPinTries").i = mr0.getB

            iparams = mr0.getB
            Me.qi("NoPinReq").i = iparams And 1
            Me.qi("DrawerAlarm").i = (iparams And 2) \ 2
            Me.qi("LockOnShake").i = (iparams And 4) \ 4
            Me.qi("PassageMode").i = (iparams And 8) \ 8
            ' Latch2Mode comes from bit 0x10 as 1 or 2. It becomes 3 when RequireCanOpen is set,
            ' and is set to 0 further down when the latch byte's high nibble is zero.
            Me.qi("LatchFunc").qi("Latch2Mode").i = 1 + ((iparams And &H10) \ &H10)
            Me.qi("UseCanOpen").i = (iparams And &H20) \ &H20
            Me.qi("RequireCanOpen").i = ((iparams And &H40) \ &H40)
            If Me.qi("RequireCanOpen").i > 0 Then Me.qi("LatchFunc").qi("Latch2Mode").i = 3
            Me.qi("SetupModeReadback").i = (iparams And &H80) \ &H80

            iparams = mr0.getB
            ' Scales 0 to 8 up to 0 to 99.
            iparams = CInt(iparams * 12.375)
            Me.qi("TiltSens").i = iparams

            iparams = mr0.getUI
            If iparams = &HFFFF Then iparams = -1
            Me.qi("LockOpenTime").i = iparams

            iparams = mr0.getB
            ' CardAccessType is rebuilt on every import: a fixed Keypad entry plus one entry for
            ' the reader code.
            Me.qi("CardAccessType").ZAP()
            Me.qi("CardAccessType").qi("KBD").st = "Keypad"
            Me.qi("CardAccessType").qi(readerType(iparams)).st = readerDescription(iparams)
            iparams = mr0.getB
            Me.qi("LatchFunc").qi("Latch1").i = iparams And &HF
            Me.qi("LatchFunc").qi("Latch2").i = (iparams \ &H10) And &HF
            If (iparams < &H10) Then
                Me.qi("LatchFunc").qi("Latch2Mode").i = 0
            End If

            Me.qi("TiltAlarmTime").i = mr0.getUI
            Me.qi("DrawerAlarmTime").i = mr0.getUI


            ' Display byte: bit 0x80 is AmPm, bit 0x40 selects Fahrenheit units, and the low five
            ' bits are DateStyle.
            iparams = mr0.getB
            If (iparams And &H80) <> 0 Then
                Me.qi("DispOptions").qi("AmPm").i = 1
            Else
                Me.qi("DispOptions").qi("AmPm").i = 0
            End If
            Me.qi("DispOptions").qi("DateStyle").i = iparams And &H1F

            If (iparams And &H40) <> 0 Then
                Me.qi("TempList").qi("Units").st = "F"
            Else
                Me.qi("TempList").qi("Units").st = "C"
            End If

            Me.qi("DispOptions").qi("Brightness").i = mr0.getB
            Me.qi("DispOptions").qi("Contrast").i = mr0.getB

            ' Sound byte: bit 0x01 is the alarm, 0x02 the chirp and 0x04 the break-in alarm, and
            ' the whole byte is also kept in Enables.
            iparams = mr0.getB
            If (iparams And &H1) <> 0 Then
                Me.qi("TempList").qi("AlarmEnabled").i = 1
            Else
                Me.qi("TempList").qi("AlarmEnabled").i = 0
            End If
            If (iparams And &H2) <> 0 Then
                Me.qi("TempList").qi("ChirpEnabled").i = 1
            Else
                Me.qi("TempList").qi("ChirpEnabled").i = 0
            End If
            Me.qi("DoorAlarm").qi("BreakIn").i = (iparams And &H4) \ &H4
            Me.qi("TempList").qi("Enables").i = iparams

            ' The extended section starts with a length byte and a check byte equal to the length
            ' Xor 0xA5. On a mismatch the length is set to the current position, so every nested
            ' read below fails its size test. Each group is read only when enough bytes remain
            ' before that length, so a shorter record yields only the groups it holds.
            Dim mp1 As Integer = mr0.getB
            iparams = mr0.getB
            If iparams <> (mp1 Xor &HA5) Then mp1 = mr0.ptr
            If (mr0.ptr + 6 <= mp1) Then
                Dim long1, long2 As Integer
                long1 = mr0.getUI
                long2 = mr0.getUI
                ' The first word is the supervisor mask and the second the user mask, in the order
                ' exportE5ToMem writes them.
                makePermissions(Me.qi("TempList"), long2, long1)
                iparams = mr0.getB
                Me.qi("TempList").qi("AlarmVolume").i = iparams
                iparams = mr0.getB
                Me.qi("TempList").qi("ChirpVolume").i = iparams And &HF
                Me.qi("TempList").qi("ChirpEscalate").i = (iparams >> 4) And &HF
                If (mr0.ptr + 4 <= mp1) Then
                    Me.qi("TempList").qi("AlarmDelay").i = mr0.getUI
                    Me.qi("TempList").qi("AlarmTime").i = mr0.getUI
                    If (mr0.ptr + 2 <= mp1) Then
                        Me.qi("Voltage").i = mr0.getB
                        iparams = mr0.getB
                        Me.qi("PwrSave").i = iparams And 1
                        Me.qi("LowBattProt").i = (iparams And 2) \ 2
                        Me.qi("DoorAlarm").qi("AuxSwitch").i = (iparams And 4) \ 4
                        Me.qi("TempLock").i = (iparams And 16) \ 16
                        Me.qi("NetworkLock").i = ((Not iparams) And 32) \ 32
                        If mr0.ptr + 4 <= mp1 Then
                            Me.qi("DoorAlarm").qi("Ajar").i = mr0.getUI
                            Me.qi("DoorAlarm").qi("DoorVolume").i = mr0.getB
                            Me.qi("DoorAlarm").qi("BreakinVolume").i = mr0.getB
                            Dim hr, mn As Integer
                            hr = mr0.getB
                            mn = mr0.getB
                            If hr > 24 Then
                                Me.qi("Galletec").qi("TimeSpecific").i = -1
                            Else
                                ' An hour above 24 means unset and gives -1; otherwise the value
                                ' is minutes of the day.
                                Me.qi("Galletec").qi("TimeSpecific").i = hr * myE5RecLength + mn
                            End If
                            Me.qi("Galletec").qi("RelockWarn").i = mr0.getUI
                        End If
                    End If
                End If
            End If

            Dim lockStatPage As Integer
            lockStatPage = memLock.findFParamPage(1)
            If lockStatPage < 0 Then Throw (New jxErr("Can't find statparam page!"))
            ' Statparam: key and card lockout times sit at offsets 4 and 8. From offset 12 come
            ' the temperature limits and the two log intervals the export writes, with the
            ' intervals multiplied back by 15.
            Dim mr1 As New datRW(memLock.pages(lockStatPage).dat)
            mr1.getB()

            mr1.Seek(4)
            Me.qi("Stat").qi("KeyLockoutTime").i = mr1.getSL
            Me.qi("Stat").qi("CardLockoutTime").i = mr1.getSL
            Me.qi("TempList").qi("MinK").i = mr1.getUI
            Me.qi("TempList").qi("MaxK").i = mr1.getUI
            Me.qi("TempList").qi("LogFreqIn").i = mr1.getUI * 15
            Me.qi("TempList").qi("LogFreqOut").i = mr1.getUI * 15

            lockStatPage = memLock.findFParamPage(2)
            If lockStatPage < 0 Then Throw (New jxErr("Can't find lanparam page!"))
            ' Lanparam bytes: 0 version, 1 retries left, 2 retry count, 4 next big try, 8 next
            ' retry, 12 failure repeat, 16 retry repeat, 20 success repeat.
            Me.qi("LanTimes").qi("VerInfo").i = memLock.pages(lockStatPage).dat(0)
            Me.qi("Stat").qi("LanRetriesLeft").i = memLock.pages(lockStatPage).dat(1)
            Me.qi("LanTimes").qi("RetryCount").i = memLock.pages(lockStatPage).dat(2)
            Me.qi("Stat").qi("LanNextBigTry").i = getSL(memLock.pages(lockStatPage).dat, 4)
            Me.qi("Stat").qi("LanNextRetry").i = getSL(memLock.pages(lockStatPage).dat, 8)
            Me.qi("LanTimes").qi("FailureRepeat").i = getSL(memLock.pages(lockStatPage).dat, 12)
            Me.qi("LanTimes").qi("RetryRepeat").i = getUI(memLock.pages(lockStatPage).dat, 16)
            Me.qi("LanTimes").qi("SuccessRepeat").i = getSL(memLock.pages(lockStatPage).dat, 20)
        End With

        ' DEFAULT's reminders are copied up to lock-level Reminders, reversing the export, and the
        ' DEFAULT entry is then emptied.
        If Me.qi("Users").qi("DEFAULT").Contains("Reminders") Then
            addList("Reminders", Me.qi("Users").qi("DEFAULT").qi("Reminders"))
        End If
        Me.qi("Users").qi("DEFAULT").ZAP()
        Me.qi("Users").needsCleaning = True
        Me.qi("Users").checkClean()

        ' If we have a valid lastCommType, set it
        If Not String.IsNullOrEmpty(memLock.lastCommType) Then Me.qi("Stat").qi("LastCommType").st = memLock.lastCommType

        frmWait.updateMsg(0, -1)
    End Sub


    ''' <summary>
    ''' Turns z-form PIN text of 17 characters into the nine bytes stored in a user record. The text
    ''' gets a 01 byte appended and is decrypted with the fixed hex key. It then goes through four
    ''' skipjack_encrypt passes keyed by a ten-byte array of the user's credential with a counter 0
    ''' to 3 at index 8, which ties the PIN to that credential. Byte 8 is set to 2 before lock
    ''' encryption, and pinToString accepts only that marker.
    ''' </summary>
    Public Shared Function stringToPin(st As String, cred() As Byte, lockPW() As Byte) As Byte()
        Dim tmp(9) As Byte
        Dim tmp2() As Byte = Nothing
        If (st Is Nothing) OrElse (st.Length <> 17) Then Return Nothing
        If (st(0) = "z") Then
            tmp2 = HexToArr(st.Substring(1) + "01")
            skipjack_decrypt(tmp2, 0, HexToArr("4265726E616465747465"), 0)
            Array.Copy(cred, tmp, 8)
            For i As Integer = 0 To 3
                tmp(8) = byt(i)
                skipjack_encrypt(tmp2, 0, tmp, 0)
            Next
            tmp2(8) = 2
            tmp2 = encryptedCredential(lockPW, tmp2)
        End If
        Return tmp2
    End Function

    ''' <summary>
    ''' Inverse of stringToPin, applied only when the marker byte is 2. It removes the lock
    ''' encryption, undoes the four credential-keyed passes with the counter running from 3 down to
    ''' 0, and resets the marker to 1. The result is encrypted with the fixed key and returned as z
    ''' plus hex of the first eight bytes. Any other marker returns Nothing, and the input is cloned
    ''' so the caller's bytes stay unchanged.
    ''' </summary>
    Public Shared Function pinToString(ipin() As Byte, cred() As Byte, lockPW() As Byte) As String
        Dim tmp(9) As Byte
        Dim pin() As Byte = CType(ipin.Clone(), Byte())
        Dim res As String

        If (pin(8) = 2) Then
            pin = decryptedCredential(lockPW, pin)
            Array.Copy(cred, tmp, 8)
            For i As Integer = 3 To 0 Step -1
                tmp(8) = byt(i)
                skipjack_decrypt(pin, 0, tmp, 0)
            Next
            pin(8) = 1
            skipjack_encrypt(pin, 0, HexToArr("4265726E616465747465"), 0)
            res = "z" + hexArr(pin, 0, 8)
        Else
            res = Nothing
        End If
        Return res
    End Function

    ''' Read the data from a clsMemLock into "this" structure
    Public Sub importFromMem(theMemLock As clsMemLock)
        ' Dispatches on the layout byte structInfo(0): 1 goes to importSnap5FromMem, 3 goes to
        ' importE5FromMem, and any other value raises jxErr.
        If theMemLock.structInfo(0) = 1 Then
            importSnap5FromMem(theMemLock)
        ElseIf theMemLock.structInfo(0) = 3 Then
            importE5FromMem(theMemLock)
        Else
            Throw New jxErr("Attempt to import unknown lock type (" + theMemLock.structInfoText + ")")
        End If
        Return
    End Sub


    ''' <summary>
    ''' Rebuilds this tree from a Snap5-layout image, and every user page of type 3 becomes a user.
    ''' Unlike E5, each user takes a whole page at uZoneStart + i. Name segments and name text are
    ''' zero-terminated strings at offsets within that page, reminder texts carry a segment string
    ''' before the text, and the volume limit is 99. The parameter pages are read as in
    ''' importE5FromMem but with fewer fields.
    ''' </summary>
    Private Sub importSnap5FromMem(memLock As clsMemLock)

        Dim sbDebug As New System.Text.StringBuilder

        frmWait.updateMsg("Mem->Logical")
        Me.ZAP()
        With memLock
            lockSN = hexArr(.lockSN, 0, 8)
            Me.qi("lockPW").st = "zz"


            ' Handle all the users
            For i As Integer = 0 To .numUsers - 1
                Dim uStat As Byte
                Dim rsth(), rstl() As UShort
                Dim relockTime As Integer
                Dim accessLevel, userFlags As Byte
                Dim cred() As Byte
                Dim pin(8) As Byte
                Dim longCanOpen As Long
                Dim nameKey As String
                Dim mp As clsMemLock.memPage

                mp = memLock.pages(i + memLock.uZoneStart)
                If mp.blockType = 3 Then
                    Dim mr, mr2 As datRW
                    Dim snapGrp As String
                    Dim ns As String

                    ' We've got a lock
                    mr = New datRW(mp.dat)
                    cred = mr.getBA(8) ' Bytes 0-7
                    nameKey = CredToString(cred, memLock.lockPW)
                    ' If it's the DEFAULT user (slot 0) use "DEFAULT" as login name
                    If (i = 0) Then nameKey = "DEFAULT"
                    Dim theUser As jCol
                    theUser = Me.qi("Users").qi(nameKey).mk
                    uStat = mr.getB 'Status byte (version)
                    accessLevel = mr.getB ' Access level byte
                    userFlags = mr.getB ' User flags byte
                    pin(8) = mr.getB
                    longCanOpen = mr.getUL
                    mr.readBA(pin, 0, 8) ' Pin first part
                    rsth = mr.getIA(7)
                    rstl = mr.getIA(7)

                    relockTime = mr.getUI
                    mr.getUI()
                    ' Offsets of the name-segment and name strings within the user's own page; 0
                    ' means none.
                    Dim strPtr As Integer = mr.getUI
                    If strPtr > 0 Then
                        mr2 = New datRW(mp.dat, strPtr)
                        snapGrp = mr2.getZS
                    Else
                        snapGrp = ""
                    End If

                    strPtr = mr.getUI
                    If (strPtr > 0) Then
                        mr2 = New datRW(mp.dat, strPtr)
                        ns = mr2.getZS
                    Else
                        ns = ""
                    End If

                    ' The reminder list is reached directly at page begRef, offset strPtr, without
                    ' the extra entry lookup that E5 uses.
                    Dim begRef As Integer = mr.getUI
                    strPtr = mr.getUI
                    theUser.qi("Slot").i = i
                    theUser.qi("Version").i = uStat
                    theUser.qi("AccessLevel").i = accessLevel
                    theUser.qi("Flags").i = userFlags
                    theUser.qi("PassageMode").i = (userFlags \ &H1) And &H1
                    theUser.qi("RelockTime").i = relockTime
                    theUser.qi("NameSegs").st = snapGrp
                    theUser.qi("NameText").st = ns

                    ' add the openList information
                    For ii As Integer = 1 To 32
                        If (longCanOpen And &H1) > 0 Then
                            theUser.qi("CanOpen").qi("L" + ii.ToString).i = 1
                        End If
                        longCanOpen = longCanOpen \ 2
                    Next


                    If (pin(8) <> 0) Then
                        theUser.qi("Pin").st = pinToString(pin, cred, memLock.lockPW)
                    End If
                    For j As Integer = 0 To 6
                        If rsth(j) < 4799 Then
                            rsth(j) += CUShort(rsth(j) \ myE5RecLength * 40)
                        End If
                        theUser.qi("TimeRest").qi("D" + j.ToString).st = String.Format("{0:00000000}", (rsth(j) * 10000 + rstl(j)))
                    Next
                    If begRef > 0 Then
                        mr2 = New datRW(memLock.pages(begRef).dat, strPtr)
                        Dim br As datRW
                        Do
                            Dim nTime As String
                            Dim snapvseg As String
                            Dim remText As String
                            Dim ofs As Integer
                            Dim subRef As Integer
                            nTime = mr2.getZS
                            If nTime.Length = 0 Then Exit Do
                            nTime = modTimeConvert.ReminderTimeBinToText(nTime)
                            subRef = mr2.getUI
                            ofs = mr2.getB
                            ' Each reminder entry's first word locates two zero-terminated
                            ' strings: the segment form, then the text.
                            br = New datRW(memLock.pages(subRef).dat, ofs)
                            ofs = br.getUI
                            br.Seek(ofs)
                            snapvseg = br.getZS
                            remText = br.getZS
                            theUser.qi("Reminders").qi(nTime + ":" + remText).qi("SnapVSegs").st = snapvseg
                        Loop
                    End If

                    ' Read the user's header in
                    Dim uPw As Integer
                    Dim n As Integer
                    uPw = i \ (memLock.dataSize \ 16) + memLock.ffUTStart
                    n = memLock.findFParamPage(uPw)
                    If n <= 0 Then Throw New jxErr("F page missing?" + uPw.ToString)
                    mr = New datRW(memLock.pages(n).dat, (i * 16) Mod memLock.dataSize)
                    theUser.qi("Stat").qi("LockoutTime").i = mr.getSL
                    theUser.qi("Stat").qi("LastAccess").i = mr.getSL
                    theUser.qi("Stat").qi("BadTries").i = mr.getB

                    theUser = Nothing
                End If
            Next i
            Me.qi("Stat").qi("writeCount").i = CInt(.writeCount)
            Dim n2 As Integer
            n2 = memLock.findSysParamPage
            If (n2 < 0) Then Throw (New jxErr("Can't find sysparam page!"))
            Me.qi("verInfo").qi("romVersion").st = memLock.romVersion
            Me.qi("verInfo").qi("sysParamVer").i = memLock.pages(n2).dat(0)
            Me.qi("featureByte").i = memLock.pages(n2).dat(1)
            Me.qi("Stat").qi("changeSeed").i = getSL(memLock.pages(n2).dat, 4)
            Me.qi("Stat").qi("totalAccess").i = getSL(memLock.pages(n2).dat, 8)
            ' Now handle the lockparam page
            n2 = memLock.findFParamPage(0)
            If (n2 < 0) Then Throw (New jxErr("Can't find lockparam page!"))
            Dim mr0 As New datRW(memLock.pages(n2).dat, 0)
            Me.qi("verInfo").qi("lockParamVer").i = mr0.getB
            Dim iparams As Integer
            iparams = mr0.getB
            Me.qi("Time").qi("TimeZone").i = (iparams And &H7F) - 12
            Me.qi("Time").qi("UseDST").i = (iparams And &H80) >> 7

            Me.qi("Time").qi("FirstSpring").i = mr0.getB 'month
            Me.qi("Time").qi("LastFall").i = mr0.getB 'month

            Me.qi("badKeyPenalties").qi("Count").i = mr0.getUI
            Me.qi("badKeyPenalties").qi("BaseTime").i = mr0.getUI
            Me.qi("badKeyPenalties").qi("Penalty").i = mr0.getUI
            Me.qi("badCardPenalties").qi("Count").i = mr0.getUI
            Me.qi("badCardPenalties").qi("BaseTime").i = mr0.getUI
            Me.qi("badCardPenalties").qi("Penalty").i = mr0.getUI
            Me.qi("badPinPenalties").qi("Count").i = mr0.getUI
            Me.qi("badPinPenalties").qi("BaseTime").i = mr0.getUI
            Me.qi("badPinPenalties").qi("Penalty").i = mr0.getUI

            Me.qi("AudVolume").i = mr0.getB

            ' Volumes above 99 are clamped and logged.
            If Me.qi("AudVolume").i > 99 Then
                showErrMsg("Adjusting Snap5 volume")
                clsAppLogging.LogToFile(String.Format("Weird volume ({0}:{1})" + vbCrLf, hexArr(memLock.lockSN), Me.qi("AudVolume").i), clsAppLogging.SOURCE_APP.LockServ)
                Me.qi("AudVolume").i = 99
            End If

            Me.qi("MaxPinTries").i = mr0.getB

            iparams = mr0.getB
            Me.qi("NoPinReq").i = iparams And 1
            Me.qi("DrawerAlarm").i = (iparams And 2) \ 2
            Me.qi("LockOnShake").i = (iparams And 4) \ 4
            Me.qi("PassageMode").i = (iparams And 8) \ 8
            Me.qi("UseCanOpen").i = (iparams And &H20) \ &H20
            Me.qi("SetupModeReadback").i = (iparams And &H80) \ &H80

            iparams = mr0.getB
            iparams = CInt(iparams * 12.375)
            Me.qi("TiltSens").i = iparams

            iparams = mr0.getUI
            If iparams = &HFFFF Then iparams = -1
            Me.qi("LockOpenTime").i = iparams

            iparams = mr0.getB
            Me.qi("CardAccessType").ZAP()
            Me.qi("CardAccessType").qi("KBD").st = "Keypad"
            Me.qi("CardAccessType").qi(readerType(iparams)).st = readerDescription(iparams)

            ' The latch byte is read only to move past it.
            iparams = mr0.getB
            Me.qi("TiltAlarmTime").i = mr0.getUI
            Me.qi("DrawerAlarmTime").i = mr0.getUI


            Dim lockStatPage As Integer
            lockStatPage = memLock.findFParamPage(1)
            If lockStatPage < 0 Then Throw (New jxErr("Can't find statparam page!"))
            Me.qi("verInfo").qi("lockParamVer").i = memLock.pages(lockStatPage).dat(0)
            Me.qi("Stat").qi("KeyLockoutTime").i = getSL(memLock.pages(lockStatPage).dat, 4)
            Me.qi("Stat").qi("CardLockoutTime").i = getSL(memLock.pages(lockStatPage).dat, 8)

            lockStatPage = memLock.findFParamPage(2)
            If lockStatPage < 0 Then Throw (New jxErr("Can't find lanparam page!"))
            Me.qi("LanTimes").qi("VerInfo").i = memLock.pages(lockStatPage).dat(0)
            Me.qi("Stat").qi("LanRetriesLeft").i = memLock.pages(lockStatPage).dat(1)
            Me.qi("LanTimes").qi("RetryCount").i = memLock.pages(lockStatPage).dat(2)
            Me.qi("Stat").qi("LanNextBigTry").i = getSL(memLock.pages(lockStatPage).dat, 4)
            Me.qi("Stat").qi("LanNextRetry").i = getSL(memLock.pages(lockStatPage).dat, 8)
            Me.qi("LanTimes").qi("FailureRepeat").i = getSL(memLock.pages(lockStatPage).dat, 12)
            Me.qi("LanTimes").qi("RetryRepeat").i = getUI(memLock.pages(lockStatPage).dat, 16)
            Me.qi("LanTimes").qi("SuccessRepeat").i = getSL(memLock.pages(lockStatPage).dat, 20)
        End With

        If Me.qi("Users").qi("DEFAULT").Contains("Reminders") Then
            addList("Reminders", Me.qi("Users").qi("DEFAULT").qi("Reminders"))
        End If
        Me.qi("Users").qi("DEFAULT").ZAP()
        Me.qi("Users").needsCleaning = True
        Me.qi("Users").checkClean()

        ' If we have a valid lastCommType, set it
        If Not String.IsNullOrEmpty(memLock.lastCommType) Then Me.qi("Stat").qi("LastCommType").st = memLock.lastCommType

        frmWait.updateMsg(0, -1)
    End Sub


    Public Shared Function exportToMem(oldMemLock As clsMemLock, lgLock As jcLock) As clsMemLock

        ' Create new memlock to hold the info
        If oldMemLock.structInfo(0) = 1 Then
            ' Same layout dispatch as importFromMem.
            Return exportSnap5ToMem(oldMemLock, lgLock)
        ElseIf oldMemLock.structInfo(0) = 3 Then
            Return exportE5ToMem(oldMemLock, lgLock)
        Else
            Throw New jxErr("Attempt to export to unknown lock type (" + oldMemLock.structInfoText + ")")
        End If
    End Function

    ''' <summary>
    ''' Builds a Snap5-layout image. During slot assignment, each user page's block type serves as
    ''' the occupancy map, with 0xFF for free and 3 for taken. Reminder texts go into 0x20 pages
    ''' with 2-byte entries, and each user's date list goes inline in the user page or into a 0x21
    ''' overflow page. The parameter pages and per-user pointers are rewritten as in exportE5ToMem.
    ''' </summary>
    Public Shared Function exportSnap5ToMem(oldMemLock As clsMemLock, lgLock As jcLock) As clsMemLock

        Dim retLock As clsMemLock = CType(oldMemLock.Clone, clsMemLock)
        lgLock = lgLock.clone
        ' If we're changing from an E5 to an S5, some users will have different slot assignments. Take care of that now

        For Each usr As jCol In lgLock.qi("Users")
            usr.qi("Slot").i = -1
        Next
        Dim userSlots As New Dictionary(Of String, Integer)
        ' We want to assign slots to all of our users, but "preserve" any users already assigned.
        userSlots.Add("DEFAULT", 0)
        lgLock.qi("Users").mk().qi("DEFAULT").ZAP()
        lgLock.qi("Users").qi("DEFAULT").addList("Reminders", lgLock.qi("Reminders"))
        lgLock.qi("Users").qi("DEFAULT").qi("AccessLevel").i = 0

        ' One record per page: the credential is the first eight bytes of the page, so the whole
        ' page array is passed to CredToString.
        For j As Integer = 1 To retLock.numUsers - 1
            With retLock.pages(j + retLock.uZoneStart)
                If .blockType = 3 Then
                    ' Only consider user records that are actually currently used
                    Dim credString As String = CredToString(.dat, retLock.lockPW)
                    If Not (userSlots.ContainsKey(credString)) Then userSlots.Add(credString, j)
                End If
            End With
        Next

        ' Mark all user pages as free
        For j As Integer = 0 To retLock.numUsers - 1
            ' Every user page is marked free, and pages are reclaimed below as slots are handed
            ' out.
            retLock.pages(j + retLock.uZoneStart).blockType = 255
        Next

        ' Clear out all FC bits for every user.
        Dim pnum As Integer
        For p As Integer = 0 To retLock.ffUTCount - 1
            pnum = retLock.findFParamPage(p + retLock.ffUTStart)
            If (pnum < 0) Then Throw New jxErr("Missing F page in UT clear" + p.ToString)
            Array.Clear(retLock.pages(pnum).dat, 0, retLock.dataSize - 1)
        Next

        ' First, go through the users we already have, and reserve their slots
        For Each usr As jCol In lgLock.qi("Users")
            ' First pass: users already on the lock reserve their old page when it is still free.
            ' Their Slot stays -1 here; the last pass finds the same slot in userSlots and records
            ' it.
            If (usr.Contains("AccessLevel")) Then
                With usr
                    Dim theSlot As Integer
                    If (userSlots.TryGetValue(.name, theSlot)) AndAlso (theSlot > 0) Then
                        If ((theSlot < retLock.numUsers) AndAlso (retLock.pages(retLock.uZoneStart + theSlot).blockType = &HFF)) Then
                            ' The slot is available
                            retLock.pages(theSlot + retLock.uZoneStart).blockType = 3
                        Else
                            ' Something bad happened.
                            .qi("Slot").i = -1
                        End If
                    End If
                End With
            End If
        Next usr
        Dim newSlot As Integer
        For Each usr As jCol In lgLock.qi("Users")
            If (usr.Contains("AccessLevel")) Then
                With usr
                    If Not (userSlots.ContainsKey(.name)) Then
                        Dim theSlot As Integer = .qi("Slot").i(-1)
                        If theSlot > 0 Then
                            If (theSlot < retLock.numUsers) AndAlso (retLock.pages(retLock.uZoneStart + theSlot).blockType = &HFF) Then
                                retLock.pages(theSlot + retLock.uZoneStart).blockType = 3
                            Else
                                .qi("Slot").i = -1
                            End If
                        End If
                    End If
                End With
            End If
        Next usr

        ' Then, go through every user we haven't seen yet and assign the next available slot to that user
        newSlot = retLock.uZoneStart
        ' Last pass: any user with Slot -1 takes its userSlots entry if it has one, so DEFAULT
        ' gets 0, and otherwise the next free page. Counting starts at uZoneStart + 1, so slot 0
        ' is not handed out here. When no free page is left, Slot stays -1 and the user is not
        ' written.
        For Each usr As jCol In lgLock.qi("Users")
            If (usr.Contains("AccessLevel")) Then
                With usr
                    Dim theSlot As Integer = .qi("Slot").i(-1)
                    Dim theName As String
                    If theSlot < 0 Then
                        theName = .name
                        ' It wasn't already set
                        If Not (userSlots.TryGetValue(theName, theSlot)) Then
                            ' It wasn't somewhere else either. Put it at the next available space
                            Do
                                newSlot = newSlot + 1
                            Loop While (newSlot < retLock.uZoneStart + retLock.numUsers) And (retLock.pages(newSlot).blockType <> &HFF)

                            If newSlot < retLock.uZoneStart + retLock.numUsers Then
                                theSlot = newSlot - retLock.uZoneStart
                            Else
                                theSlot = -1
                            End If
                        End If
                        .qi("Slot").i = theSlot
                        If theSlot >= 0 Then
                            retLock.pages(theSlot + retLock.uZoneStart).blockType = 3
                        End If
                    End If
                End With
            End If
        Next usr

        ' Find space for all new log entries (log data should be identical now
        Dim oldLogDic As New Dictionary(Of Integer, Integer)
        ' Maps the owner word of each 0x21 overflow page in the old image, which is the owning
        ' user's page number, to that page, so an unchanged overflow list can keep its page.
        For i As Integer = retLock.lZoneStart To retLock.lzoneEnd - 1
            If oldMemLock.pages(i).blockType = 33 Then
                Dim lbs As Integer
                lbs = getUI(oldMemLock.pages(i).dat, 0)
                If Not (oldLogDic.ContainsKey(lbs)) Then oldLogDic.Add(lbs, i)
            End If
        Next

        Dim mDic As New Dictionary(Of String, lockDataRef)
        Dim lpaiSearch As New lpaiSearchInfo(retLock)
        retLock.lockSN = CType(oldMemLock.lockSN.Clone, Byte())
        retLock.lockPW = CType(oldMemLock.lockPW.Clone, Byte())
        ' Indexes existing 0x20 text pages. Each 2-byte entry points to a segment string and a
        ' text string, and the key joins them with a null. The first occurrence of a key wins, and
        ' a zero entry ends the table.
        For i As Integer = retLock.lZoneStart To retLock.lzoneEnd - 1
            If retLock.pages(i).blockType = 32 Then
                Dim hold() As Byte
                hold = retLock.pages(i).dat
                Dim md As New datRW(hold)
                Dim ptr, len As Integer
                ptr = 0
                Do
                    md.Seek(ptr)
                    len = md.getUI
                    If len = 0 Then Exit Do
                    md.Seek(len)
                    Dim key As String
                    key = md.getZS + vbNullChar + md.getZS
                    If Not mDic.ContainsKey(key) Then
                        Dim hold2 As lockDataRef
                        hold2 = New lockDataRef
                        hold2.pagenum = i
                        hold2.pageofs = ptr
                        mDic.Add(key, hold2)
                    End If
                    ptr = ptr + 2
                Loop
            End If
        Next

        ' Kind of a hack. Rebuild Reminder list for each user

        For Each usr As jCol In lgLock.qi("Users")
            If (usr.Contains("AccessLevel")) Then
                With usr
                    If ((.qi("Slot").i >= 0) AndAlso (.Contains("Reminders"))) Then
                        For Each rmd As jCol In .qi("Reminders")
                            Dim tlRef As lockDataRef = Nothing
                            Dim tlStartPos As Integer = InStr(rmd.name, ":")
                            ' The key is the segment form, a null, then the text. Missing
                            ' SnapVSegs are made from the text with makeSegs, the same way the
                            ' record writer below rebuilds the key.
                            Dim nsRef As String = Mid(rmd.name, tlStartPos + 1)
                            Dim ncRef As String = rmd.qi("SnapVSegs")("")
                            If (ncRef = "") Then ncRef = modSegConvert.makeSegs(nsRef)
                            ncRef = ncRef + vbNullChar + nsRef
                            If Not (mDic.TryGetValue(ncRef, tlRef)) Then
                                tlRef = New lockDataRef
                                tlRef.pagenum = -1
                                tlRef.useCount = 0
                                mDic.Add(ncRef, tlRef)
                            End If
                            tlRef.useCount = tlRef.useCount + 1
                        Next
                    End If
                End With
            End If
        Next usr

        ' OK, now add space to the new system for one "ncmsg" entry for every different reminder text
        Dim currentBlock As Integer
        ' Same packing as placeDataBlocks, but with 2-byte entries holding only the text offset,
        ' block type 0x20, and an explicit zero terminator after the copied text; the free-space
        ' test still keeps four bytes clear for the next entry.
        Dim freeInCurrentBlock As Integer
        Dim pageOffset As Integer
        freeInCurrentBlock = 0
        pageOffset = 0
        For Each kvp As KeyValuePair(Of String, lockDataRef) In mDic
            If (kvp.Value.useCount > 0) Then
                If kvp.Value.pagenum < 0 Then
                    Dim len As Integer = kvp.Key.Length + 1
                    If len >= 480 Then
                        len = 480
                    End If
                    ' Do we have space here for another item?
                    freeInCurrentBlock = freeInCurrentBlock - len
                    If (pageOffset + 4 > freeInCurrentBlock) Then
                        ' No; need to create a new block
                        currentBlock = lpaiSearch.allocBlock
                        pageOffset = 0
                        freeInCurrentBlock = retLock.dataSize - len
                        Array.Clear(retLock.pages(currentBlock).dat, 0, retLock.dataSize)
                    End If
                    ' At this point, put the ncmsg text in that block, and put the pointer in the tl block
                    With retLock.pages(currentBlock)
                        .blockType = &H20
                        putUI(.dat, pageOffset, freeInCurrentBlock)
                        For i As Integer = 0 To (len - 2)
                            .dat(freeInCurrentBlock + i) = byt(kvp.Key(i))
                        Next
                        .dat(freeInCurrentBlock + len - 1) = 0
                        ' Show that we've already reserved this data at a given location
                        kvp.Value.pagenum = currentBlock
                        kvp.Value.pageofs = pageOffset
                        pageOffset = pageOffset + 2
                    End With
                    kvp.Value.useCount = kvp.Value.useCount + 1
                End If
                ' Every used text, new or already on the lock, is registered so its page survives
                ' the final cleanup.
                lpaiSearch.addBlockReference(kvp.Value.pagenum, kvp.Value)
            End If
        Next kvp

        For Each usr As jCol In lgLock.qi("Users")
            If (usr.Contains("AccessLevel")) Then
                With usr
                    ' Some credentials need to be represented as ASCII text
                    Dim cred As Byte()
                    ' stringToCred uses the old image's password, which the clone kept.
                    cred = stringToCred(.name, oldMemLock.lockPW)
                    If (.qi("Slot").i >= 0) Then
                        ' If the user has no RDU data, just use nulls
                        Dim mdS As New StringBuilder
                        ' Put all the reminders data into memMemList
                        If .Contains("Reminders") Then
                            ' The date list is built as in exportE5ToMem: binary time, null, text
                            ' page and entry offset for each reminder. Items beyond dataSize - 9
                            ' are dropped, and a closing null is added after the loop.
                            For Each rmd As jCol In .qi("Reminders")
                                Dim nsRef As String
                                Dim tlStartPos As Integer = InStr(rmd.name, ":")
                                Dim ncRef As String
                                Dim ncRef2 As String
                                nsRef = Mid(rmd.name, tlStartPos + 1)
                                ncRef2 = modTimeConvert.ReminderTimeTextToBin(Left(rmd.name, tlStartPos - 1))
                                ' Now "ncRef2" holds the month, day, and time for the reminder.
                                If (ncRef2.Length + mdS.Length < retLock.dataSize - 9) Then
                                    mdS.Append(ncRef2)
                                    mdS.Append(vbNullChar)
                                    ncRef = rmd.qi("SnapVSegs")("")
                                    If (ncRef = "") Then ncRef = modSegConvert.makeSegs(nsRef)
                                    Dim uLoc As lockDataRef
                                    uLoc = mDic(ncRef + vbNullChar + nsRef)
                                    mdS.Append(packuistring(uLoc.pagenum) + ChrW(uLoc.pageofs))
                                End If
                            Next
                        End If
                        mdS.Append(vbNullChar)

                        Dim newLogEntry As String
                        newLogEntry = mdS.ToString

                        ' Create a new block
                        Dim outPage As New clsMemLock.memPage
                        ' Fixed fields run from offset 0 to 64, and the strings written through
                        ' mw16 start at offset 80 of the same page. The fields are credential,
                        ' Version (default 1), access level, flags, PIN marker, CanOpen mask, PIN,
                        ' 14 time words, relock time and two skipped bytes. After them come the
                        ' offsets of the name segments and name, then the date-list page and
                        ' offset, as importSnap5FromMem reads them.
                        outPage.dat = New Byte(retLock.dataSize - 1) {}
                        Dim mw As New datRW(outPage.dat, 0)
                        Dim mw16 As New datRW(outPage.dat, 80)

                        Dim pin() As Byte = Nothing

                        If (.Contains("PIN")) Then
                            pin = stringToPin(.qi("PIN").st, cred, oldMemLock.lockPW)
                        End If
                        If pin Is Nothing Then ReDim pin(8)
                        mw.putBA(cred, 0, 8)
                        mw.putB(.qi("Version").i(1))
                        ' Severe quadword/word packing issue going on here
                        mw.putB(.qi("AccessLevel").i)

                        Dim trueflags As Integer
                        trueflags = .qi("Flags").i(0)
                        ' Preserve reserved bits for now.
                        If .qi("PassageMode").i(trueflags And 1) > 0 Then trueflags = trueflags Or 1 Else trueflags = trueflags And (Not 1)
                        ' Unlike E5, only PassageMode touches the flags here; the other bits pass
                        ' through from Flags.
                        mw.putB(trueflags)
                        mw.putB(pin(8))
                        ' Can open list
                        Dim canOpen As Long = 0
                        ' Same L32-to-L1 packing as the E5 writer.
                        If .Contains("CanOpen") Then
                            Dim tmp As Integer = 32
                            Do
                                canOpen = canOpen * 2
                                If (.qi("CanOpen").qi("L" + tmp.ToString).i(0) > 0) Then canOpen = canOpen Or &H1
                                tmp = tmp - 1
                            Loop While tmp >= 1
                        End If
                        mw.putL(canOpen)
                        mw.putBA(pin, 0, 8)

                        ' Time restrictions
                        Dim rsth() As UShort = New UShort(6) {}, rstl() As UShort = New UShort(6) {}

                        ' Same time handling as the E5 writer: only the start drops 40 per
                        ' hundred.
                        Dim ii As Integer = 0
                        Do
                            rsth(ii) = 0
                            rstl(ii) = 0
                            If (.Contains("TimeRest")) And (.qi("TimeRest").Contains("D" + ii.ToString)) Then
                                Dim rs As String
                                rs = .qi("TimeRest").qi("D" + ii.ToString).st
                                If Len(rs) = 8 Then
                                    rsth(ii) = CUShort(rs.Substring(0, 4))
                                    rstl(ii) = CUShort(rs.Substring(4, 4))
                                    ' If "special times" not allowed, adjust the time appropriately
                                    rsth(ii) = rsth(ii) - CUShort(rsth(ii) \ 100 * 40)
                                End If
                            End If
                            ii = ii + 1
                        Loop While ii <= 6
                        ' Write time restrictions start
                        For ii = 0 To 6
                            mw.putI(rsth(ii))
                        Next
                        ' Write time restriction end
                        For ii = 0 To 6
                            mw.putI(rstl(ii))
                        Next

                        Dim rltm As Integer
                        rltm = .qi("RelockTime").i(0)
                        If rltm < 0 Then rltm = &HFFFF
                        mw.putI(rltm)
                        mw.SkipOver(2)
                        ' With no NameText both string offsets are 0. Otherwise the makeSegs form
                        ' and then the name are appended to the string area, and their offsets are
                        ' stored.
                        If (Not .Contains("nameText")) OrElse (.qi("nameText").st.Length = 0) Then
                            mw.putI(0)
                        Else
                            Dim tns As String
                            tns = .qi("NameSegs")("")
                            tns = modSegConvert.makeSegs(.qi("NameText").st)
                            mw.putI(mw16.ptr)
                            mw16.putZS(tns)
                        End If
                        If (Not .Contains("nameText")) OrElse (.qi("nameText").st.Length = 0) Then
                            mw.putI(0)
                        Else
                            mw.putI(mw16.ptr)
                            mw16.putZS(.qi("nameText").st)
                        End If

                        ' Write the log entry
                        ' Allocate a fairly large textual block and put the atrocity in it.
                        If (newLogEntry.Length > 0) Then
                            ' A date list that fits after the strings is written inline and
                            ' recorded as the user's own page number plus the offset in that page.
                            ' Otherwise it goes to a 0x21 page whose first word names the owning
                            ' user page and whose list starts at offset 2.
                            If mw16.ptr + newLogEntry.Length + 1 <= retLock.dataSize Then
                                ' We've got enough room. Just write inline.
                                mw.putI(.qi("Slot").i + retLock.uZoneStart)
                                mw.putI(mw16.ptr)
                                mw16.putZS(newLogEntry)
                            Else
                                ' We DON'T have enough room.
                                Dim subPage As New clsMemLock.memPage
                                subPage.dat = New Byte(retLock.dataSize - 1) {}
                                Dim subPageNum As Integer = 0
                                Dim mw2 As New datRW(subPage.dat)
                                subPage.blockType = &H21
                                mw2.putI(.qi("Slot").i + retLock.uZoneStart)
                                mw2.putZS(newLogEntry)

                                ' If the old overflow page for this slot holds exactly the same
                                ' bytes, it is kept and registered as used. Otherwise writeCount
                                ' is 0 and a fresh log-zone block is allocated.
                                If oldLogDic.ContainsKey(.qi("Slot").i + retLock.uZoneStart) Then
                                    ' Try to overwrite old pages as available

                                    subPageNum = oldLogDic(.qi("Slot").i + retLock.uZoneStart)
                                    subPage.writeCount = retLock.pages(subPageNum).writeCount
                                    If (clsSyncMem.pagesDifferent(subPage, retLock.pages(subPageNum))) Then
                                        subPage.writeCount = 0
                                    Else
                                        Dim fudge As New lockDataRef
                                        fudge.pagenum = .qi("Slot").i + retLock.uZoneStart
                                        fudge.pageofs = 0
                                        lpaiSearch.addBlockReference(subPageNum, fudge)
                                    End If
                                End If
                                If (subPage.writeCount = 0) Then
                                    subPageNum = lpaiSearch.allocBlock
                                    retLock.pages(subPageNum) = subPage
                                End If
                                mw.putI(subPageNum)
                                mw.putI(2)
                            End If
                        Else
                            mw.putI(0)
                            mw.putI(0)
                        End If
                        outPage.blockType = &H3
                        ' Set the write count for the page, and overwrite the page only if not identical
                        ' (Note: record will always be "modified" if lastcallupdate=now())
                        outPage.writeCount = retLock.pages(.qi("Slot").i + retLock.uZoneStart).writeCount
                        If clsSyncMem.pagesDifferent(outPage, retLock.pages(.qi("Slot").i + retLock.uZoneStart)) Then
                            outPage.writeCount = 0
                            retLock.pages(.qi("Slot").i + retLock.uZoneStart) = outPage
                        End If

                        ' Read the user's temp area in
                        Dim lockStatPage As clsMemLock.memPage
                        lockStatPage = New clsMemLock.memPage
                        Dim pagenum As Integer
                        ' Same stat area addressing as the E5 writer.
                        pagenum = .qi("Slot").i \ (retLock.dataSize \ 16) + retLock.ffUTStart
                        Dim n As Integer
                        n = retLock.findFParamPage(pagenum)
                        If (n <= 0) Then Throw New jxErr("F page missing?" + .qi("Slot").i.ToString)
                        lockStatPage = retLock.pages(n)
                        If (lockStatPage.blockType <> &H2) Or (lockStatPage.param1 <> pagenum) Then
                            Throw New jxErr("F page block goofy?" + .qi("Slot").i.ToString)
                        End If
                        Dim mws As New datRW(lockStatPage.dat, (.qi("Slot").i * 16) Mod retLock.dataSize)
                        mws.putL(.qi("Stat").qi("LockoutTime").i(0))
                        mws.putL(.qi("Stat").qi("LastAccess").i(0))
                        mws.putB(.qi("Stat").qi("BadTries").i(0))
                    End If
                End With
            End If
        Next usr

        Dim lockParamPage As Integer
        lockParamPage = retLock.findFParamPage(0)
        If lockParamPage <= 0 Then Throw New jxErr("F page missing (lockparam)?")

        Dim mwg As New datRW(retLock.pages(lockParamPage).dat, 0)
        ' Version 1 marks this layout in the lockparam page.
        mwg.putB(1)
        Dim myTz As Integer
        myTz = (lgLock.qi("Time").qi("Timezone").i + 12) And &H1F
        If lgLock.qi("Time").qi("UseDST").i = 1 Then myTz = myTz + 128
        mwg.putB(myTz)

        mwg.putB(lgLock.qi("Time").qi("firstSpring").i)
        mwg.putB(lgLock.qi("Time").qi("lastFall").i)
        mwg.putI(lgLock.qi("badKeyPenalties").qi("Count").i)
        mwg.putI(lgLock.qi("badKeyPenalties").qi("BaseTime").i)
        mwg.putI(lgLock.qi("badKeyPenalties").qi("Penalty").i)
        mwg.putI(lgLock.qi("badCardPenalties").qi("Count").i)
        mwg.putI(lgLock.qi("badCardPenalties").qi("BaseTime").i)
        mwg.putI(lgLock.qi("badCardPenalties").qi("Penalty").i)
        mwg.putI(lgLock.qi("badPinPenalties").qi("Count").i)
        mwg.putI(lgLock.qi("badPinPenalties").qi("BaseTime").i)
        mwg.putI(lgLock.qi("badPinPenalties").qi("Penalty").i)
        mwg.putB(lgLock.qi("audVolume").i(1))
        mwg.putB(lgLock.qi("maxPinTries").i(&HFF))
        myTz = 0
        If (lgLock.qi("noPinReq").i(0) > 0) Then myTz = myTz Or 1
        If (lgLock.qi("drawerAlarm").i(0) > 0) Then myTz = myTz Or 2
        If (lgLock.qi("lockOnShake").i(0) > 0) Then myTz = myTz Or 4
        If (lgLock.qi("PassageMode").i(0) > 0) Then myTz = myTz Or 8
        If (lgLock.qi("UseCanOpen").i(0) > 0) Then myTz = myTz Or &H20
        If (lgLock.qi("SetupMode").i(0) > 0) Then myTz = myTz Or &H80
        mwg.putB(myTz)
        myTz = lgLock.qi("TiltSens").i(0)
        myTz = CInt(myTz / 99.0 * 8)
        If myTz < 0 Then myTz = 0
        If myTz > 99 Then myTz = 99
        mwg.putB(myTz)
        myTz = lgLock.qi("lockOpenTime").i
        If myTz > 65534 Then myTz = 65534
        If myTz < 0 Then myTz = 65535
        mwg.putI(myTz)
        ' The reader-type and latch bytes are left as they were.
        mwg.SkipOver(1)

        mwg.SkipOver(1)
        mwg.putI(lgLock.qi("TiltAlarmTime").i(0))
        mwg.putI(lgLock.qi("DrawerAlarmTime").i(0))

        Dim netParamPage As Integer
        netParamPage = retLock.findFParamPage(2)
        If netParamPage <= 0 Then Throw New jxErr("F page missing (netparam)?")
        Dim mws2 As New datRW(retLock.pages(netParamPage).dat, 0)
        mws2.putB(1) 'Version
        mws2.SkipOver(1) 'INFO (S17+)
        mws2.putB(lgLock.qi("LanTimes").qi("RetryCount").i(3))
        mws2.SkipOver(1) 'PCCount (S17+)
        mws2.SkipOver(4) 'subPage (S3-16)
        ' Offsets 4 to 11 are left untouched, so this layout does not change the next-connection
        ' time.
        mws2.SkipOver(4) 'shortUserDat (S3-16)
        mws2.putL(lgLock.qi("LanTimes").qi("FailureRepeat").i(3600))
        mws2.putI(lgLock.qi("LanTimes").qi("RetryRepeat").i(300))
        mws2.putI(lgLock.qi("LanTimes").qi("CommTimeout").i(45) * 16)
        mws2.putL(lgLock.qi("LanTimes").qi("SuccessRepeat").i(12 * 3600))

        ' Take care of user page block pointers
        Dim lastHCPage As Integer
        Dim newHCPage As Integer
        ' Per-user pointers as in the E5 writer: the first word of each type-3 user page, and 0
        ' for free pages.
        For n As Integer = 0 To retLock.numUsers - 1
            Dim lockStatPage As New clsMemLock.memPage
            newHCPage = n \ (retLock.dataSize \ 2) + retLock.ffHCStart
            If (newHCPage <> lastHCPage) Then
                Dim n2 As Integer = retLock.findFParamPage(newHCPage)
                If n2 <= 0 Then Throw New jxErr("F page missing?" + n.ToString)
                lockStatPage = retLock.pages(n2)
                If (lockStatPage.blockType <> &H2) Or (lockStatPage.param1 <> newHCPage) Then
                    Throw New jxErr("F page block goofy?" + n.ToString)
                End If
            End If
            Dim uPagePtr As Integer
            With retLock.pages(retLock.uZoneStart + n)
                If (.blockType = &H3) Then
                    uPagePtr = getUI(.dat, 0)
                Else
                    uPagePtr = 0
                End If
                putUI(lockStatPage.dat, (n * 2) Mod retLock.dataSize, uPagePtr)
            End With
        Next

        ' Releases message pages that nothing referenced during this export.
        For i As Integer = retLock.lZoneStart To retLock.lzoneEnd - 1
            If lpaiSearch(i) = lpaiStat.Already Then
                If lpaiSearch.getBlockUsers(i) Is Nothing Then
                    lpaiSearch(i) = lpaiStat.Blank
                    retLock.pages(i).blockType = 255
                End If
            End If
        Next

        Return retLock
    End Function


    ' Various bits and pieces
    Public Structure lockPageAllocInfo
        ''' <summary>
        ''' Per-page bookkeeping for the log zone, indexed by page number minus lZoneStart; status
        ''' and usedBy drive allocation and cleanup.
        ''' </summary>
        Public status As lpaiStat
        Public usedBy As List(Of lockDataRef)
        Public useCount As Integer
        Public bytesUsed As Integer
    End Structure

    ''' <summary>
    ''' Page states set by reInit and allocBlock. Blank pages are free, Already pages hold message
    ''' text, and Overwritable pages hold log events. newBlock marks pages handed out during this
    ''' export, and Unavail pages are not used.
    ''' </summary>
    Public Enum lpaiStat
        Unavail = 0
        Blank = 1
        Already = 2
        newBlock = 3
        Overwritable = 4
    End Enum

    ''' <summary>
    ''' Allocator over the log zone used by the exports. It hands out free pages first and then log
    ''' pages, and records which lockDataRef entries live on each page.
    ''' </summary>
    Public Class lpaiSearchInfo
        Private lpai() As lockPageAllocInfo
        Private endOfLog As Integer
        Private searchPtr As Integer
        Private noFreebies As Boolean
        Private lZoneStart As Integer
        Private lZoneCount As Integer
        Private blocksInUpdateZone As Integer

        ''' <summary>
        ''' Classifies every log-zone page by block type: 0x80 and above is blank, 0x20 and 0x21
        ''' already hold text, 0x40 is an overwritable log page, and anything else is unavailable.
        ''' The search starts at the end-of-log position from findEndOfLog, made relative to the
        ''' zone.
        ''' </summary>
        Public Sub reInit(ml As clsMemLock)
            ReDim lpai(ml.lZoneCount - 1)
            lZoneStart = ml.lZoneStart
            lZoneCount = ml.lZoneCount
            blocksInUpdateZone = 0
            noFreebies = False

            Dim blockType As Byte

            For i As Integer = 0 To lZoneCount - 1
                lpai(i).usedBy = Nothing
                blockType = ml.pages(i + lZoneStart).blockType
                If (blockType >= &H80) AndAlso (blockType <= &HFF) Then
                    lpai(i).status = lpaiStat.Blank
                ElseIf blockType = &H20 Then
                    lpai(i).status = lpaiStat.Already
                ElseIf blockType = &H21 Then
                    lpai(i).status = lpaiStat.Already
                ElseIf blockType = &H40 Then
                    lpai(i).status = lpaiStat.Overwritable
                Else
                    lpai(i).status = lpaiStat.Unavail
                End If
            Next
            endOfLog = ml.findEndOfLog - lZoneStart
            searchPtr = endOfLog
        End Sub

        Public Sub New(mL As clsMemLock)
            reInit(mL)
        End Sub

        ''' <summary>
        ''' Use this to allocate a new log block from our block structure
        ''' </summary>
        Public Function allocBlock() As Integer

            ' Works in two phases. Free pages are searched backward from searchPtr, wrapping,
            ' until the end-of-log position itself has been checked; after one fruitless sweep,
            ' noFreebies stops later calls from repeating it. Log pages are then searched forward
            ' from there. Example with 10 pages and endOfLog 4: the first call checks 3, 2, 1, 0,
            ' 9, 8, 7, 6, 5 and 4 for blank pages. A returned page becomes newBlock so it is not
            ' handed out twice, and a fruitless forward circle throws.
            If endOfLog < 0 Or endOfLog >= lZoneCount Then Throw New jxErr("getBlock: Invalid end-of-log ptr")

            If Not noFreebies Then
                ' Preserve existing data for a while
                Do
                    searchPtr -= 1
                    If searchPtr < 0 Then searchPtr = lZoneCount - 1
                    If lpai(searchPtr).status = lpaiStat.Blank Then
                        lpai(searchPtr).status = lpaiStat.newBlock
                        Return searchPtr + lZoneStart
                    End If

                Loop Until searchPtr = endOfLog

                noFreebies = True
            End If

            Do
                searchPtr += 1

                If (searchPtr >= lZoneCount) Then searchPtr = 0
                If lpai(searchPtr).status = lpaiStat.newBlock Then
                    blocksInUpdateZone += 1
                End If
                If lpai(searchPtr).status = lpaiStat.Overwritable Then
                    lpai(searchPtr).status = lpaiStat.newBlock
                    blocksInUpdateZone += 1
                    Return searchPtr + lZoneStart
                End If
            Loop Until searchPtr = endOfLog

            Throw New jxErr("getBlock: LOCK MEMORY FULL!")
        End Function

        ''' <summary>
        ''' Records that ref lives on pageNum, creating the list on first use; pageNum must lie
        ''' inside the log zone.
        ''' </summary>
        Public Sub addBlockReference(pageNum As Integer, ref As lockDataRef)
            With lpai(pageNum - lZoneStart)
                If .usedBy Is Nothing Then .usedBy = New List(Of lockDataRef)
                .usedBy.Add(ref)
            End With
        End Sub

        ''' <summary>
        ''' Nothing means no entry was registered for the page during this export, which the final
        ''' cleanup treats as unused.
        ''' </summary>
        Public Function getBlockUsers(pageNum As Integer) As List(Of lockDataRef)
            Return lpai(pageNum - lZoneStart).usedBy
        End Function

        ''' <summary>
        ''' Default property, so callers write lpaiSearch(page) with an absolute page number.
        ''' </summary>
        Default Public Property blockStatus(pageNum As Integer) As lpaiStat
            Get
                Return lpai(pageNum - lZoneStart).status
            End Get
            Set(val As lpaiStat)
                lpai(pageNum - lZoneStart).status = val
            End Set
        End Property


    End Class

    ''' <summary>
    ''' A lock's stored record as read from or written to lsLocks. It is a structure, so changes
    ''' made by a callee reach the caller only through ByRef parameters.
    ''' </summary>
    Public Structure LockDbRecord
        Public LockSN As String
        Public PollTime As DateTime ' The last time we saw it being polled
        Public LockIs As String  ' our own representation of the physical lock
        Public IsTime As DateTime
        Public LockWas As String ' The legacy version of the database for the lock
        Public WasTime As DateTime
        Public UpdateTime As DateTime
    End Structure

    ''' <summary>
    ''' A reference to text or a date list on a page. It is a class, so the object held in a
    ''' dictionary and the one added to a page's usedBy list are the same, and a pagenum or pageofs
    ''' set during placement shows in both. pagenum -1 means not yet placed, pageofs is the entry
    ''' offset, and useCount counts the users referring to it.
    ''' </summary>
    Public Class lockDataRef
        Public useCount As Integer
        Public pagenum As Integer
        Public pageofs As Integer
    End Class

End Class
