' Serves lock update requests and related maintenance. It compares a lock's reported state, passed
' in as jCollection text, with the stored WAS image, builds and applies new images, finalizes
' completed updates, processes logs, grants bulk access, parses CSV user rows and builds prox card
' codes. The update cycle starts with CheckForUpdate, which decides whether an update is needed.
' GetUpdate then builds the image and writes it to the database, and NotifyOfCompletedUpdate marks
' access rights complete. Both the no-update path and the completion path end in
' FinalizeLockUpdate, which stores the WAS image that the next comparison reads. Rows in lsLocks
' serve as per-serial database locks: they are taken with GetDbLockLVU, refreshed during long work
' and released with DropDbLockLVU, mostly under the owner held in MyDbOwner.
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate.Controllers
Imports ZenteBex.lvupdate.Helpers
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports IxlaLix.Helper
Imports IxlaLix.Product
Imports IxlaLix.Prox
Imports IxlaLix.Extension
Imports System.Reflection

Partial Public Class clsUpdate

#Region "Decls/Init/ctor"

    ''' <summary>
    ''' Shared, so every instance sees the same controller. GetUpdate replaces it on each call with
    ''' one built from that call's reported state and the product found for its serial number.
    ''' </summary>
    Public Shared LockSyncController As Controllers.LockSyncController

    ''' <summary>
    ''' Reads the install mode, sets up the ADO layer and loads flags from the database. Any failure
    ''' here is logged and rethrown, so the constructor fails with it.
    ''' </summary>
    Private Sub InitializeMe()
        Try
            Try
                ' Only the first character of the upper-cased InstalledAs value is kept.
                ' GetNotifierPingMins compares it with "S". A read failure stores "X".
                CientOrServer = Left$(UCase$(lvSysParamUtil.clsSysParamUtil.GetIni("InstalledAs", "")), 1)
            Catch ex As Exception
                CientOrServer = "X"
            End Try

            ' The ADO library and cursor settings are applied before InitDbParams and before any
            ' setting is read from the database below.
            ADOConfig.LibraryKind = ADOLibraryKind.ADO_LibXL
            ADOConfig.ODBCForceCursorClient = True
            Db.InitDbParams()

            ' EfiMode is true only when the stored text equals "True". A missing key reads as
            ' "False", so the mode stays off.
            EfiMode = (SettingsHelper.DbGet("EFI_Init", "False") = "True")
            ' The sense is inverted: IsUniqueDual is true only when UniqueDual holds "False". A
            ' missing key reads as "True", which gives False.
            IsUniqueDual = SettingsHelper.DbGet("UniqueDual", "True") = "False"
            ' Extra logging is also switched on whenever a debugger is attached, whatever XLog
            ' holds.
            LogAll = SettingsHelper.DbGet("XLog", "False") = "True" OrElse Debugger.IsAttached
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Sub

    Public Sub New()
        ' Library initialization runs before InitializeMe, which uses VB6-style string helpers and
        ' database calls.
        EnsureVB6LibraryInitialization()
        InitializeMe()
    End Sub

