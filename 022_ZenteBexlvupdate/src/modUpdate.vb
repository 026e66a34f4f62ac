Imports System.Text
Imports ZenteBex.JColDLL
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library.VB6VariantMethods

Public Module modUpdate

    Public LogAll As Boolean
    Public EfiMode As Boolean
    ''' <summary>
    ''' Replaced by the owner of the last granted database lock.
    ''' </summary>
    Public MyDbOwner As DbOwner = DbOwner.LvUpdate
    Public SbEfiLog As StringBuilder = New StringBuilder("", 500)
    ''' <summary>
    ''' Multiplied by 8, this gives the 32 entries of the default multi-servo latch list.
    ''' </summary>
    Public Const MaxMetroServos As Short = 4
    Public IsUniqueDual As Boolean
    ''' <summary>
    ''' Starts at Date.MinValue, so the first refresh always writes.
    ''' </summary>
    Public dtLastDbLockRefresh As Date

    Sub EfiLog(ByVal line As String)
        SbEfiLog.AppendLine(line)
    End Sub

    Sub UpdateArgTableLVU(ByVal gid As Integer)
        Try
            Dim sql As String
            ' Removes group rows already marked deleted whose latch no longer appears in any
            ' access right of a member of this group. Rows still backed by a member's right are
            ' kept and recalculated below.
            sql = String.Format("DELETE FROM AccessRightsGroup WHERE GroupID = {0} AND Deleted = 1 AND LatchID IN (SELECT ARG.LatchID from AccessRightsGroup as ARG LEFT OUTER JOIN (SELECT LatchID FROM AccessRights WHERE USERID IN(SELECT UserID FROM UserGroup WHERE GroupID = {0})) as AR on ARG.latchid = AR.latchid WHERE AR.LatchID IS NULL and ARG.Deleted = 1)", gid)
            Db.ExecuteSqlNonQuery(sql)

            ' Resets every row of the group first. Latches that still have member rights are
            ' overwritten by the loop below; rows without any keep these reset values.
            sql = "UPDATE AccessRightsGroup SET Completed = 1, Deleted = 0, Changed = 0 WHERE GroupID = " & gid
            Db.ExecuteSqlNonQuery(sql)

            ' now - update ALL OTHER argp latches
            If Db.IsAccessDb Then
                ' Access stores a true Yes/No value as -1, so MIN here means "any true" and MAX
                ' means "all true". That gives the same outcome as the MAX/MIN pair in the SQL
                ' Server branch. The values stay -1 or 0 and are written back unconverted by the
                ' update below.
                sql = vbNullString &
                                            "SELECT ug.GroupID, ar.latchid, " & vbNullString &
                                            "MIN(Deleted) AS aDeleted, " & vbNullString &
                                            "MAX(completed) AS aCompleted, " & vbNullString &
                                            "MIN(changed) AS aChanged " & vbNullString &
                                         "FROM AccessRights AS ar " & vbNullString &
                                            "INNER JOIN usergroup AS ug ON ug.userid = ar.userid " & vbNullString &
                                         String.Format("WHERE groupid = {0} ", gid) & vbNullString &
                                         "GROUP BY GroupID, latchid"
            Else
                ' SQL Server rejects MIN and MAX on bit columns, hence the casts to tinyint. Per
                ' latch, Deleted is set if any member's right is deleted, Completed only if all
                ' are completed, and Changed if any is changed. The aliases here lack the "a"
                ' prefix, and the read loop picks its field names by the same branch test.
                sql = vbNullString &
                                            "SELECT ug.GroupID, ar.latchid, " & vbNullString &
                                            "MAX(CAST(Deleted AS tinyint)) AS Deleted, " & vbNullString &
                                            "MIN(CAST(completed AS tinyint)) AS completed, " & vbNullString &
                                            "MAX(CAST(changed AS tinyint)) AS changed " & vbNullString &
                                         "FROM AccessRights AS ar " & vbNullString &
                                            "INNER JOIN usergroup AS ug ON ug.userid = ar.userid " & vbNullString &
                                         String.Format("WHERE groupid = {0} ", gid) & vbNullString &
                                         "GROUP BY GroupID, latchid"
            End If
            Using w As ADORecordset = Db.ExecuteSqlRS(sql)
                While Not w.EOF
                    If Db.IsAccessDb Then
                        ' The -1/0 values from Access go straight into the update, while the SQL
                        ' Server branch converts through BoolToInt.
                        sql = String.Format("UPDATE AccessRightsGroup SET Completed = {0}, Deleted = {1}, Changed = {2} WHERE GroupID = {3} AND LatchID = {4}",
                                                w.Fields("aCompleted").Value,
                                                w.Fields("aDeleted").Value,
                                                w.Fields("aChanged").Value,
                                                gid,
                                                w.Fields("LatchID").Value)
                    Else
                        sql = String.Format("UPDATE AccessRightsGroup SET Completed = {0}, Deleted = {1}, Changed = {2} WHERE GroupID = {3} AND LatchID = {4}",
                                                modLockServ.BoolToInt(CBool(w.Fields("Completed").Value)),
                                                modLockServ.BoolToInt(CBool(w.Fields("Deleted").Value)),
                                                modLockServ.BoolToInt(CBool(w.Fields("Changed").Value)),
                                                gid,
                                                w.Fields("LatchID").Value)
                    End If
                    Db.ExecuteSqlNonQuery(sql)
                    ' Keeps this process's lock rows from reaching the 10-second purge age during
                    ' long loops. The call itself writes at most once every two seconds.
                    RefreshDbLockLVU(modUpdate.MyDbOwner)
                    w.MoveNext()
                End While
            End Using
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
    End Sub

    Function GetCredTypeFromReaderType(ByVal str As String) As String
        Select Case str
            Case "KBD"
                Return "EA"
            Case "PRX"
                Return "ACFD"
            Case "MAG"
                Return "AB"
            Case "BAR"
                Return "EB"
            Case "XBA"
                Return "BA"
            Case Else
                Return ""
        End Select
    End Function

    Private Function MakeCATJColFromTableLocks(ByVal lsn As String) As jCollection
        MakeCATJColFromTableLocks = New jCollection
        Try
            MakeCATJColFromTableLocks.AddList("CardAccessType", New jCollection)
            ' Keypad is always listed. Only one of MAG, PRX and BAR is added, checked in that
            ' order, while XBA is added independently.
            MakeCATJColFromTableLocks.qi("CardAccessType").AddString("KBD", "Keypad")
            Using w As ADORecordset = Db.ExecuteSqlRS(String.Format("SELECT Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA FROM Locks WHERE LockSN = '{0}'", SqlEscape(lsn)))
                If Not w.EOF Then
                    If CBool(w.Fields("Reader_MAG").Value) Then
                        MakeCATJColFromTableLocks.qi("CardAccessType").AddString("MAG", "Magstripe Reader")
                    ElseIf CBool(w.Fields("Reader_PRX").Value) Then
                        MakeCATJColFromTableLocks.qi("CardAccessType").AddString("PRX", "Proxcard Reader")
                    ElseIf CBool(w.Fields("Reader_BAR").Value) Then
                        MakeCATJColFromTableLocks.qi("CardAccessType").AddString("BAR", "Barcode Reader")
                    End If
                    If CBool(w.Fields("Reader_XBA").Value) Then
                        MakeCATJColFromTableLocks.qi("CardAccessType").AddString("XBA", "Common Access Card")
                    End If
                End If
                w.Close()
            End Using
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        ' On error, whatever was added before the failure is returned.
        Return MakeCATJColFromTableLocks.clone
    End Function

    Function MakeCardAccessTypeCol(ByVal lsn As String) As jCollection
        MakeCardAccessTypeCol = New jCollection
        Using r As ADORecordset = Db.ExecuteSqlRS(String.Format("SELECT LockWas FROM lsLocks WHERE LockSN = '{0}' AND Recordtype = 1", SqlEscape(lsn)))
            ' The CardAccessType stored in the LockWas image of the record type 1 row takes
            ' precedence. The Locks reader flags are used only when there is no row, no image, or
            ' no such entry.
            If r.EOF OrElse IsNull6(r.Fields("LockWas")) Then
                MakeCardAccessTypeCol = MakeCATJColFromTableLocks(lsn)
            Else
                Dim was As New jCollection
                was.importString(r.Fields("LockWas").Value)
                If was.Contains("CardAccessType") Then
                    MakeCardAccessTypeCol.AddList("CardAccessType", was.qi("CardAccessType"))
                Else
                    MakeCardAccessTypeCol = MakeCATJColFromTableLocks(lsn)
                End If
            End If
            r.Close()
        End Using

        Return MakeCardAccessTypeCol.clone
    End Function

    Function GetCredTypesByLsn(ByVal lsn As String) As String
        ' Called outside the Try, so a failing lsLocks query reaches the caller.
        Dim jcCardAccessType As jCollection = MakeCardAccessTypeCol(lsn)
        Dim jcCat As jCollection
        GetCredTypesByLsn = ""
        Try
            If jcCardAccessType.Contains("CardAccessType") Then
                For Each jcCat In jcCardAccessType.qi("CardAccessType").Leaves
                    ' Codes are concatenated in collection order, so KBD then PRX gives "EAACFD".
                    ' Unknown reader names add nothing.
                    GetCredTypesByLsn = GetCredTypesByLsn & modUpdate.GetCredTypeFromReaderType(jcCat.name)
                Next
            End If
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        ' A result shorter than two characters becomes keypad "EA", and for a Metro lock a result
        ' containing "AC" gets "FC" appended.
        If Len(GetCredTypesByLsn) < 2 Then GetCredTypesByLsn = "EA"
        If IsMetro(lsn) AndAlso GetCredTypesByLsn.Contains("AC") Then GetCredTypesByLsn = GetCredTypesByLsn & "FC"
    End Function

    Function IsNarcLock(ByVal lsn As String) As Boolean
        Dim productInfo = IxlaLix.Helper.ProductHelper.GetByLsn(lsn)
        ' Each of these checks returns False when the serial number has no known product.
        If productInfo IsNot Nothing Then Return productInfo.IsNarcId
        Return False
    End Function

    Public Function IsMetro(ByVal lsn As String) As Boolean
        Dim productInfo = IxlaLix.Helper.ProductHelper.GetByLsn(lsn)
        If productInfo IsNot Nothing Then Return productInfo.IsMetro
        Return False
    End Function

    Function IsMultiServo(ByVal lsn As String) As Boolean
        Dim productInfo = IxlaLix.Helper.ProductHelper.GetByLsn(lsn)
        If productInfo IsNot Nothing Then Return productInfo.IsMultiServo
        Return False
    End Function

    Public Function IsHubLock(ByVal lsn As String) As Boolean
        Dim productInfo = IxlaLix.Helper.ProductHelper.GetByLsn(lsn)
        If productInfo IsNot Nothing Then Return productInfo.IsHub
        Return False
    End Function

    ''' <summary>
    ''' Returns a list of pintypes from passed in type parameter
    ''' </summary>
    ''' <param name="type">A string like "FACOOFTU"</param>
    ''' <returns>Returns a string like "AND (PINtype='FA' or PINtype='CO' or PINtype='OF' or PINtype='TU')"</returns>
    ''' <remarks></remarks>
    Public Function MakePinTypeQueryClause(type As String) As String
        'Used by SECD and LVU in the update.
        MakePinTypeQueryClause = ""
        ' Reads the type two characters at a time: "FACOOFTU" gives I = 1, 3, 5, 7. An odd
        ' trailing character is ignored. An empty or one-character type yields an empty clause,
        ' which leaves the caller's query unfiltered.
        For I As Integer = 1 To type.Length - 1 Step 2
            If I = 1 Then
                'the first Searchstring
                MakePinTypeQueryClause = " AND (PINtype='" & SqlEscape(Mid(type, 1, 2)) & "'"
            Else
                MakePinTypeQueryClause = MakePinTypeQueryClause & " OR PINtype='" & SqlEscape(Mid(type, I, 2)) & "'"
            End If
        Next
        'finish the SEARCH string, if string is empty, leave it empty.
        If Not MakePinTypeQueryClause = "" Then MakePinTypeQueryClause = MakePinTypeQueryClause & ")"
    End Function

    Private Function GetByDefaultLockType() As Byte
        ' Any setting value other than "DortaTro" or "Galletec", including the built-in default,
        ' gives eLock4.
        Dim lt As String = Helpers.SettingsHelper.DbGet("DefaultLockType", "eLock4")
        If lt = "DortaTro" Then
            Return LockTypeByte.snap
        ElseIf lt = "Galletec" Then
            Return LockTypeByte.arms
        Else
            Return LockTypeByte.eLock4
        End If
    End Function

    Sub SetUpdateTime(ByVal lsn As String)
        Db.ExecuteSqlNonQuery(String.Format("UPDATE lsLocks SET UpdateTime = {0} WHERE LockSN = '{1}' AND RecordType = 1", Db.TimeFunction, SqlEscape(lsn)))
    End Sub

    ''' <summary>
    ''' Records a lock in the table
    ''' </summary>
    ''' <param name="owner">Who owns the lock</param>
    ''' <param name="type">What kind of lock 75 = LSN lock, 76 = machine, 77 = global</param>
    ''' <param name="target">Optional argument. Lock target</param>
    ''' <remarks></remarks>
    Sub RecordDbLock(ByVal owner As DbOwner, ByVal type As DbLock, Optional target As String = "")
        ' An LSN lock without a serial number is logged and not recorded.
        If type = DbLock.Lsn AndAlso target = vbNullString Then
            LogThisIDE_LVU("Missing Target in RecordDbLock", False)
            Return
        End If

        ' The owner enum is formatted into LockIs the same way every query in this module formats
        ' it for comparison, so changing one format breaks the ownership checks. PollTime comes
        ' from the database clock through Db.TimeFunction, matching the NOW()/GETDATE() ages used
        ' by the purge.
        Db.ExecuteSqlNonQuery(String.Format("INSERT INTO lsLocks (RecordType, PollTime, LockSN, LockIs) VALUES({0}, {1}, '{2}', '{3}')", CInt(type), Db.TimeFunction, SqlEscape(target), owner))
    End Sub

    ''' <summary>
    ''' First kills the hung locks by removing any lsLocks or regLocks where polltime is extremely old
    ''' </summary>
    Public Sub PurgeOldDbLocks()
        Dim cs As String

        If Db.IsAccessDb() Then
            ' Rows of type 79 expire after 20 seconds without a PollTime refresh, and types 75 to
            ' 78 after 10 seconds. Record type 1 rows are never touched here. Access needs the
            ' quoted 's' interval and NOW(), while SQL Server needs the bare s and GETDATE(), so
            ' both strings of each pair must change together.
            cs = "DELETE FROM lsLocks WHERE (RecordType = 79) AND DATEDIFF('s', PollTime, NOW()) > " & 20
        Else
            cs = "DELETE FROM lsLocks WHERE (RecordType = 79) AND DATEDIFF(s, PollTime, GETDATE()) > " & 20
        End If
        Db.ExecuteSqlNonQuery(cs)
        If Db.IsAccessDb() Then
            cs = "DELETE FROM lsLocks WHERE (RecordType >= 75 AND RecordType < 79) AND DATEDIFF('s', PollTime, NOW()) > " & 10
        Else
            cs = "DELETE FROM lsLocks WHERE (RecordType >= 75 AND RecordType < 79) AND DATEDIFF(s, PollTime, GETDATE()) > " & 10
        End If
        Db.ExecuteSqlNonQuery(cs)
    End Sub


    ''' <summary>
    ''' Uses the Lock table to implement a 3 level lock.  This lock in turn is used to provide atomic access
    ''' to the locks table. In this manner we emulate a Mutex.<para/>
    ''' Possible return values: <para/>
    ''' -1 = other owner has a lock. 0 = lock is free. 1 = you have the lock either by setting it up or already having it.<para/>
    ''' Owner = DbOwner which is an enum in another file. <para/>
    ''' Type = 75 = LSN Lock, 76 = MachineLock, 77 = GlobalLock<para/>
    ''' The heart of the Database locking scheme is as follows: If no global lock exists, then
    ''' this procedure sets a server lock and in this manner locks the lock table permitting the caller to mutate parts of
    ''' the locks table insuring that no more than one caller can access the table at a time.<para/>
    ''' To this end the basic details are: (I) All three callers use the lock table to rally and see if another process
    ''' has a lock active. It just cannot happen that two processes each both fail to spot the others lock. This would potentially
    ''' permit two callers to use the lock table at the same time. (II) If on the other hand a global lock was not found this
    ''' means that neither the sentinel, machine, or lsn lock can be found for any other owner excepting the present one.
    ''' (III) However, there may be a sentinel lock or lsn lock for the current owner. This is allowed and considered reentrant.
    ''' Reentrant in this context means that so long as no other owner has a lock active, you can double tap your own lock
    ''' reactivating it and shortening its expected lifetime. <para/>
    ''' The vital aspect of this algorithm confidently present is the following: We check if another owner has any active locks
    ''' of whatever type. If they do not we test for our own. If we find our own we call it good and will have established
    ''' access to the lock table for the purposes of a atomic critical section.
    ''' (III) If there is a Global Lock it is considered owned by the owner demonstrated by it being there, and not yet dropped
    ''' by the owner. This owner is a recursive owner, and we force this owner into sentinel mode ensuring that his lock is not
    ''' dropped. If this cannot happen for some reason like him having some other lock in place this will be verified,
    ''' and in that case we will call out denial of the lock.<para/>
    ''' If you have a LSN Lock then you should have a corresponding Machine Lock and a Sentinel Lock, and a global lock should
    ''' have been available at the time. You are clearly forced to give up your lock if another entities global lock occurs.
    ''' You are forced to drop your lock in this case because you are preventing the other entity from getting in. Dumping the
    ''' other less important types of locks enables the other entity to get in faster.
    ''' </summary>
    ''' <param name="owner">Ownership</param>

    Private Function DbLockState(ByVal owner As DbOwner, ByVal type As DbLock, Optional target As String = "") As Short
        'Uses the Lock table to implement a 3 level lock.  This lock in turn is used to provide atomic access
        'to the locks table.  In this manner we emulate a Mutex.<para/>
        'Possible return values: <para/>
        '-1 = other owner has a lock.   0 = lock is free.   1 = you have the lock either by setting it up or already having it.<para/>
        'Owner = DbOwner which is an enum in another file. <para/>
        ' Type = 75 = LSN Lock, 76 = MachineLock, 77 = GlobalLock<para/>
        'The heart of the Database locking scheme is as follows: If no global lock exists, then
        'this procedure sets a server lock and in this manner locks the lock table permitting the caller to mutate parts of
        'the locks table insuring that no more than one caller can access the table at a time.<para/>
        'To this end the basic details are: (I) All three callers use the lock table to rally and see if another process
        'has a lock active. It just cannot happen that two processes each both fail to spot the others lock. This would potentially
        'permit two callers to use the lock table at the same time. (II) If on the other hand a global lock was not found this
        'means that neither the sentinel, machine, or lsn lock can be found for any other owner excepting the present one.
        '(III) However, there may be a sentinel lock or lsn lock for the current owner.  This is allowed and considered reentrant.
        'Reentrant in this context means that so long as no other owner has a lock active, you can double tap your own lock
        'reactivating it and shortening its expected lifetime. <para/>
        'The vital aspect of this algorithm confidently present is the following: We check if another owner has any active locks
        'of whatever type. If they do not we test for our own. If we find our own we call it good and will have established
        'access to the lock table for the purposes of a atomic critical section.
        '(III) If there is a Global Lock  it is considered owned by the owner demonstrated by it being there, and not yet dropped
        'by the owner. This owner is a recursive owner, and we force this owner into sentinel mode ensuring that his lock is not
        'dropped. If this cannot happen for some reason like him having some other lock in place this will be verified,
        'and in that case we will call out denial of the lock.<para/>
        'If you have a LSN Lock then you should have a corresponding Machine Lock and a Sentinel Lock, and a global lock should
        'have been available at the time.  You are clearly forced to give up your lock if another entities global lock occurs.
        'You are forced to drop your lock in this case because you are preventing the other entity from getting in.  Dumping the
        'other less important types of locks enables the other entity to get in faster.

        ' Only use the DbLockTesting flag if the db was explicitly set to "TEST". In order to avoid problems with lvUpdate & lvLocksetup we otherwise force it to FALSE. 
        If Models.ContextSQL.OrmGlobal.IsTesting = True Then Return 1

        Try
            ' Stale rows from owners that stopped refreshing are purged first, so they cannot keep
            ' the result at -1.
            PurgeOldDbLocks()
            If type = DbLock.Lsn AndAlso target = vbNullString Then
                modErrorLogging.LogThisIDE_LVU("Missing Lock SN in DbLockRequestState", False)
                Return -1
            End If
            If type = DbLock.Lsn Then
                ' An LSN lock is refused if any other owner holds a global lock anywhere, or an
                ' LSN lock on this same serial number. LSN locks on other serial numbers do not
                ' block.
                If LvuUtility.GetSqlScalar(String.Format("SELECT COUNT(*) from lsLocks WHERE LockIs <> '{0}' AND (RecordType = {1} OR (RecordType = {2} AND LockSN = '{3}'))", owner, CInt(DbLock.Global), CInt(DbLock.Lsn), SqlEscape(target))) > 0 Then
                    ' some other owner has a lock of larger sigma...
                    Return -1
                ElseIf LvuUtility.GetSqlScalar(String.Format("SELECT COUNT(*) from lsLocks WHERE LockIs = '{0}' AND (RecordType = {1} OR (RecordType = {2} AND LockSN = '{3}'))", owner, CInt(DbLock.Global), CInt(DbLock.Lsn), SqlEscape(target))) > 0 Then
                    ' we have already been setup with the appropriate sigma so set it again
                    Return 1
                Else
                    ' Our own global lock also counts as holding the LSN lock, so a global owner
                    ' passes straight through.
                    Return 0
                End If
            End If

            If type = DbLock.Global Then

                ' A global lock is refused while any other owner holds a global lock or an LSN
                ' lock on any serial number.
                If LvuUtility.GetSqlScalar(String.Format("SELECT COUNT(*) from lsLocks WHERE LockIs <> '{0}' AND (RecordType = {1} OR RecordType = {2})", owner, CInt(DbLock.Global), CInt(DbLock.Lsn))) > 0 Then
                    ' someone else has a lock of THE SAME SIGMA or a higher one ( a hairier one... )
                    ' we fail to get this lock
                    Return -1
                ElseIf LvuUtility.GetSqlScalar(String.Format("SELECT COUNT(*) from lsLocks WHERE LockIs = '{0}' AND RecordType = {1}", owner, CInt(DbLock.Global))) > 0 Then
                    ' we have already been setup with the appropriate sigma so set it again
                    Db.ExecuteSqlNonQuery(String.Format("DELETE FROM lsLocks WHERE LockIs = '{0}' AND RecordType = {1}", owner, CInt(DbLock.Lsn)))
                    ' Once we hold the global lock, our own LSN locks on every serial number have
                    ' just been deleted.
                    Return 1
                Else
                    Return 0
                End If
            End If

        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        ' Reached on any exception and for any lock type other than Lsn or Global, so such
        ' requests are always denied.
        Return -1
    End Function

    Public Function GetDbLockLVU(ByVal owner As DbOwner, Optional target As String = "") As Boolean
        Dim state, retry As Short, type As DbLock
        ' An empty target asks for the global lock; any other target asks for the LSN lock on that
        ' serial number.
        state = -1 : type = If(target = vbNullString, DbLock.Global, DbLock.Lsn)
        Try
            ' At most six passes. A free lock (0) is recorded, and a later pass must read it back
            ' as 1 before the loop ends, so a grant takes at least two passes. A lock first seen
            ' free on the sixth pass is recorded but reported as denied.
            While state < 1 AndAlso retry < 6
                state = DbLockState(owner, type, target)
                If state <> -1 Then
                    If state = 0 Then RecordDbLock(owner, type, target)
                Else
                    ' On refusal, our own row for this target is removed before waiting.
                    DropDbLockLVU(owner, target)
                End If
                ' if the state is zero then we know that the a global sigma type is getting set up on 
                ' another entities global lock is not in use, we now need to exclusively access the lock
                ' table, and we are ready. Nobody else exists period!
                If state = -1 Then
                    ' Six refusals wait about 6 x 490 ms, roughly 2.9 seconds plus query time,
                    ' before giving up.
                    Threading.Thread.Sleep(490)
                End If
                retry += 1
            End While

            If state = 1 Then
                ' Lock Table Access is now setup and we move forward...
                ' owned by the owner demonstrated by it being there.
                MyDbOwner = owner

                ' Restarts the refresh clock so RefreshDbLockLVU measures its 2-second throttle
                ' from the grant.
                dtLastDbLockRefresh = Now
                Xlog(String.Format("GRANTED DbLock - Owner: {0} Type: {1} LSN: {2}", owner, CInt(type), target))
                Return True
            Else
                ' error denied
                Xlog(String.Format("DENIED DbLock - Owner: {0} Type: {1} Target: {2}", owner, CInt(type), target))
                Return False
            End If

        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
            DropDbLockLVU(owner, target)
        End Try
        Return False
    End Function

    Public Sub DropDbLockLVU(ByVal owner As DbOwner, Optional target As String = "")
        'Purge self entity's locks
        Try
            Dim dropSql As String
            ' An empty target removes only this owner's global lock, and a non-empty one only its
            ' LSN lock on that serial number. Failures are logged, not raised.
            If target = vbNullString Then
                dropSql = String.Format("DELETE FROM lsLocks WHERE LockIs = '{0}' AND RecordType = {1}", owner, CInt(DbLock.Global))
            Else
                dropSql = String.Format("DELETE FROM lsLocks WHERE LockIs = '{0}' AND LockSN = '{1}' AND RecordType = {2}", owner, SqlEscape(target), CInt(DbLock.Lsn))
            End If
            Db.ExecuteSqlNonQuery(dropSql)
            Xlog(String.Format("DROP DbLock - Owner: {0}, target: {1}", owner, target))
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' refresh just keeps stale locks at bay in order to not disturb the atomic locking with stale locking. This is all done in microseconds so it will not ever happen
    ''' but just in case replication happens to be delayed and so forth.
    ''' </summary>
    ''' <param name="owner">The meaning of life to this operation</param>
    Public Sub RefreshDbLockLVU(ByVal owner As DbOwner)
        Try
            ' The database is written only when more than 2 seconds have passed since the last
            ' refresh or grant. Against the 10-second purge age, a caller that refreshes every few
            ' seconds keeps its rows alive.
            If DateDiff6("s", dtLastDbLockRefresh, Now) > 2 Then
                ' Renews every type 75 to 77 row this owner holds, whatever its target. Type 78
                ' and 79 rows are not renewed.
                Db.ExecuteSqlNonQuery(String.Format("UPDATE lsLocks SET PollTime = {0} WHERE (RecordType >= 75 AND RecordType <= 77) AND LockIs='{1}'", Db.TimeFunction, owner))
                dtLastDbLockRefresh = Now
            End If
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
    End Sub

    Public Function GetLockNameByLsn(ByVal lsn As String) As String
        Try
            Using rs As ADORecordset = Db.ExecuteSqlRS(String.Format("SELECT LockName FROM Locks WHERE LockSN = '{0}'", SqlEscape(lsn)))
                If Not rs.EOF Then

                    Return rs.Fields("LockName").Value

                End If
            End Using
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return ""
    End Function

    Public Function GetUserIdFromPinLvu(ByVal pin As String) As Integer
        Try
            Return LvuUtility.GetSqlScalar(String.Format("SELECT UserID FROM UserDef WHERE PIN = '{0}'", SqlEscape(pin)))
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return 0
    End Function

    Public Function GetUserNameFromPinLvu(ByVal pin As String) As String
        Try
            ' Failures are not logged and yield an empty string.
            Return LvuUtility.GetSqlString(String.Format("SELECT Username FROM UserDef WHERE PIN = '{0}'", SqlEscape(pin)))
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Public Function GetDualPinFromPin(ByVal pin As String) As String
        Try
            Dim rs As ADORecordset = Db.ExecuteSqlRS("SELECT DualPin FROM UserDef WHERE PIN = '" & SqlEscape(pin) & "'")
            If (rs.EOF) Then
                Return ""
            Else
                ' A missing user and a NULL DualPIN both give an empty string.
                If (IsNull6(rs.Fields("DualPIN").Value)) Then
                    Return ""
                Else
                    Return rs.Fields("DualPIN").Value
                End If
            End If
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Returns a db compatible .Net GUID in string form. This presently is a GUID of the form 32 hexadecimal digits withouth punctuation.
    ''' </summary>
    Public Function GetGuid() As String
        Try
            ' The GUID with hyphens stripped and upper-cased: 32 hex digits.
            Return Guid.NewGuid.ToString.Replace("-", "").ToUpper
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return "0000000000000000"
    End Function

    Private Function SetByteLockTypePerSSN(ByVal lsn As String, ByRef type As Byte) As Boolean
        Dim productInfo = IxlaLix.Helper.ProductHelper.GetByLsn(lsn)
        If productInfo Is Nothing Then Return False
        type = CByte(productInfo.Type)
        Return True
    End Function

    ''' <summary>
    ''' If the lock is in the database, use the lock type stored there.  Else, use the default.  But if the lock is an Ml2,
    ''' always use type 5 LD250L device. We use this procedure when we have a Json jcLock lockobject populated from the Db.
    ''' </summary>
    ''' <param name="lsn">lsn</param>
    ''' <returns>bytePartsType byte type like 9 for instance is LD250 sideways for wall access</returns>
    Public Function GetByteLockType(ByVal lsn As String, jc As jCollection) As Byte
        Try
            ' Serial numbers of 7 characters or fewer get the configured default with no lookup.
            ' Otherwise, product data known for the serial number wins over the lock image.
            If lsn.Length <= 7 Then
                Return GetByDefaultLockType()
            End If

            Dim byteLockType As Byte
            If SetByteLockTypePerSSN(lsn, byteLockType) Then Return byteLockType

            Return GetByteLockTypeFromLockImage(jc)
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return GetByDefaultLockType()
    End Function

    Public Function GetByteLockType(ByVal lsn As String) As Byte
        Dim byteLockType As Byte
        Try
            If lsn.Length > 7 Then
                ' Product data wins over both the Locks column and the stored image.
                If Not SetByteLockTypePerSSN(lsn, byteLockType) Then
                    Using rs As ADORecordset = Db.ExecuteSqlRS(String.Format("SELECT LockType FROM Locks WHERE LockSN = '{0}'", SqlEscape(lsn)))
                        If rs.EOF Then
                            byteLockType = GetByteLockTypeFromLockImage(GetLockObject(lsn, "WAS"))
                        Else
                            Dim charLockType As String = "X"
                            ' A NULL, empty or "X" stored type is derived from the WAS image. A
                            ' derived letter is written back to Locks so later calls skip the
                            ' image.
                            If IsNull6(rs.Fields("LockType").Value) OrElse rs.Fields("LockType").Value = "X" OrElse rs.Fields("LockType").Value = "" Then
                                charLockType = GetLockTypeCharFromLockImage(GetLockObject(lsn, "WAS"))
                                If charLockType <> "X" Then
                                    modErrorLogging.LogThisIDE_LVU("Disambiguating LockType of SN: " & lsn & " as: " & charLockType, False)
                                    Db.ExecuteSqlNonQuery(String.Format("UPDATE Locks SET LockType='{0}' WHERE LockSN='{1}'", charLockType, SqlEscape(lsn)))
                                Else
                                    Xlog("Unable to disambiguate LockType of LSN: " & lsn)
                                End If
                            Else
                                charLockType = rs.Fields("LockType").Value
                            End If
                            ' These numbers must match GetByteLockTypeFromLockImage: B (E150,
                            ' METR) gives 32, O (E4_O) gives 8, and C (E4_C, FLEX, NARC) gives 16.
                            ' An "X" from an image without a known ROM version falls to the
                            ' default.
                            Select Case charLockType
                                Case "S"
                                    byteLockType = LockTypeByte.snap
                                Case "A"
                                    byteLockType = LockTypeByte.arms
                                Case "U"
                                    byteLockType = LockTypeByte.eLock4
                                Case "B"
                                    byteLockType = 32
                                Case "O"
                                    byteLockType = 8
                                Case "C"
                                    byteLockType = 16
                                Case Else
                                    byteLockType = GetByDefaultLockType()
                            End Select
                        End If
                    End Using
                End If
            Else
                byteLockType = GetByDefaultLockType()
            End If
            Return byteLockType
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return GetByDefaultLockType()
    End Function

    Private Function GetByteLockTypeFromLockImage(ByVal jc As jCollection) As Byte
        Try
            ' Only the first four characters of the upper-cased ROM version decide the type, so
            ' "Snap1" and "SNAPxx" both map to snap. An unknown prefix or a missing VerInfo is
            ' thrown only to be logged here, and then the configured default is returned.
            If jc.Contains("VerInfo") AndAlso jc.qi("VerInfo").Contains("RomVersion") Then
                Dim romVersion As String = Left(UCase(jc.qi("VerInfo").qi("RomVersion").sst("XXXX")), 4)
                Select Case romVersion
                    Case "ELOC"
                        Return LockTypeByte.eLock4
                    Case "E4_C", "FLEX", "NARC"
                        Return 16
                    Case "E4_O"
                        Return 8
                    Case "E150", "METR"
                        Return 32
                    Case "ARMS"
                        Return LockTypeByte.arms
                    Case "SNAP"
                        Return LockTypeByte.snap
                    Case Else
                        Throw New Exception(String.Format("Undefined LockType: '{0}'", romVersion))
                End Select
            End If
            Throw New Exception("Unknown LockType")
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return GetByDefaultLockType()
    End Function

    ''' <summary>
    ''' The LockType char is a character from the set: (A,U,B,O,S,C,E,X...). The default is an 'X' in all failure situations. We do not permit
    ''' an empty string. In order to get a charLockType we must first know the lockSerial Number or else know that the lock is A or an Ml2.
    ''' Ml2 or ML2 are synonyms referring to the very same level of LockServer product. We are at the Ml2 or Ml2L stage of LockServer and this
    ''' product we consider universal. We call this LockServer system Lvl2. lv is the generic prefix we and maybe others use to identify ELock level 3
    ''' or 4. For instance Lv3 or Lv4 would be legacy G3 type readers connected to the G5 server. Lvl is what we now have. A modular
    ''' LockServer system that can handle legacy devices by tweaking here and there... LockServer which we reference by the prefix ls,
    ''' lowercase lvl is the current Lvl4 or latest version Lvl4 server. IxlaLix hgas several references to Feature() and ProductID() tabled
    ''' vaues to determine and ascertain LockType characters. These routines depricate other lock type determination routines through which we
    ''' determine lock type char status when we know an LSN.
    ''' </summary>
    Public Function GetLockTypeChar(ByVal lsn As String, jc As jCollection) As String

        ' Characters 5 and 6 of the serial number select the product. A serial shorter than 6
        ' characters makes Substring throw.
        Dim lockProduct As IxlaLix.Product.ILock = IxlaLix.Helper.ProductHelper.LockProducts.Where(Function(lock) lock.Ssn = lsn.Substring(4, 2)).FirstOrDefault()
        If lockProduct IsNot Nothing Then Return lockProduct.LockTypeChar

        Return GetLockTypeCharFromLockImage(jc)
    End Function

    Private Function GetLockTypeCharFromLockImage(ByVal jc As jCollection) As String
        If jc.Contains("VerInfo") AndAlso jc.qi("VerInfo").Contains("RomVersion") Then
            ' Uses the same prefixes as GetByteLockTypeFromLockImage, and the two tables must stay
            ' in step. Anything unrecognised gives "X", never an empty string.
            Dim romVersion As String = Left(UCase(jc.qi("VerInfo").qi("RomVersion").sst("XXXX")), 4)
            Select Case romVersion
                Case "ELOC"
                    Return "U"
                Case "E4_C", "FLEX", "NARC"
                    Return "C"
                Case "E4_O"
                    Return "O"
                Case "E150", "METR"
                    Return "B"
                Case "ARMS"
                    Return "A"
                Case "SNAP"
                    Return "S"
            End Select
        End If
        Return "X"
    End Function

    Public Function GetLockObject(ByVal lsn As String, ByVal isWas As String) As jCollection
        GetLockObject = New jCollection

        Dim was As String
        ' "IS" in any letter case builds the object from the tables, and every other value reads
        ' the stored LockWas image. Both paths raise on failure, unlike most lookups here, which
        ' log and return a default.
        If isWas.ToUpper = "IS" Then
            Try
                GetLockObject = modLockServ.MakeLockObjectFromTables(lsn)
            Catch ex As Exception
                LogThisIDE_LVU(ex)
                Throw New Exception("MakeLockObjectFromTables failed for lsn: " & lsn, ex)
            End Try
        Else
            Try
                Dim rs As ADORecordset = Db.ExecuteSqlRS(String.Format("SELECT LockWas FROM lsLocks WHERE RecordType = {0} AND LockSN = '{1}'", 1, SqlEscape(lsn)))
                ' A missing record type 1 row or a NULL LockWas imports "*" instead of failing.
                If rs.EOF OrElse IsNull6(rs.Fields("LockWas")) Then
                    was = "*"
                Else
                    was = rs.Fields("LockWas").Value
                End If
                GetLockObject.importString(was)
                rs.Close()
                rs = Nothing
            Catch ex As Exception
                Throw New Exception("Failed to GetLockObject LockWas from lsLocks for lsn: " & lsn, ex)
            End Try
        End If
    End Function

    Public Function GetLockObjectIs(ByVal lsn As String) As jCollection
        GetLockObjectIs = New jCollection
        Dim lockIs As String

        ' In record type 1 rows, LockIs holds the stored lock image, while in lock rows 75 to 79
        ' the same column holds the owner name.
        Dim rs As ADORecordset = Db.ExecuteSqlRS(String.Format("SELECT LockIs FROM lsLocks WHERE RecordType = {0} AND LockSN = '{1}'", 1, SqlEscape(lsn)))
        If rs.EOF OrElse IsNull6(rs.Fields("LockIs")) Then
            ' A missing row or NULL image imports "*", as GetLockObject does for LockWas.
            lockIs = "*"
        Else
            lockIs = rs.Fields("LockIs").Value
        End If
        GetLockObjectIs.importString(lockIs)
    End Function

    Public Function GetJcObjectFromLocksLvu(ByVal lsn As String) As jCollection
        'Creates a jCollection object based on the JCOBJECT field in the LOCKS table corresponding to the LSN specified    
        Dim r As ADORecordset
        GetJcObjectFromLocksLvu = New jCollection

        Dim query As String = "SELECT jcObject " &
                              "FROM Locks " &
                              "WHERE LockSN ='" & SqlEscape(lsn) & "'"

        Try
            r = Db.ExecuteSqlRS(query)
            If Not r.EOF Then
                GetJcObjectFromLocksLvu.importString(r.Fields("JCObject").Value)
            End If
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
        Return GetJcObjectFromLocksLvu.clone
    End Function

    Private Function MakeMsgSafe(ByVal str As String) As String
        MakeMsgSafe = str
        ' Each Mid assignment overwrites exactly one character because "*" is one character long,
        ' so the length is kept. Say "Hi", & go becomes Say *Hi** * go.
        For I As Integer = 1 To MakeMsgSafe.Length
            If Not CharIsSafe(Mid(MakeMsgSafe, I, 1)) Then Mid(MakeMsgSafe, I) = "*"
        Next
    End Function

    Private Function CharIsSafe(ByVal character As String) As Boolean
        ' Commas would split the comma-joined record AddMsgBox builds, and quotes would end the
        ' SQL literal it is inserted into.
        Return Not (character = """" Or character = "'" Or character = "," Or character = "&")
    End Function

    Public Sub AddMsgBox(ByVal msg As String, Optional ByVal buttons As Integer = 0, Optional ByVal caption As String = "Please Note", Optional ByVal type As String = "DbMsgBox")
        Try
            ' The value is msg, buttons and caption joined by commas. It is not passed through
            ' SqlEscape, so apostrophes must already be replaced by MakeMsgSafe. Each call inserts
            ' a new DbKeys row under the given key name.
            Dim combstring As String = String.Format("{0},{1},{2}", MakeMsgSafe(msg), buttons, MakeMsgSafe(caption))
            Db.ExecuteSqlNonQuery(String.Format("INSERT INTO DbKeys (DbKeyName, DbKeyValue) VALUES('{0}','{1}')", SqlEscape(type), combstring))
        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try
    End Sub

#Region "SubParamCollections"
    Function GetDefaultStdLFParamsLVU(ByVal byteLockType As Byte) As jCollection
        GetDefaultStdLFParamsLVU = New jCollection
        With GetDefaultStdLFParamsLVU
            .AddList("LatchFunc", New jCollection)
            .qi("LatchFunc").qi("Latch1").i = 1
            .AddInt("RequireCanOpen", 0)
            .AddInt("NoPinReq", 0)
            .AddInt("PassageMode", 0)
            ' A bitwise test, so any type byte with the arms bit set gets 60 seconds of open time;
            ' all others get 5.
            If (byteLockType And LockTypeByte.arms) <> 0 Then
                .AddInt("LockOpenTime", 60)
            Else
                .AddInt("LockOpenTime", 5)
            End If
            .qi("LatchFunc").qi("Latch2").i = 0
            .qi("LatchFunc").qi("latch2Mode").i = 0
        End With
        Return GetDefaultStdLFParamsLVU.clone
    End Function

    Function GetDefaultMultiServoLFParamsLVU() As jCollection
        GetDefaultMultiServoLFParamsLVU = New jCollection
        Dim multiLfPrams As New jCollection
        With multiLfPrams
            Dim lname As String = ""
            ' MaxMetroServos * 8 gives 32 entries, L1 to L32. L1 is named "Main" and the rest
            ' "CS-1" to "CS-31", and only the first four are basic, active latches.
            For I As Short = 1 To MaxMetroServos * 8

                'Create new collection with key of "L" + index value
                lname = "L" & CStr(I)
                ' The return variable serves as scratch for the latch list. It is nested under
                ' LatchFunc.Multilatch below, together with OpenMode, and is then replaced by the
                ' full parameter set.
                GetDefaultMultiServoLFParamsLVU.AddList(lname, New jCollection)

                If I = 1 Then
                    GetDefaultMultiServoLFParamsLVU.qi(lname).AddString("Lname", "Main")
                Else
                    GetDefaultMultiServoLFParamsLVU.qi(lname).AddString("Lname", "CS-" & I - 1)
                End If

                If I <= MaxMetroServos Then
                    GetDefaultMultiServoLFParamsLVU.qi(lname).AddInt("LType", LatchType.BasicLatchType)
                    GetDefaultMultiServoLFParamsLVU.qi(lname).AddInt("Active", 1)
                Else
                    GetDefaultMultiServoLFParamsLVU.qi(lname).AddInt("LType", LatchType.DimplLatchType)
                    GetDefaultMultiServoLFParamsLVU.qi(lname).AddInt("Active", 0)
                End If
            Next
            GetDefaultMultiServoLFParamsLVU.AddInt("OpenMode", 0)
        End With

        With multiLfPrams
            .AddList("LatchFunc", New jCollection)
            .qi("LatchFunc").AddList("Multilatch", GetDefaultMultiServoLFParamsLVU.clone)
        End With

        multiLfPrams.AddInt("RequireCanOpen", 1)
        multiLfPrams.AddInt("NoPinReq", 0)
        multiLfPrams.AddInt("PassageMode", 0)
        multiLfPrams.AddInt("LockOpenTime", 60)

        GetDefaultMultiServoLFParamsLVU = multiLfPrams.clone
    End Function
    Function GetDefaultMultiLFParamsLVU(ByVal byteLockType As Byte) As jCollection
        Dim multiLfPrams As New jCollection
        Dim multiLatch As New jCollection
        With multiLatch
            Dim lname As String = "", active As Integer
            ' With type bit 4 set, every latch starts inactive except L32, which is set below, and
            ' RequireCanOpen is left out.
            If (byteLockType And LockTypeByte.snap) <> 0 Then
                active = 0
            Else
                active = 1
            End If
            For I As Short = 1 To 32

                'Create new collection with key of "L" + index value
                lname = "L" & CStr(I)
                .AddList(lname, New jCollection)
                .qi(lname).AddString("Lname", LvuUtility.GetDefaultLatchNameLVU(byteLockType, I))
                .qi(lname).AddInt("LType", 0)
                .qi(lname).AddInt("Active", active)
            Next
            'The second condition is for narcs to be entered from update and have the latch 32 activated so they can set a narc to 4 latches
            If (byteLockType And LockTypeByte.snap) <> 0 Then
                .qi("L32").qi("Active").i = 1
            End If

        End With
        With multiLfPrams
            .AddList("LatchFunc", New jCollection)
            .qi("LatchFunc").AddList("Multilatch", multiLatch.clone)

            If (byteLockType And LockTypeByte.snap) = 0 Then
                .AddInt("RequireCanOpen", 1)
            End If

            .AddInt("NoPinReq", 0)
            .AddInt("PassageMode", 0)
            ' Either bit 4 or the arms bit gives 60 seconds; otherwise the open time is 5.
            If (byteLockType And (LockTypeByte.snap Or LockTypeByte.arms)) <> 0 Then
                .AddInt("LockOpenTime", 60)
            Else
                .AddInt("LockOpenTime", 5)
            End If
        End With
        Return multiLfPrams.clone
    End Function

#End Region

    ''' <summary>
    ''' Takes ldcan's and ldcat's from AccessRights and puts them into a jCollection with the structure:<para/>
    ''' "CanOpen": <para/>
    '''    "LatchNum" -> value per LatchNum.<para/>
    ''' </summary>
    Function MakeCanOpenFromArLvu(ByVal lsn As String, ByVal uid As Integer) As jCollection
        ' Note that CardAccessType is not copied in here any more.
        Dim r As New ADORecordset
        Dim jc As New jCollection

        Try
            jc.AddList("CanOpen", New jCollection)
            ' Only rights not marked deleted count. Each latch number becomes key "L" plus the
            ' number with value 1, so latch 3 gives "L3", and no rows leave CanOpen empty.
            r = Db.ExecuteSqlRS(String.Format("SELECT LatchNum FROM Latch as L, AccessRights as AR WHERE L.LatchID = AR.LatchID AND AR.LockSN = '{0}' AND UserID = {1} AND Deleted = 0", SqlEscape(lsn), uid))

            While Not r.EOF
                jc.qi("CanOpen").qi("L" & r.Fields("LatchNum").Value).i = 1
                r.MoveNext()
            End While
            r.Close()

        Catch ex As Exception
            modErrorLogging.LogThisIDE_LVU(ex)
        End Try

        ' On error, the partly filled collection is returned rather than raising.
        Return jc
    End Function

    Function MakeCanOpenActiveLvu(ByVal lsn As String) As jCollection
        ' Ordered so keys are added in latch order. There is no Try here, so query errors reach
        ' the caller.
        Dim sql As String = String.Format("SELECT LatchNum FROM Latch WHERE Active = 1 AND LockSN = '{0}' ORDER BY LatchNum", SqlEscape(lsn))
        MakeCanOpenActiveLvu = New jCollection
        MakeCanOpenActiveLvu.AddList("CanOpen", New jCollection)
        Dim r As ADORecordset = Db.ExecuteSqlRS(sql)
        While Not r.EOF
            MakeCanOpenActiveLvu.qi("CanOpen").AddInt("L" & r.Fields("LatchNum").Value, 1)
            r.MoveNext()
        End While
        r.Close()
    End Function

    Private Function SqlEscape(ByVal value As String) As String
        ' Nothing becomes an empty string and single quotes are doubled. This suits values placed
        ' inside single-quoted SQL literals only.
        Return If(value, "").Replace("'", "''")
    End Function

End Module