#End Region

    Public Function FormatToTenths(ByVal val As Single) As String
        Return FormatToTenthsLVU(val)
    End Function

    ''' <summary>
    ''' Fills arr with one row per reading: column 0 holds the timestamp and column 1 the
    ''' temperature text. readings is a run of 4-character hex values, and period is the number of
    ''' minutes between them. Example: 12 characters give 3 rows; with period 15 the stamps are
    ''' first, first+15 min and first+30 min. Errors are logged, and the rows filled so far are
    ''' kept.
    ''' </summary>
    Public Sub FillArrayTemp(ByRef arr(,) As String, ByVal unit As String,
                             ByVal first As Date, ByVal readings As String,
                             ByVal period As Short)
        Try
            ' The division gives a floating value that is rounded into an Integer. For example, 10
            ' characters give 2.5, which rounds to 2. An empty string gives 0, and the loop never
            ' runs.
            Dim qty As Integer = Len6(readings) / 4
            Dim indx As Integer
            Dim drStamp As Date = first
            Dim curTemp As String = ""

            ' ReDim without Preserve throws away whatever the caller's array held.
            ReDim arr(qty - 1, 1)

            For indx = 0 To qty - 1
                curTemp = Mid$(readings, indx * 4 + 1, 4)
                ' When the last two hex characters of a reading are "00" or "FF", the row is
                ' marked as having no temperature and no conversion is done.
                Select Case curTemp.Substring(curTemp.Length - 2)
                    Case "00", "FF"
                        arr(indx, 1) = " *** No Temp *** "
                    Case Else
                        If unit = "C" Then
                            arr(indx, 1) = FormatToTenths(HexKtoFloatC(curTemp))
                        Else
                            arr(indx, 1) = FormatToTenths(HexKtoFloatF(curTemp))
                        End If
                End Select
                ' The pattern gives month/day/four-digit year with a 12-hour clock, no leading
                ' zero on the hour and no space before AM/PM.
                arr(indx, 0) = drStamp.ToString("MM/dd/yyyy h:mm:sstt")
                ' Advances by period*60 seconds. For example, period 15 adds 900 seconds per row.
                drStamp = DateAdd6("s", period * 60, drStamp)
            Next indx
        Catch e As Exception
            LogThisIDE_LVU(e)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes RecordType 79 lock rows whose PollTime is more than 20 seconds old, so a row that
    ''' stopped being refreshed no longer counts as held. The Access variant needs a quoted interval
    ''' and NOW() in place of GETDATE().
    ''' </summary>
    Private Sub PurgeExpiredLogLocks()
        Dim cmd As String = "DELETE FROM lsLocks WHERE (RecordType = 79) AND DATEDIFF(s, PollTime, GETDATE()) > " & 20
        If Db.IsAccessDb() Then cmd = "DELETE FROM lsLocks WHERE (RecordType = 79) AND DATEDIFF('s', PollTime, NOW()) > " & 20
        Db.ExecuteSqlNonQuery(cmd)
    End Sub

    ''' <summary>
    ''' Returns True when no RecordType 79 lock row remains. Expired rows are purged first. If a row
    ''' exists, the HaltLogProcess setting is written and the table is polled once a second, up to
    ''' 15 times, so the wait is about 15 seconds at most. Example: if the row clears on the third
    ''' poll, True comes back after about 3 seconds.
    ''' </summary>
    Public Function HaltLogProcessing() As Boolean
        Dim waitCt As Short
        Dim cmd As String = "SELECT COUNT(*) from lsLocks WHERE RecordType = 79"
        Dim maxWait As Short = 15
        Try
            PurgeExpiredLogLocks()

            Dim locked As Boolean = GetSqlScalar(cmd) > 0
            If locked Then
                ' The flag is written only when a lock row is present, which means only when there
                ' is something to wait for.
                SettingsHelper.DbSet("HaltLogProcess", "Y")
                Do While locked AndAlso (waitCt < maxWait)
                    Threading.Thread.Sleep(1000)
                    waitCt += 1
                    locked = GetSqlScalar(cmd) > 0
                Loop
                ' Reports whether the row disappeared before the wait ran out.
                Return Not locked
            Else
                Return True
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            ' Finally runs before either Return hands back its value, so the flag is removed after
            ' success, timeout and error alike.
            SettingsHelper.DbDel("HaltLogProcess")
        End Try
        ' Reached only after a caught exception.
        Return False
    End Function

    ''' <summary>
    ''' Runs two passes per lock serial, one over non-NARC statuses and one over NARC. Each pass
    ''' finds the highest StatusID and hands it to PurgeOldLockStatus, so the two histories are
    ''' trimmed separately and each keeps its newest row.
    ''' </summary>
    Public Sub NewPurgeLockStatus()
        Try
            Using rs As ADORecordset = Db.ExecuteSqlRS("SELECT Max(StatusID) as MaxID, LockSN FROM LockStatus WHERE Status <> 'NARC' GROUP BY LockSN")
                Do Until rs.EOF
                    ' The maximum is taken over all non-NARC rows, but the purge filters on Status
                    ' = 'NEW'. Only NEW rows at or below that ID are removed or relabelled.
                    PurgeOldLockStatus(rs.Fields("LockSN").Value, rs.Fields("MaxID").Value, "NEW")
                    rs.MoveNext()
                Loop
            End Using

            Using rs As ADORecordset = Db.ExecuteSqlRS("SELECT Max(StatusID) as MaxID, LockSN FROM LockStatus WHERE Status = 'NARC' GROUP BY LockSN")
                Do Until rs.EOF
                    PurgeOldLockStatus(rs.Fields("LockSN").Value, rs.Fields("MaxID").Value, "NARC")
                    rs.MoveNext()
                Loop
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For one serial and status, considers only rows older than one day. Rows below sid are
    ''' deleted, and the row equal to sid becomes AGED. Example: sid 50, with aged NEW rows 10, 40
    ''' and 50, gives a count of 3; rows 10 and 40 are deleted and row 50 is relabelled. sid is
    ''' placed in the SQL unquoted, as a number.
    ''' </summary>
    Private Sub PurgeOldLockStatus(ByVal lsn As String, sid As String, status As String)
        Dim agedCount = GetSqlScalar($"SELECT COUNT(*) FROM LockStatus WHERE Status='{SqlText(status)}' AND LockSN='{SqlText(lsn)}' AND StatusID <= {sid} AND InsertDate < DATEADD(day, -1, GETDATE())")
        If agedCount > 0 Then
            ' The count includes the row at sid, so the logged number can be one more than the
            ' number of rows deleted.
            LogThisIDE_LVU($"Purging {agedCount} AGED {status} type LockStatus records", False)
            Db.ExecuteSqlNonQuery($"DELETE FROM LockStatus WHERE Status='{SqlText(status)}' AND LockSN='{SqlText(lsn)}' AND StatusID < {sid} AND InsertDate < DATEADD(day, -1, GETDATE())")
            ' The relabel runs after the delete so that the newest aged row survives. Once it is
            ' AGED it no longer matches this status filter.
            Db.ExecuteSqlNonQuery($"UPDATE LockStatus SET Status = 'AGED' WHERE Status='{SqlText(status)}' AND LockSN='{SqlText(lsn)}' AND StatusID = {sid} AND InsertDate < DATEADD(day, -1, GETDATE())")
        End If
    End Sub

    ''' <summary>
    ''' Takes the two characters that start 12 from the end of the serial as a model code and checks
    ''' it against the product list. Example: a 14-character serial yields the characters at
    ''' positions 3 and 4. A serial shorter than 12 gives False, and a Nothing serial throws.
    ''' </summary>
    Public Function IsSsn(ByVal lsn As String) As Boolean
        Dim strLen As Integer = lsn.Length
        If strLen < 12 Then Return False
        Dim lockModel As String = lsn.Substring(strLen - 12, 2)
        Return ProductHelper.LockProducts.Exists(Function(n) n.Ssn = lockModel)
    End Function

    ''' <summary>
    ''' For each user who holds more than one distinct slot on this lock, sets every one of that
    ''' user's rows to the smallest slot. Example: user 7 with slots 3 and 5 ends up with 3 on both
    ''' rows. rows counts users, not rows, and the Finally logs it even after an error.
    ''' </summary>
    Public Sub SyncLockSlots(ByVal lsn As String)
        Dim rows As Integer
        Try
            Using slotRs As ADORecordset = Db.ExecuteSqlRS($"SELECT UserID, MIN(SlotNum) as NewSlot, MAX(SlotNum) FROM AccessRights WHERE LockSN = '{SqlText(lsn)}' GROUP BY UserID HAVING MIN(SlotNum) < MAX(SlotNum)")
                Do Until slotRs.EOF
                    Db.ExecuteSqlNonQuery($"UPDATE AccessRights SET SlotNum = {slotRs.Fields("NewSlot").Value} WHERE UserID = {slotRs.Fields("UserID").Value} AND LockSN = '{SqlText(lsn)}'")
                    rows += 1
                    slotRs.MoveNext()
                Loop
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            If rows > 0 Then Xlog("Note: Fixed " & rows & " slots in SyncLockSlots")
        End Try
    End Sub

    Public Function jcUnion(ByVal jc1 As jCollection, ByVal jc2 As jCollection) As jCollection
        Return jcUnionLVU(jc1, jc2)
    End Function

    ''' <summary>
    ''' In this class, Users trees are compared with diffType 2 and everything else with 1. The
    ''' priority collection is always the reported or lock-side data.
    ''' </summary>
    Public Function jcDiff(ByVal priority As jCollection, ByVal other As jCollection, ByVal diffType As Short) As jCollection
        Return jcDiffLVU(priority, other, diffType)
    End Function

    Public Function GetGlobalAlertsObject() As jCollection
        Return GetGlobalAlertsObjectLVU()
    End Function

    Public Function GetDbKeyValue(ByVal key As String, Optional ByVal [default] As String = "") As String
        Return SettingsHelper.DbGet(key, [default])
    End Function

    <Obsolete("Use LockIsDortaTroLVU")>
    Public Function LockIsDortaTro(ByVal lsn As String) As Boolean
        Return LockIsDortaTroLVU(lsn)
    End Function

    ''' <summary>
    ''' Returns the minutes since the NotifierPing key's date, and only on SQL Server. Other
    ''' databases, a missing row and any error all give -1. DateDiff with n counts minute boundaries
    ''' crossed, not elapsed whole minutes.
    ''' </summary>
    Public Function GetNotifierPingMins() As Integer
        Try
            If Db.IsSqlServerDb() Then
                Using rs As ADORecordset = Db.ExecuteSqlRS("SELECT DateDiff(n, DBKeyDate, GETDATE()) as NMins FROM DBKeys WHERE DBKeyName= 'NotifierPing'")
                    If Not rs.EOF Then
                        Return rs.Fields("NMins").Value
                    Else
                        ' A missing ping row is logged only on installs marked as server.
                        If CientOrServer = "S" Then LogThisIDE_LVU("EOF in GetNotifierPingMins", False)
                    End If
                    ' Reached only when the row is missing, because the Return above exits first.
                    ' Using disposes the recordset either way.
                    rs.Close()
                End Using
            End If

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return -1
    End Function

    <Obsolete("Use GetByteLockType")>
    Public Function GetByteLockTypeFromSN(ByVal lsn As String) As Byte
        Return GetByteLockType(lsn)
    End Function

    <Obsolete("Use hexToString")>
    Public Function hextopacket(ByVal str As String) As String
        Return HexToString(str)
    End Function

    <Obsolete("Use SetObjectLockoutLVU")>
    Public Sub SetObjectLockout(ByRef jc As jCollection, ByVal cntBad As Short, ByVal minsBase As Short, ByVal minsPenalty As Short)
        SetObjectLockoutLVU(jc, cntBad, minsBase, minsPenalty)
    End Sub

    ''' <summary>
    ''' Returns True when the reported state differs from the stored WAS image in a way that needs
    ''' an update. User diffs that differ only in Stat are ignored, and so are LatchFunc diffs on
    ''' DortaTro locks. Unexpected exceptions return True, but a NullReferenceException is logged and
    ''' falls through to False.
    ''' </summary>
    Private Function LockChanged(ByVal jc As jCollection, ByVal lsn As String) As Boolean
        Dim jcChanges As New jCollection
        Dim jcDiff1 As New jCollection
        Dim jcUserDiff As New jCollection
        ' This call sits outside the Try, so an exception from it goes to the caller.
        ' CheckForUpdate catches that and returns True.
        Dim snapEn As Boolean = LockIsDortaTroLVU(lsn)

        Dim jcDiff3 As New jCollection
        Dim lockWas As New jCollection

        Try
            lockWas = GetLockObject(lsn, "WAS")
            ' Each diff uses the reported state as the priority side. jcChanges is the union of
            ' the per-user diff and the type 1 diffs against the stored WAS image.
            jcUserDiff = jcDiff(jc, lockWas, 2)
            jcDiff1 = jcDiff(jc, lockWas, 1)
            jcDiff3 = jcDiff(jc, lockWas, 1)
            jcChanges = jcUnion(jcUserDiff, jcUnion(jcDiff1, jcDiff3))
            If jcChanges.Count > 0 Then
                ' A NetworkLock change is decisive and is checked before any other key.
                If jcChanges.Contains("NetworkLock") Then
                    LogThisIDE_LVU("NOTE: Lock indicates NetworkLock state changed...", False)
                    Return True
                End If
                If jcChanges.Contains("Users") Then
                    If jcChanges.qi("Users").Count > 0 Then
                        XLogUserCount("jcChanges Users.Count(): ", jcChanges)

                        Dim ct = jcChanges.qi("Users").Count
                        Dim wct As Integer = 0
                        ' Counts the changed users whose only differing key is Stat. If even one
                        ' user differs in something else, wct is less than ct and the lock counts
                        ' as changed. Example: with 3 changed users, 2 of them Stat-only, 2 < 3
                        ' gives True. If all 3 are Stat-only, the remaining key checks still run.
                        For Each usr As jCollection In jcChanges.qi("Users").Nodes
                            If usr.Count = 1 Then
                                If usr.Contains("Stat") Then wct = wct + 1
                            End If
                        Next
                        If wct < ct Then
                            Xlog("LockChanged = TRUE because jcChanges Contains at least one User w/o 'Stat'")
                            Return True
                        End If
                        Xlog("FYI - Bypassed Users 'changes' in LockChanged because they had only 'Stat' param.")
                    End If
                End If
                ' For DortaTro locks (snapEn), a LatchFunc difference alone does not count as a
                ' change.
                If jcChanges.Contains("LatchFunc") AndAlso Not snapEn Then
                    Xlog("LockChanged = TRUE because... jcChanges Contains: LatchFunc")
                    Xlog("jcChanges LatchFunc: " & vbNewLine & jcChanges.qi("LatchFunc").dumpString)
                    Return True
                End If
                ' Only these keys force an update. Any other key in jcChanges falls through to the
                ' False at the end.
                If jcChanges.Contains("LanTimes") OrElse jcChanges.Contains("LockOpenTime") _
                        OrElse jcChanges.Contains("UseCanOpen") OrElse jcChanges.Contains("RequireCanOpen") _
                        OrElse jcChanges.Contains("Time") Then
                    Xlog("LockChanged = TRUE because... jcChanges Contains: LanTimes, LockOpenTime, UseCanOpen, RequireCanOpen or Time")
                    Xlog("jcChanges.Count(): " & jcChanges.Count)
                    Return True
                End If
                ' everything else is ok
            End If

        Catch ne As Global.System.NullReferenceException
            LogThisIDE_LVU(ne)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Return True
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns True when the caller should request a full update: the lock is not current, it
    ''' changed, it is DortaTro, or an exception occurred. On False, finalizing runs on a background
    ''' thread under the LvUpdate db lock.
    ''' </summary>
    Public Function CheckForUpdate(ByVal lsn As String, ByVal lockIs As String) As Boolean
        Dim isPublicOk As Boolean

        Dim watch As Stopwatch = New Stopwatch
        Dim success As Boolean = True
        ' Looked up before the Try, so a lookup failure goes to the caller. It is used only in the
        ' DortaTro check at the end.
        Dim lockProduct As Object = IxlaLix.Helper.ProductHelper.GetByLsn(lsn)

        Try
            watch.Start()

            ' The serial's database lock is taken before slots are synced and the state is
            ' compared, so these steps run while the lock row is held.
            If GetDbLockLVU(DbOwner.LockServ, lsn) Then
                Xlog($"CFU-Init for SN: ({lsn})")
                ' Slot duplicates are folded before the comparison below reads the database.
                SyncLockSlots(lsn)
                Xlog($"CFU-SyncLockSlots done in {watch.ElapsedMilliseconds.ToString}ms ")

                ' A lock that is not current always needs a full update. The database lock is
                ' released first, then True is returned.
                If Not LockIsCurrent(lsn) Then
                    Xlog(String.Format("CFU-LockIsCurrent-FALSE ({0})", lsn))
                    DropDbLockLVU(MyDbOwner, lsn)
                    Return True
                End If

                Dim jcIs As New jCollection
                ' The reported state arrives as jCollection text. It is parsed once here and
                ' reused by LockChanged and by the background finalize.
                jcIs.importString(lockIs)
                Xlog($"CFU-importString done in {watch.ElapsedMilliseconds.ToString}ms ")

                If LockChanged(jcIs, lsn) Then
                    Xlog($"CFU-LockChanged-TRUE in {watch.ElapsedMilliseconds.ToString}ms")
                    DropDbLockLVU(MyDbOwner, lsn)
                    Return True
                Else
                    Xlog($"CFU-LockChanged-FALSE done in {watch.ElapsedMilliseconds.ToString}ms")
                    ' Groups are pulled only when the lock reported at least one user.
                    If jcIs.Contains("Users") Then
                        If jcIs.qi("Users").Count > 0 Then
                            isPublicOk = True
                        End If
                    End If

                    Xlog($"CFU-LockChanged-FALSE do FinalizeThread({lsn})...")
                    ' The comparison lock is released before a new one is requested under the
                    ' LvUpdate owner. Once the thread starts, DoCfuFalseFinalize releases that
                    ' lock in its Finally, so the thread now owns it. If the lock cannot be
                    ' obtained, nothing is applied or finalized.
                    DropDbLockLVU(MyDbOwner, lsn)
                    If GetDbLockLVU(DbOwner.LvUpdate, lsn) Then
                        Dim cfpo As New CfuParamsOnFalse
                        cfpo.Lsn = lsn
                        cfpo.JcIs = jcIs
                        cfpo.PullFromGroups = isPublicOk
                        cfpo.LockIs = lockIs
                        Dim thrCfLf As New System.Threading.Thread(AddressOf DoCfuFalseFinalize)
                        thrCfLf.Start(cfpo)
                    Else
                        LogThisIDE_LVU($"CFU-DoCfuFalseFinalize: Failed to obtain DbLock on SN: {lsn}...", False)
                    End If
                    ' False tells the caller no update is needed. The finalize thread may still be
                    ' running when this method returns.
                    success = False
                End If
            Else
                LogThisIDE_LVU($"CFU-Error Failed to obtain DbLock on SN: {lsn}...", False)
                success = False
            End If

            ' DortaTro products return True even when the db lock could not be obtained.
            If TypeOf lockProduct Is DortaTro Then Return True
            Return success
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            watch.Stop()
            Xlog($"CFU-Done ({lsn}) in {watch.ElapsedMilliseconds}ms")
        End Try
        ' Reached only after a caught exception, so an error makes the caller request an update.
        Return True
    End Function

    ''' <summary>
    ''' Thread entry point: Thread.Start passes a single Object, so the parameters come packed in
    ''' one CfuParamsOnFalse.
    ''' </summary>
    Private Sub DoCfuFalseFinalize(ByVal cfpo As Object)
        Dim params As CfuParamsOnFalse = DirectCast(cfpo, CfuParamsOnFalse)
        Try
            ' Applies the reported image against the object built from the tables, with the relay
            ' flag off. The database lock is then refreshed before the WAS image is stored and the
            ' slots are synced.
            ApplyImageToDb(params.Lsn, params.JcIs, MakeLockObjectFromTables(params.Lsn), params.PullFromGroups, False)
            RefreshDbLockLVU(MyDbOwner)
            FinalizeLockUpdate(params.Lsn, params.LockIs, params.JcIs)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            ' Releases the serial's database lock on every path, including errors.
            DropDbLockLVU(MyDbOwner, params.Lsn)
        End Try
    End Sub

    ''' <summary>
    ''' Under the serial's database lock, parses the reported state, sets the shared
    ''' LockSyncController, builds a new image with the EFI or standard builder and writes it to the
    ''' database. It returns the image as text. If the lock cannot be obtained, an exception is
    ''' thrown, logged and rethrown, and the Finally still calls DropDbLockLVU and logs the elapsed
    ''' time.
    ''' </summary>
    Public Function GetUpdate(ByVal lsn As String, ByVal lockIs As String) As String
        Dim image As New jCollection
        Dim pullFromGroups As Boolean
        Dim mustRelay As Boolean
        Dim watch As New Stopwatch

        Try
            watch.Start()
            If GetDbLockLVU(MyDbOwner, lsn) Then
                Dim jcLockObj As New jCollection
                Dim jcIs As New jCollection
                Xlog($"BEGIN: GetUpdate({lsn})")

                jcIs.importString(lockIs)

                LockSyncController = New Controllers.LockSyncController(jcIs, ProductHelper.GetByLsn(lsn))

                If EfiMode Then
                    ' pullFromGroups goes only to the standard builder, so in EFI mode it stays
                    ' False when ApplyImageToDb reads it.
                    image = GetNewLockImageEfi(lsn, jcIs, jcLockObj, mustRelay)
                Else
                    image = GetNewLockImage(lsn, jcIs, jcLockObj, mustRelay, pullFromGroups)
                End If
                ' Refreshed between building the image and writing it, the two long steps of this
                ' method.
                RefreshDbLockLVU(MyDbOwner)
                ApplyImageToDb(lsn, image, jcLockObj, pullFromGroups, mustRelay)
            Else
                Throw New Exception("Get DbLock failure")
            End If
            Return image.dumpString

        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        Finally
            watch.Stop()
            DropDbLockLVU(MyDbOwner, lsn)
            Xlog($"END: GetUpdate({lsn}) in {watch.ElapsedMilliseconds}ms")
        End Try
    End Function

    ''' <summary>
    ''' Runs once the lock reports a finished update. If the database still matches what was sent,
    ''' rights marked deleted are removed, the rest are marked completed and unchanged, and each
    ''' affected group's ARG table is rebuilt. If newer changes are pending, the rows are left
    ''' alone. The Finally always finalizes and drops the lock, including when the lock could not be
    ''' obtained.
    ''' </summary>
    Public Sub NotifyOfCompletedUpdate(ByVal lsn As String, ByVal lockIs As String)
        Dim watch As New Stopwatch
        Xlog($"BEGIN: NotifyOfCompletedUpdate({lsn})")

        Try
            watch.Start()

            If GetDbLockLVU(MyDbOwner, lsn) Then
                If LvuUtility.DbIsCurrent(lsn) Then
                    Dim gids As New List(Of String)
                    ' Group IDs are collected before the delete below. Groups whose only rights on
                    ' this lock were marked deleted would otherwise drop out of the join and miss
                    ' their rebuild.
                    Using rs As ADORecordset = Db.ExecuteSqlRS($"SELECT DISTINCT GroupID From UserGroup as UG INNER JOIN AccessRights as AR ON AR.UserID = UG.UserID WHERE GroupID > 0 AND LockSN = '{SqlText(lsn)}'")
                        Do Until rs.EOF
                            gids.Add(rs.Fields("GroupID").Value)
                            rs.MoveNext()
                        Loop
                    End Using
                    ' The delete runs before the update, so only surviving rights are marked
                    ' Completed = 1 and Changed = 0.
                    Db.ExecuteSqlNonQuery($"DELETE FROM AccessRights WHERE Deleted = 1 AND LockSN = '{SqlText(lsn)}'")
                    Db.ExecuteSqlNonQuery($"UPDATE AccessRights SET Completed = 1, Changed = 0 WHERE LockSN = '{SqlText(lsn)}'")
                    For Each gid In gids
                        UpdateArgTableLVU(gid)
                    Next
                Else
                    LogThisIDE_LVU($"NotifyOfCompletedUpdate has bypassed updates to SN:{lsn} - New changes pending.", False)
                End If
            Else
                LogThisIDE_LVU($"NotifyOfCompletedUpdate bypassed updates to SN:{lsn} - Unable to obtain DbLock.", False)
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            ' Uses the same reported text that was passed in. The WAS image and slot sync
            ' therefore follow the lock's report even when the database step was skipped.
            Dim jc As New jCollection
            jc.importString(lockIs)
            FinalizeLockUpdate(lsn, lockIs, jc)
            watch.Stop()
            DropDbLockLVU(MyDbOwner, lsn)
            Xlog($"END: NotifyOfCompletedUpdate({lsn}) in {watch.ElapsedMilliseconds} milliseconds")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the reported text as the lock's WAS image, which LockChanged compares against next
    ''' time. It then copies IsTime into PollTime on the lock's RecordType 1 row, marks the lock's
    ''' lsLog rows Ready and aligns slot numbers with the lock. Errors are logged, and the log is
    ''' saved on every path.
    ''' </summary>
    Private Sub FinalizeLockUpdate(lsn As String, lockIs As String, jcLockIs As jCollection)
        Dim watch As Stopwatch = New Stopwatch
        watch.Start()
        Xlog($"BEGIN: FinalizeLockUpdate({lsn})")

        Try
            StoreLockWas(lsn, lockIs)

            XLogUserCount("StoreLockWas USER COUNT", jcLockIs)
            Db.ExecuteSqlNonQuery($"UPDATE lsLocks SET PollTime = IsTime WHERE LockSN = '{SqlText(lsn)}' AND RecordType = 1")
            Db.ExecuteSqlNonQuery($"UPDATE lsLog SET Ready = 1 WHERE LockSN = '{SqlText(lsn)}'")

            SyncSlotsII(lsn, jcLockIs)

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            watch.Stop()
            Xlog($"END: FinalizeLockUpdate({lsn}) in {watch.ElapsedMilliseconds} milliseconds")
            SaveLog()
        End Try
    End Sub

    ''' <summary>
    ''' Builds Users → PIN → Slot trees from the database and from the lock, diffs them with the
    ''' lock as priority, and writes the lock's slot for each differing PIN. Example: the lock
    ''' reports slot 4 for a PIN whose highest database slot is 2, so that PIN's rights on this lock
    ''' are set to 4.
    ''' </summary>
    Private Sub SyncSlotsII(ByVal lsn As String, ByVal jc As jCollection)
        Dim jcD As New jCollection
        Dim jcUsr As New jCollection
        Dim jcUd As jCollection
        Dim rows As Integer
        Dim watch As Stopwatch = New Stopwatch
        watch.Start()
        Xlog($"BEGIN: SyncSlotsII({lsn})")

        Try
            jcD = MakeUserSlotObjDb(lsn)
            jcUsr = MakeUserSlotObjLock(jc)
            Dim jcUserDiff As jCollection = jcDiff(jcUsr, jcD, 2)
            If Not IsNothing(jcUserDiff) AndAlso jcUserDiff.Contains("Users") Then
                XLogUserCount("SyncSlotsII - jcUserDiff USER COUNT", jcUserDiff)
                For Each jcUd In jcUserDiff.qi("Users").Nodes
                    If jcUd.Contains("Slot") Then
                        ' Users are keyed by PIN, the node name, and the subquery maps that PIN
                        ' back to user IDs. A Slot with no integer value writes 99999.
                        Db.ExecuteSqlNonQuery($"UPDATE AccessRights SET SlotNum = {jcUd.qi("Slot").ii(99999)} WHERE LockSN = '{SqlText(lsn)}' AND UserID IN (SELECT UserID FROM UserDef WHERE PIN = '{SqlText(jcUd.name)}')")
                        rows += 1
                    End If
                Next
                ' rows counts differing users, not database rows changed.
                If rows > 0 Then LogThisIDE_LVU("Updated slot numbers on " & rows & " users for lock " & lsn, False)
            Else
                Xlog("Slots did not require sync.")
            End If

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            watch.Stop()
            Xlog($"END: SyncSlotsII({lsn}) in {watch.ElapsedMilliseconds} milliseconds")
            SaveLog()
        End Try

    End Sub

    ''' <summary>
    ''' Keeps only each user's Slot, with 99999 when the lock gives none. The tree then has the same
    ''' shape as MakeUserSlotObjDb's for the diff.
    ''' </summary>
    Private Function MakeUserSlotObjLock(ByVal jc As jCollection) As jCollection
        Dim retVal As New jCollection
        retVal.AddList("Users", New jCollection)
        If jc.Contains("Users") Then
            For Each jcUd As jCollection In jc.qi("Users").Nodes
                retVal.qi("Users").AddList(jcUd.name, New jCollection)
                retVal.qi("Users").qi(jcUd.name).AddInt("Slot", jcUd.qi("Slot").ii(99999))
            Next
        End If
        Return retVal.clone
    End Function

    ''' <summary>
    ''' Takes the highest slot per PIN on this lock and skips blank PINs. GROUP BY guarantees one
    ''' node per PIN. The database lock is refreshed after every row.
    ''' </summary>
    Private Function MakeUserSlotObjDb(ByVal lsn As String) As jCollection
        Dim retVal As New jCollection
        retVal.AddList("Users", New jCollection)
        Dim sql As String = $"SELECT PIN, MAX(SlotNum) AS MySlot FROM AccessRights as AR, UserDef as UD WHERE LockSN ='{SqlText(lsn)}' AND UD.UserID = AR.UserID GROUP BY PIN"
        Using rs As ADORecordset = Db.ExecuteSqlRS(sql)
            Do Until rs.EOF
                If rs.Fields("PIN").Value <> "" Then
                    retVal.qi("Users").AddList(rs.Fields("PIN").Value, New jCollection)
                    retVal.qi("Users").qi(rs.Fields("PIN").Value).AddInt("Slot", rs.Fields("MySlot").Value)
                End If
                rs.MoveNext()
                RefreshDbLockLVU(MyDbOwner)
            Loop
        End Using
        Return retVal.clone
    End Function

    Public Sub UpdateARGTable(ByVal gid As Integer)
        UpdateArgTableLVU(gid)
    End Sub

    Public Function LockIsIndiLatch(ByVal lsn As String) As Boolean
        Return LockIsIndiLatchLVU(lsn)
    End Function

    Public Function LockIsMultilatch(ByVal lsn As String) As Boolean
        Return LvuUtility.LockIsMultilatchLVU(lsn)
    End Function

    ''' <summary>
    ''' Grants every active user access to every active latch on every lock. First it removes
    ''' deleted users with no rights, orphaned group links and all day/time restrictions. For each
    ''' lock it snapshots the current rights into zTmpAR, restores or inserts a right for each user
    ''' and latch pair, and strikes handled pairs from the snapshot. Whatever remains in the
    ''' snapshot is no longer granted and is removed. It returns the accumulated EfiLog text, which
    ''' is cleared at the end.
    ''' </summary>
    Public Function GiveAllUsersAccess() As String
        Dim lockRS As New ADORecordset
        Dim existingLatchesRS As New ADORecordset
        Dim rowPasses As Boolean = True
        Dim lockIndex As Integer = 1
        Dim lockCount As Integer
        Dim curLsn As String = ""
        Dim curUid As String
        Dim curLtch As String = ""
        ' Starts as a value no credential type uses, so the first lock always runs the user query.
        ' Later locks with the same credential type rewind and reuse that recordset.
        Dim curPinType As String = "Undefined"
        Dim credDataType As String = "EA"
        Dim sqlCmd As String = ""
        Dim execTimer = New Stopwatch

        Try
            execTimer.Start()
            Xlog("Start: GiveAllUsersAccess ")

            Db.ExecuteSqlNonQuery("DELETE FROM UserDef WHERE Deleted = 1 AND UserID NOT IN(SELECT DISTINCT UserID FROM AccessRights)")
            Db.ExecuteSqlNonQuery("DELETE FROM UserGroup WHERE UserID NOT IN(SELECT UserID FROM UserDef)")
            Db.ExecuteSqlNonQuery("UPDATE UserDef SET DTRID = 0")
            Db.ExecuteSqlNonQuery("DELETE FROM DayTimeRestrictions")
            sbEfiLog.Clear()

            Using lockSNsRS As ADORecordset = Db.ExecuteSqlRS("SELECT LockSN FROM Locks")
                lockCount = lockSNsRS.RecordCount
                Do Until lockSNsRS.EOF
                    Try
                        curLsn = lockSNsRS.Fields("LockSN").Value
                        ' Progress is stored as "index,count", for example "3,10". The Finally of
                        ' the whole method deletes it.
                        SettingsHelper.DbSet("ImportProgress", $"{lockIndex},{lockCount}")
                        If GetDbLockLVU(MyDbOwner, curLsn) Then
                            sqlCmd = "TRUNCATE TABLE zTmpAR"
                            ' The snapshot is refilled for each lock, so zTmpAR holds only this
                            ' lock's rights during the pass.
                            Db.ExecuteSqlNonQuery(sqlCmd)

                            sqlCmd = "INSERT INTO zTmpAR SELECT * FROM AccessRights WHERE LockSN = '" & SqlText(curLsn) & "'"
                            Db.ExecuteSqlNonQuery(sqlCmd)

                            credDataType = GetCredTypesByLsn(curLsn)

                            If credDataType <> curPinType Then 'perform expensive query and preserve for duration of user insert
                                sqlCmd = "SELECT UserID FROM UserDef WHERE Deleted = 0 " & MakePinTypeQueryClause(credDataType)
                                If lockRS.State = ADOObjectState.adStateOpen Then lockRS.Close()
                                lockRS = Db.ExecuteSqlRS(sqlCmd)
                                curPinType = credDataType
                                RefreshDbLockLVU(MyDbOwner)
                            Else
                                lockRS.MoveFirst()
                            End If

                            ' Tuple equality compares values, so a new tuple made from the same
                            ' UserID is found by Contains.
                            Dim existingLatches As New HashSet(Of Tuple(Of Integer))
                            sqlCmd = $"SELECT LatchID FROM Latch WHERE Active = 1 AND LockSN = '{SqlText(curLsn)}' ORDER BY LatchNum"
                            Using activeLatchesRS As ADORecordset = Db.ExecuteSqlRS(sqlCmd)
                                If Not activeLatchesRS.EOF Then
                                    Dim i As Short = 0
                                    ' Existing users are taken from the first active latch by
                                    ' LatchNum only. A user who holds that latch is treated as
                                    ' existing for every latch on the lock.
                                    curLtch = activeLatchesRS.Fields("LatchID").Value

                                    Dim rowPoundLtchCountCmd = $"SELECT COUNT(*) FROM AccessRights WHERE UserID = UserDef.UserID AND LockSN = '{SqlText(curLsn)}' AND LatchID = '{SqlText(curLtch)}'"
                                    ' The correlated count runs twice per UserDef row. Only users
                                    ' with at least one right on that lock and latch are returned.
                                    sqlCmd = $"SELECT UserID, ({rowPoundLtchCountCmd}) as AccessRightCount FROM UserDef GROUP BY UserID HAVING ({rowPoundLtchCountCmd}) > 0"
                                    existingLatchesRS = Db.ExecuteSqlRS(sqlCmd)
                                    Do Until existingLatchesRS.EOF
                                        ' add this userid to existing
                                        existingLatches.Add(New Tuple(Of Integer)(existingLatchesRS.Fields("UserID").Value))
                                        existingLatchesRS.MoveNext()
                                    Loop
                                    existingLatchesRS.Close()

                                    Dim undeleteArCommands As New List(Of String)
                                    Dim lineItemFragments As New List(Of String)
                                    Dim addArCommands As New List(Of String)
                                    Do Until lockRS.EOF 'loop thru lock-specific activeUsers
                                        curUid = lockRS.Fields("UserID").Value

                                        ' The latch recordset is rewound for each user, so every
                                        ' user is paired with every active latch.
                                        activeLatchesRS.MoveFirst()
                                        Do Until activeLatchesRS.EOF
                                            Try
                                                curLtch = activeLatchesRS.Fields("LatchID").Value

                                                ' Existing users get an undelete and a fragment that
                                                ' removes the pair from the snapshot. Others get a
                                                ' new right with Deleted 0, Completed 0, Changed 1
                                                ' and slot 99999.
                                                If existingLatches.Contains(New Tuple(Of Integer)(CInt(curUid))) Then
                                                    ' restore deleteds for this user/lock/latch
                                                    sqlCmd = $"UPDATE AccessRights SET Deleted = 0, Completed = 1  WHERE UserID = {curUid} AND LatchID = {curLtch} AND Deleted = 1"
                                                    undeleteArCommands.Add(sqlCmd)

                                                    ' remove from existing AR list
                                                    sqlCmd = $"(UserID = {curUid} AND LatchID = {curLtch})"
                                                    lineItemFragments.Add(sqlCmd)
                                                Else
                                                    ' Add
                                                    sqlCmd = $"INSERT INTO AccessRights (UserID, LockSN, Deleted, Completed, Changed, LatchID, SlotNum) VALUES ({curUid},'{SqlText(curLsn)}',0,0,1,{curLtch},{99999})"
                                                    addArCommands.Add(sqlCmd)
                                                End If

                                            Catch ex As Exception
                                                EfiLog($"Failed to grant UserID {curUid} access to lsn:LTID {curLsn}:{curLtch} in GiveAllUsersAccess")
                                                EfiLog(ex.Message)
                                                rowPasses = False
                                            End Try
                                            activeLatchesRS.MoveNext()
                                        Loop

                                        ' The database lock is refreshed about every 500 users
                                        ' while the statement lists are built.
                                        If i > 500 Then
                                            i = 0
                                            RefreshDbLockLVU(MyDbOwner)
                                        Else
                                            i += 1
                                        End If

                                        lockRS.MoveNext()
                                    Loop

                                    ' Each list is sent as a single batch joined by newlines.
                                    ' Handled pairs are struck from the snapshot with one
                                    ' OR-joined DELETE.
                                    If undeleteArCommands.Count <> 0 Then Db.ExecuteSqlNonQuery(String.Join(Environment.NewLine, undeleteArCommands))
                                    If lineItemFragments.Count <> 0 Then Db.ExecuteSqlNonQuery($"DELETE FROM zTmpAR WHERE {String.Join(" OR ", lineItemFragments)}")
                                    If addArCommands.Count <> 0 Then Db.ExecuteSqlNonQuery(String.Join(Environment.NewLine, addArCommands))

                                End If
                            End Using

                            ' Pairs still in the snapshot are rights that were not granted again.
                            ' Ones never completed are deleted outright. Completed ones are
                            ' flagged Deleted = 1 and Completed = 0, the state
                            ' NotifyOfCompletedUpdate later deletes.
                            sqlCmd = "DELETE FROM AccessRights WHERE EXISTS(SELECT 1 FROM zTmpAR AS oldAR WHERE oldAR.LatchID = AccessRights.LatchID AND oldAR.UserID = AccessRights.UserID) AND Deleted = 0 AND Completed = 0"
                            Db.ExecuteSqlNonQuery(sqlCmd)
                            sqlCmd = "UPDATE AccessRights SET Deleted = 1, Completed = 0 WHERE EXISTS (SELECT 1 FROM zTmpAR AS oldAR WHERE oldAR.LatchID = AccessRights.LatchID AND oldAR.UserID = AccessRights.UserID) AND Completed = 1"
                            Db.ExecuteSqlNonQuery(sqlCmd)
                        Else
                            EfiLog("Failed to obtain DbLock in GiveAllUsersAccess for Lock SN: " & curLsn)
                            rowPasses = False
                        End If
                    Catch ex As Exception
                        EfiLog("Error GiveAllUsersAccess for Lock SN: " & curLsn & vbNewLine & ex.ToString())
                        rowPasses = False
                    Finally
                        ' Runs for every lock, including ones whose database lock was not obtained
                        ' or which failed. The loop therefore always moves on, and the lock is
                        ' always dropped.
                        SetUpdateTime(curLsn)
                        DropDbLockLVU(MyDbOwner, curLsn)
                        lockSNsRS.MoveNext()
                        lockIndex += 1
                    End Try
                Loop
                If lockRS.State = ADOObjectState.adStateOpen Then lockRS.Close()
                lockSNsRS.Close()
            End Using

            ' The success line is added only if no lock failed.
            If rowPasses Then EfiLog("Employees with valid records were successfully granted full access to all locks.")
            Return sbEfiLog.ToString()
        Catch ex As Exception
            EfiLog("Critical Error in GiveAllUsersAccess: " & ex.ToString())
            Return sbEfiLog.ToString()
        Finally
            sbEfiLog.Clear()
            execTimer.Stop()
            Xlog($"GiveAllLUAccess processing time: {execTimer.Elapsed.TotalSeconds} seconds")
            SettingsHelper.DbDel("ImportProgress")
        End Try
    End Function

    ''' <summary>
    ''' Parses one 11-field comma row into an 11-element array: user name (14 characters at most),
    ''' full name, company, encrypted credential, credential type, a flag from field 9, "9" or "1"
    ''' from field 8, second-PIN flag and encrypted PIN, timestamp, and "0". On any error, element
    ''' 10 holds Err.Number and element 9 holds the message. Quoted commas are not handled, because
    ''' Split cuts at every comma.
    ''' </summary>
    Public Function SetValsCsv(ByVal row As String, Optional IsSecretOK As Boolean = False) As String()
        Dim csv As String()
        Dim values(10) As String
        Try
            csv = row.Split(",")
            ' The raw name is copied before validation, so the failure message can name the row's
            ' user.
            values(0) = csv(0)
            If csv.Length <> 11 Then Throw New Exception("Improper record length")
            If Not SetVal012(csv(0), values(0), 14) Then Throw New Exception("Illegal User Name")
            If Not SetVal012(csv(1), values(1)) Then Throw New Exception("Illegal Full Name")
            If Not SetVal012(csv(2), values(2)) Then Throw New Exception("Illegal Company Name")
            ' A PIN and type in fields 3 and 4 take precedence. Otherwise the prox fields are
            ' used: facility code in 5, card number in 6 and format in 7.
            If csv(3) <> "" And csv(4) <> "" Then
                If Not SetVal34CredType(csv(3), csv(4), values(3), values(4)) Then
                    Throw New Exception("Invalid credential data supplied")
                End If
            ElseIf csv(6) <> "" And csv(7) <> "" Then
                ' csv(7) is passed ByRef and upper-cased inside SetVal34prox. The "33B" test on
                ' the next line therefore matches lower-case input too, and FD/AC mirror the
                ' encryption type chosen there.
                If Not SetVal34prox(csv(5), csv(6), csv(7), values(3), IsSecretOK) Then
                    Throw New Exception("Invalid proxcard data supplied")
                Else
                    If csv(7) = "33B" Then values(4) = "FD" Else values(4) = "AC"
                End If
            Else
                Throw New Exception("User credential incomplete")
            End If

            If UCase(csv(9)) = "Y" Then values(5) = "1" Else values(5) = "0"

            If UCase(csv(8)) = "Y" Then
                values(6) = "9"
            Else
                values(6) = "1"
            End If
            If csv(10) = "" Then ' pin2
                values(7) = "0"
                values(8) = ""
            ElseIf ValidCred(csv(10), "EA") Then
                values(7) = "1"
                values(8) = EncryptCredType(csv(10), "EA")
                ' The comparison is between the encrypted second PIN and the encrypted primary
                ' credential.
                If values(8) = values(3) Then Throw New Exception("2nd Pin not allowed to match user's primary credential")
            Else
                Throw New Exception("Invalid 2nd Pin")
            End If
            values(9) = Db.DateToStringForDb(Now())
            values(10) = "0"
        Catch ex As Exception
            ' Element 10 changes from "0" to the error number, and element 9 changes from the
            ' timestamp to the message. Callers can tell failed rows this way.
            values(10) = Err.Number
            values(9) = String.Format("Failed to import user " & values(0) & ": {0}", ex.Message)
        End Try
        Return values
    End Function

    <Obsolete("Use GenerateFcProxcode()")>
    Public Function GenerateFcuProxcode(ByVal facilityCode As String, ByVal cardFormat As ProxCardFormat, ByVal readerType As ProxReaderType) As String

        If String.IsNullOrWhiteSpace(facilityCode) Then Return "(Please enter Facility Code)"

        Dim facilityCodePosition As Integer
        Dim facilityCodeLength As Integer
        Dim proxcardLength As Integer

        Select Case cardFormat
            Case ProxCardFormat.F26
                proxcardLength = 27
                facilityCodePosition = 17
                facilityCodeLength = 8
            Case ProxCardFormat.F33
                proxcardLength = 34
                facilityCodePosition = 29
                facilityCodeLength = 2
            Case ProxCardFormat.F33B
                proxcardLength = 34
                facilityCodePosition = 26
                facilityCodeLength = 6
            Case ProxCardFormat.F34
                proxcardLength = 35
                facilityCodePosition = 17
                facilityCodeLength = 16
            Case ProxCardFormat.F35, ProxCardFormat.F35B
                proxcardLength = 36
                facilityCodePosition = 21
                facilityCodeLength = 12
            Case ProxCardFormat.F36SG
                proxcardLength = If(readerType = ProxReaderType.IsProxInterface, 38, 37)
                facilityCodePosition = 27
                facilityCodeLength = 8
            Case ProxCardFormat.F36G
                proxcardLength = If(readerType = ProxReaderType.IsProxInterface, 38, 37)
                facilityCodePosition = 21
                facilityCodeLength = 10
            Case ProxCardFormat.F37WITHFC
                ' Without the interface reader, this format gets a total length of 0.
                proxcardLength = If(readerType = ProxReaderType.IsProxInterface, 38, 0)
                facilityCodePosition = 20
                facilityCodeLength = 16
            Case ProxCardFormat.F42BI
                proxcardLength = 43
                facilityCodePosition = 1
                facilityCodeLength = 20
        End Select

        Return HexStringFromInt(Integer.Parse(facilityCode), 8) & HexStringFromInt(proxcardLength, 2) & _
    HexStringFromInt(facilityCodePosition, 2) & HexStringFromInt(facilityCodeLength, 2) & "FC"
    End Function

    ''' <summary>
    ''' Convert.ToString with base 16 gives lower-case digits, padded on the left but never cut. A
    ''' negative Integer passed here overflows when converted to UInteger.
    ''' </summary>
    Private Function HexStringFromInt(ByVal intVal As UInteger, ByVal hexDigits As Short) As String
        Return Convert.ToString(intVal, 16).PadLeft(hexDigits, "0")
    End Function

    ''' <summary>
    ''' Chooses one of three encodings. If the input contains "(", the text from "(" through ")" is
    ''' returned as is. F48 on a non-interface reader becomes "9" followed by the decimal value of
    ''' the bits. Every other case is the Base64 form of the bits, re-encoded for Mifare32. Example:
    ''' "1011" as F48 gives "911".
    ''' </summary>
    Public Function BinaryToProxCode(ByVal binaryString As String, ByVal cardFormat As ProxCardFormat, ByVal readerType As ProxReaderType) As String
        Dim openPos As Integer
        Dim closePos As Integer
        Dim strProxCode As String = binaryString
        openPos = InStr(strProxCode, "(", CompareMethod.Binary)
        If openPos > 0 Then
            closePos = InStr(strProxCode, ")", CompareMethod.Binary)
            ' Without a closing ")", closePos is 0 and the negative length makes Mid throw.
            strProxCode = Mid(strProxCode, openPos, closePos - openPos + 1)
        ElseIf cardFormat = ProxCardFormat.F48 AndAlso readerType <> ProxReaderType.IsProxInterface Then
            Dim intBitCount As Integer = Len(strProxCode)
            Dim Pos As Integer = intBitCount - 1
            Dim intIndex As Integer = 1
            Dim intDecValue As Long = 0
            Pos = Len(strProxCode) - 1
            Do While intIndex <= intBitCount
                If (Mid$(strProxCode, intIndex, 1) = "1") Then
                    ' 2 ^ Pos is a Double. 48 bits fit inside the exactly representable integer
                    ' range, so the Long sum stays exact.
                    intDecValue = intDecValue + (2 ^ Pos)
                End If
                Pos = Pos - 1
                intIndex = intIndex + 1
            Loop

            strProxCode = "9" & intDecValue
        Else
            Dim encodedCard As New Text.StringBuilder(strProxCode.BinaryStringToBase64(48))
            If cardFormat = ProxCardFormat.Mifare32 Then
                Dim mifare As Object = New IxlaLix.Prox.Formats.Mifare32Prox()
                encodedCard = New Text.StringBuilder().Append(mifare.EncodeCardNumber(encodedCard.ToString()))
            End If

            strProxCode = encodedCard.ToString()
        End If
        Return strProxCode
    End Function

    ''' <summary>
    ''' Finds the format by ID. Its own converter turns the facility code and card number into a bit
    ''' string, and an unknown ID throws.
    ''' </summary>
    Private Function ProduceProxBinary(ByVal facilityCode As String, ByVal cardNumber As String, ByVal cardFormat As ProxCardFormat, ByVal cardReaderType As ProxReaderType) As String
        Dim format = IxlaLix.Helper.ProxHelper.ProxList.FirstOrDefault(
            Function(item) item.ID = cardFormat)
        If format IsNot Nothing Then
            Return format.ConvertToBinaryString(facilityCode, cardNumber, cardReaderType)
        Else
            Throw New Exception("Invalid card format")
        End If
    End Function

    Public Function GenerateProxcode(ByVal facilityCode As String, ByVal cardNumber As String, ByVal cardFormat As ProxCardFormat, ByVal proxReaderType As ProxReaderType) As String
        Return BinaryToProxCode(ProduceProxBinary(facilityCode, cardNumber, cardFormat, proxReaderType), cardFormat, proxReaderType)
    End Function

    ''' <summary>
    ''' Uses the same layout as GenerateFcuProxcode, but the total length, position and field length
    ''' come from the format's metadata. Only formats that support facility codes are accepted.
    ''' </summary>
    Public Function GenerateFcProxcode(ByVal facilityCode As String, ByVal cardFormat As ProxCardFormat, ByVal proxReaderType As ProxReaderType) As String
        Dim format = IxlaLix.Helper.ProxHelper.ProxList().FirstOrDefault(
            Function(item) item.ID = cardFormat AndAlso item.HasFacilityCodeSupport)

        If format Is Nothing Then Throw New Exception("Invalid card format")

        Return HexStringFromInt(Integer.Parse(facilityCode), 8) & HexStringFromInt(format.TotalLengthForReaderType(proxReaderType), 2) & _
    HexStringFromInt(format.FacilityUserPosition, 2) & HexStringFromInt(format.FacilityUserLength, 2) & "FC"
    End Function

    Public Function GetVersion() As Integer
        ' A fixed constant, separate from the assembly version that GetVersionString reports.
        Return 221007
    End Function

    Public Shared Function GetVersionString() As String
        Return Assembly.GetExecutingAssembly.GetName.Version.ToString()
    End Function

    Public Function GetJcObjectFromLocks(ByVal lsn As String) As jCollection
        Return GetJcObjectFromLocksLvu(lsn)
    End Function

    Public Function MakeCanOpenFromAR(ByVal lsn As String, ByVal uid As Integer) As jCollection
        Return MakeCanOpenFromArLvu(lsn, uid)
    End Function

    Public Function GetDefaultMultiServoLFParams() As jCollection
        Return GetDefaultMultiServoLFParamsLVU()
    End Function

    Public Function GetDefaultLFMLParams(ByVal type As Byte) As jCollection
        Return GetDefaultMultiLFParamsLVU(type)
    End Function

    Public Function GetDefaultStdLF(ByVal type As Byte) As jCollection
        Return GetDefaultStdLFParamsLVU(type)
    End Function

    Public Function GetDefaultLatchName(ByVal type As Byte, ByVal idx As Short) As String
        Return GetDefaultLatchNameLVU(type, idx)
    End Function

    Public Function GetSlaveHexFromLatchNum(ByVal num As Short) As String
        Return GetSlaveHexFromLatchNumLVU(num)
    End Function

    Public Function GetLatchName(ByVal lsn As String, ByVal num As Short) As String
        Return GetLatchNameLVU(lsn, num)
    End Function

    Public Sub FillTimeRestTableFromUserObject(ByVal jc As jCollection, ByVal uid As Integer, ByVal gid As Integer)
        FillTimeRestTableFromUserObjectLVU(jc, uid, gid)
    End Sub

    Public Function GetUserParamsObject(ByVal name As String) As jCollection
        Return GetUserParamsObjectLVU(name, 0, "")
    End Function

    Public Function GetLatchFuncParams(ByVal lsn As String) As jCollection
        Return GetLFParamsLVU(lsn)
    End Function

    Public Function MakeRestrictsObject(ByVal user As String) As jCollection
        Return MakeRestrictsObjectLVU(user)
    End Function

    ''' <summary>
    ''' Processes the log tables while holding the Logs lock and archives them unless
    ''' StopLogProcessing was set. It returns 0 on success, 4414 when the lock is already held, 4442
    ''' when archiving throws and 4400 for other errors. The stop flag is reset and the log saved
    ''' after every call.
    ''' </summary>
    Public Function ProcessLogs() As Integer
        Try
            ' Stale database locks are purged first, so an abandoned Logs row does not make
            ' GetLogLock fail.
            PurgeOldDbLocks()
            If GetLogLock() Then
                UpdateLogsFromLsLog()
                If Not modAuditProcessing.StopLogProcessing Then
                    Try
                        AutoArchiveLogs()
                    Catch ex As Exception
                        LogThisIDE_LVU(ex)
                        ' The lock is dropped before returning, since the normal drop below is
                        ' skipped on this path.
                        DropLogLock()
                        Return 4442
                    End Try
                End If
                Try
                    DropLogLock()
                Catch ex As Exception
                    LogThisIDE_LVU(ex)
                End Try
            Else
                Return 4414
            End If
            Return 0
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Return 4400
        Finally
            modAuditProcessing.StopLogProcessing = False
            SaveLog()
        End Try
    End Function

    ''' <summary>
    ''' Succeeds only when no Logs lock row exists. It then records one and sets MyDbOwner to
    ''' LvUpdate, the owner that later database lock calls in this instance use. The count and the
    ''' insert are separate statements.
    ''' </summary>
    Private Function GetLogLock() As Boolean
        Try
            If GetSqlScalar($"SELECT COUNT(*) from lsLocks WHERE RecordType = {CInt(DbLock.Logs)}") = 0 Then
                RecordDbLock(DbOwner.LvUpdate, DbLock.Logs, "")
                MyDbOwner = DbOwner.LvUpdate
                Return True
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return False
    End Function

    Private Sub DropLogLock()
        Try
            ' Removes every Logs lock row, whichever owner recorded it.
            Db.ExecuteSqlNonQuery($"DELETE FROM lsLocks WHERE RecordType = {CInt(DbLock.Logs)}")
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Public Function GetDbLock(ByVal owner As DbOwner, Optional ByVal target As String = "") As Boolean
        Return GetDbLockLVU(owner, target)
    End Function

    Public Sub RefreshDbLock(ByVal owner As DbOwner)
        RefreshDbLockLVU(owner)
    End Sub

    Public Sub DropDbLock(ByVal owner As DbOwner, Optional ByVal target As String = "")
        DropDbLockLVU(owner, target)
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal. For example, it's
    ''' becomes it''s. Numbers placed unquoted in the SQL do not go through this.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

#Region "Proxcard & SsnPin"

    Private Function SetVal34prox(ByVal facilityCode As String, ByVal cardNumber As String,
                                  ByRef cardFormat As String, ByRef encrypted As String, ByVal extra As Boolean) As Boolean
        Dim CodeStr As ProxCardFormat
        Try

            Dim proxFacilityCodeRequired As Boolean = True
            Dim readerType As ProxReaderType = 0

            ' Upper-cases the caller's variable too, because the parameter is ByRef.
            cardFormat = UCase$(cardFormat)

            Select Case cardFormat
                Case "26"
                    CodeStr = ProxCardFormat.F26
                Case "33"
                    CodeStr = ProxCardFormat.F33
                Case "33B"
                    CodeStr = ProxCardFormat.F33B
                Case "34"
                    CodeStr = ProxCardFormat.F34
                Case "35"
                    CodeStr = ProxCardFormat.F35
                Case "35B"
                    CodeStr = ProxCardFormat.F35B
                Case "36SG"
                    CodeStr = ProxCardFormat.F36SG
                Case "36SGI"
                    CodeStr = ProxCardFormat.F36SG
                    readerType = ProxReaderType.IsProxInterface
                Case "36G"
                    CodeStr = ProxCardFormat.F36G
                Case "36GI"
                    CodeStr = ProxCardFormat.F36G
                    readerType = ProxReaderType.IsProxInterface
                Case "36H"
                    CodeStr = ProxCardFormat.F36H
                Case "37NOFC"
                    CodeStr = ProxCardFormat.F37NOFC
                    proxFacilityCodeRequired = False
                Case "37WITHFC"
                    CodeStr = ProxCardFormat.F37WITHFC
                Case "37NOFCI"
                    CodeStr = ProxCardFormat.F37NOFC
                    readerType = ProxReaderType.IsProxInterface
                    proxFacilityCodeRequired = False
                Case "37WITHFCI"
                    CodeStr = ProxCardFormat.F37WITHFC
                    readerType = ProxReaderType.IsProxInterface
                Case "37B"
                    ' When extra is False, CodeStr keeps its default value, and GenerateProxcode's
                    ' format lookup decides what happens.
                    If extra Then
                        CodeStr = ProxCardFormat.F37B
                    End If
                Case "37BI"
                    If extra Then
                        CodeStr = ProxCardFormat.F37B
                        readerType = ProxReaderType.IsProxInterface
                    End If
                Case "42"
                    CodeStr = ProxCardFormat.F42BI
                Case "48"
                    CodeStr = ProxCardFormat.F48
                Case "48I"
                    CodeStr = ProxCardFormat.F48
                    readerType = ProxReaderType.IsProxInterface

                Case Else
                    Dim formatKey As Object = cardFormat
                    Dim format = IxlaLix.Helper.ProxHelper.ProxList.FirstOrDefault(
                        Function(item) item.Key = formatKey)
                    If format IsNot Nothing Then
                        CodeStr = format.ID
                        proxFacilityCodeRequired = format.IsFacilityCodeRequired
                        If format.ReaderTypes.Count = 1 Then
                            readerType = format.ReaderTypes.First
                        End If
                    End If
            End Select
            ' A missing facility code fails only for formats that require one.
            If proxFacilityCodeRequired And facilityCode = "" Then Return False
            Dim decToChange As String
            decToChange = GenerateProxcode(facilityCode, cardNumber, CodeStr, readerType)
            If CodeStr = ProxCardFormat.F33B Then
                encrypted = EncryptCredType(decToChange, "FD")
            Else
                encrypted = EncryptCredType(decToChange, "AC")
            End If
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Upper-cases the type in place, maps it through AccessTypes by CodeCsv to an internal
    ''' credential code, and validates the PIN against that code. On success, encrypted and out
    ''' receive the encrypted PIN and the code. Access types with an empty CodeCsv never match.
    ''' </summary>
    Private Function SetVal34CredType(ByRef pin As String, ByRef type As String, ByRef encrypted As String, ByRef out As String) As Boolean
        Dim credType As String = ""
        type = type.ToUpper
        Dim csvCode As Object = type

        Dim at = ProductHelper.AccessTypes.FirstOrDefault(
            Function(item) item.CodeCsv = csvCode AndAlso
            Not String.IsNullOrEmpty(item.CodeCsv))

        If at Is Nothing Then
            Return False
        Else
            credType = at.Code
        End If

        If ValidCred(pin, credType) Then
            encrypted = EncryptCredType(pin, credType)
            out = credType

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Replaces each disallowed character with ".", trims, then cuts to len1, 50 by default. Only
    ''' the user-name call (len1 14) can fail, and only when nothing is left. Example: "Ann/Lee "
    ''' becomes "Ann.Lee". "   " trims to empty and fails, while "///" becomes "..." and passes.
    ''' </summary>
    Private Function SetVal012(ByVal [in] As String, ByRef out As String, Optional ByVal len1 As Integer = 50) As Boolean
        Dim i As Integer = 1
        Dim inLen As Integer
        Dim curChar As String
        Dim validChar As Boolean = True
        inLen = [in].Length
        Dim repChar As String = "."
        curChar = ""
        out = ""

        For i = 1 To inLen
            curChar = Mid$([in], i, 1)
            If FilterKeyPressForName(Asc(curChar)) = 0 Then
                out = out & repChar
            Else
                out = out & curChar
            End If
        Next i

        out = Trim(out)

        ' Truncation runs after Trim, so a cut can leave a trailing space.
        If out.Length > len1 Then out = Left$(out, len1)
        If len1 = 14 And out = "" Then validChar = False

        Return validChar
    End Function

    Private Function FilterKeyPressForName(ByVal [char] As Short) As Short
        ' Filter OK key presses
        ' returns 0 if the char should be replaced with a period
        ' otherwise returns the original char
        '
        ' any key press will have to be modified in this filter
        ' to return 0 if that key press should be replaced with
        ' a period, otherwise return the key press value
        If AscIsNumeric([char]) Or AscIsAlpha([char]) Or AscIsSpace([char]) Then
            Return [char]
        ElseIf InStr(1, "-.+_", Chr([char])) > 0 Then
            Return [char]
        Else
            Return 0
        End If
    End Function

    Private Function AscIsAlpha(ByVal [char] As Short) As Boolean
        ' The Like pattern matches only unaccented ASCII letters. Backspace is also accepted here.
        Return (Chr([char]) Like "[A-Za-z]") OrElse (AscIsBackSpace([char]))
    End Function

    Public Function AscIsBackSpace(ByVal [char] As Short) As Boolean
        Return [char] = 8
    End Function

    Private Function AscIsNumeric(ByVal [char] As Short) As Boolean
        ' "#" in a Like pattern matches one digit. Backspace is accepted here as well.
        Return (Chr([char]) Like "#") OrElse (AscIsBackSpace([char]))
    End Function

    Private Function AscIsSpace(ByVal [char] As Short) As Boolean
        Return [char] = 32
    End Function

#End Region

End Class
