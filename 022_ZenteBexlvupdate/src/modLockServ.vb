' Reconciles a lock's uploaded configuration image with the database's view of the same lock.
' GetNewLockImage compares three images: the lock's image, the database image rebuilt by
' MakeLockObjectFromTables, and the stored WAS image. The PreProcess helpers then fold accepted
' user adds, removals and edits into the image sent back. ApplyImageToDb repeats the comparison
' with the Process helpers, which write SQL instead, and stores the merged image through
' UpdateTableLocksFromObject and StoreDbIs. GetNewLockImage returns isNew and pullFromGroups by
' reference for the matching ApplyImageToDb parameters, and module-level DualsToReassess is reset
' per ApplyImageToDb call and read for ReassessRedFlags.
Imports ZenteBex.JColDLL
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports DorteTia.VBLibrary
Imports IxlaLix
Imports IxlaLix.Helper
Imports IxlaLix.Product
Imports ZenteBex.lvupdate.Controllers
Imports ZenteBex.lvupdate.Helpers

Module modLockServ
    ''' <summary>
    ''' AudVol and TiltSens select the denominator in the two scaling functions; TiltSens is also
    ''' the key under which tilt sensitivity is stored in the lock image. SNAPAUDIOMAX and
    ''' SNAPTILTMAX are those denominators.
    ''' </summary>
    Public Const AudVol As String = "AudVol"
    Public Const TiltSens As String = "TiltSens"
    Public Const SNAPTILTMAX As Short = 8
    Public Const SNAPAUDIOMAX As Short = 9
    ''' <summary>
    ''' Looks up the Latch row ID for a lock serial and latch number. Callers get num from CanOpen
    ''' leaf names such as "L3" through Mid(name, 2), which gives 3.
    ''' </summary>
    Function GetLatchID(lsn As String, num As Short) As Integer
        Return GetSqlScalar("SELECT LatchID FROM Latch WHERE LockSN = '" & SqlText(lsn) & "' AND LatchNum = " & num)
    End Function
    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling each quote, so O'Neil becomes
    ''' O''Neil. Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function
    ''' <summary>
    ''' Returns True when any LanTimes value is out of range or reading them throws. SuccessRepeat
    ''' must lie in -60..359940, RetryRepeat and FailureRepeat in 0..359940, and RetryCount in
    ''' 0..99. A missing LanTimes returns False. The caller does the repair, either by removing
    ''' LanTimes or by writing defaults.
    ''' </summary>
    Function LanTimesCorrupt(jc As jCollection) As Boolean
        Try
            If jc.Contains("LanTimes") Then
                ' The plain Or evaluates all eight comparisons, and one value out of range is
                ' enough. Example: RetryCount 100 exceeds 99 and flags the whole set even when the
                ' other three values are valid.
                If jc.qi("LanTimes").qi("SuccessRepeat").i < -60 _
                    Or jc.qi("LanTimes").qi("SuccessRepeat").i > 359940 _
                    Or jc.qi("LanTimes").qi("RetryRepeat").i < 0 _
                    Or jc.qi("LanTimes").qi("RetryRepeat").i > 359940 _
                    Or jc.qi("LanTimes").qi("RetryCount").i < 0 _
                    Or jc.qi("LanTimes").qi("RetryCount").i > 99 _
                    Or jc.qi("LanTimes").qi("FailureRepeat").i < 0 _
                    Or jc.qi("LanTimes").qi("FailureRepeat").i > 359940 Then
                    LogThisIDE_LVU("Repaired corrupted LanTimes. Was: " & ControlChars.NewLine & jc.qi("LanTimes").vs(0), False)
                    Return True
                End If
            End If
        Catch ex As Exception
            ' Any exception while reading the values counts as corruption, so the caller repairs
            ' the values rather than failing the sync.
            Return True
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Same pattern for LockOpenTime, whose valid range is -1..64800. An absent value is not
    ''' corrupt, and an exception counts as corrupt. New locks get 60 written in its place, and
    ''' existing locks lose the key.
    ''' </summary>
    Function LockOpenTimeCorrupt(jc As jCollection) As Boolean
        Try
            If jc.Contains("LockOpenTime") Then
                If jc.qi("LockOpenTime").i < -1 _
                    Or jc.qi("LockOpenTime").i > 64800 Then
                    LogThisIDE_LVU("Repaired corrupted LockOpenTime. Was: " & jc.qi("LockOpenTime").i, False)
                    Return True
                End If
            End If
        Catch ex As Exception
            Return True
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Converts a device step value to the 0-99 scale used in the lock image as 99 / den * val,
    ''' with den 9 for AudVol and 8 for TiltSens. Example: audio step 3 gives 99/9*3 = 33. The
    ''' Double result is rounded when converted to Short, so tilt step 4 gives 49.5, which rounds to
    ''' 50.
    ''' </summary>
    Function ScaleToHundred(type As String, val As Short) As Short
        Dim den As Short
        If type = AudVol Then
            den = SNAPAUDIOMAX
        ElseIf type = TiltSens Then
            den = SNAPTILTMAX
        End If
        Return 99 / den * val
    End Function
    ''' <summary>
    ''' Inverse of ScaleToHundred: (val / 99) * den, rounded to Short. Example: audio 33 gives
    ''' 33/99*9 = 3, so audio round-trips exactly. Tilt 50 gives 4.04, and the default tilt 48 gives
    ''' 3.88; both round to 4.
    ''' </summary>
    Function ScaleFromHundred(type As String, val As Short) As Short
        Dim den As Short
        If type = AudVol Then
            den = SNAPAUDIOMAX
        ElseIf type = TiltSens Then
            den = SNAPTILTMAX
        End If
        Return (val / 99) * den
    End Function

    ''' <summary>
    ''' Sanitises a multilatch lock's LatchFunc edits before they are merged into the outgoing
    ''' image. If either side has OpenMode 2, the edit is set to 1 and a message is queued. Lname
    ''' and Active edits for each latch are dropped, so names and active flags sent by the lock do
    ''' not replace the database's. LType changes are only logged, and LType 0 is read as a latch
    ''' that disappeared.
    ''' </summary>
    Sub ProcessLatchEdits(toBe As jCollection, edits As jCollection, lsn As String)
        Dim j As jCollection
        Try
            If edits.Contains("LatchFunc") Then
                If edits.qi("LatchFunc").Contains("Multilatch") Then
                    LogThisIDE_LVU(lsn & ": edits.Contains Multilatch: " & vbNewLine & edits.qi("LatchFunc").qi("Multilatch").vs(0), False)

                    If edits.qi("LatchFunc").qi("Multilatch").Contains("OpenMode") Then
                        ' Both the lock's edit and the database-side image are checked; a 2 in
                        ' either one turns the edit into 1.
                        If edits.qi("LatchFunc").qi("Multilatch").qi("OpenMode").i = 2 Or _
                        toBe.qi("LatchFunc").qi("Multilatch").qi("OpenMode").i = 2 Then
                            edits.qi("LatchFunc").qi("Multilatch").qi("OpenMode").i = 1
                            AddMsgBox("Lock and Database disagree over Open Mode setting;" & vbNewLine & _
                            "Open Mode has been set to 'Single Select' to protect system integrity.", MsgBoxStyle.OkOnly, "Open Mode Discrepancy", "DbMsgBox")

                        End If
                    End If

                    ' Removals go through a fresh lookup by j.name on the edits collection rather
                    ' than through j itself.
                    For Each j In edits.qi("LatchFunc").qi("Multilatch").nodes
                        If j.Contains("Lname") Then
                            edits.qi("LatchFunc").qi("Multilatch").qi(j.name).removeName("Lname")
                        End If
                        If j.Contains("Active") Then
                            edits.qi("LatchFunc").qi("Multilatch").qi(j.name).removeName("Active")
                        End If
                        If j.Contains("LType") Then
                            'this is to check if latch is removed
                            If j.qi("LType").i = 0 Then
                                LogThisIDE_LVU("Newly absent latch: " & lsn & ":" & j.name, False)
                            Else
                                LogThisIDE_LVU("New latch (added or type changed): " & lsn & ":" & j.name, False)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the lock's user edits to the outgoing image toBe. Node names under Users are
    ''' credentials. If the lock gives a non-empty NameText that differs, ignoring case, from the
    ''' database name for that credential, the user is dropped from toBe. Otherwise Slot is copied,
    ''' and PIN is set, or removed when the edit carries an empty PIN.
    ''' </summary>
    Private Sub PreProcessUserEdits(toBe As jCollection, edits As jCollection)
        Dim pin As String = ""
        Try
            If edits.Contains("Users") Then 'we have prox user edits
                Dim uj As jCollection
                Dim username As String
                Dim accept As Boolean
                ' uj is the lock's edit entry; entries in toBe are addressed by the same
                ' credential name.
                For Each uj In edits.qi("Users").nodes
                    accept = True
                    If uj.Contains("NameText") Then
                        If uj.qi("NameText").st <> "" Then
                            username = GetUserNameFromPinLvu(uj.name)
                            If UCase(uj.qi("NameText").st) <> UCase(username) Then
                                accept = False
                                toBe.qi("Users").removeName(uj.name)
                            End If
                            LogThisIDE_LVU("Removed user from lock due to name text conflict. Db username: " & username, False)
                        End If
                    End If
                    If accept Then
                        If uj.Contains("Slot") Then
                            toBe.qi("Users").qi(uj.name).qi("Slot").i = uj.qi("Slot").ii(99999)
                        End If
                        If uj.Contains("PIN") Then
                            pin = uj.qi("PIN").st
                            If pin <> "" Then
                                toBe.qi("Users").qi(uj.name).qi("PIN").st = pin
                            Else
                                toBe.qi("Users").qi(uj.name).removeName("PIN")
                            End If
                        End If
                    End If
                    RefreshDbLockLVU(MyDbOwner)
                Next
                ' Without this removal, GetNewLockImage's final union of YourEdits into lockTB
                ' would apply the unfiltered user edits again, including those from rejected
                ' users.
                edits.removeName("Users") 'this removes the user object from Edits
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Database-side counterpart of PreProcessUserEdits, called from ApplyImageToDb. A NameText
    ''' conflict revokes both users' AccessRights on this lock, warns, and pulls both users from
    ''' their groups. Accepted edits update SlotNum in AccessRights. PIN edits update
    ''' UserDef.DualPIN and set PINBased to 1 for a non-empty PIN or 0 for an empty one. Exceptions
    ''' are logged and rethrown, so ApplyImageToDb's handler runs.
    ''' </summary>
    Private Sub ProcessUserEdits(jcDb As jCollection, edits As jCollection, lsn As String)
        Dim pin As String = ""
        Dim dbPin As String = ""
        Dim username As String = ""
        Dim j As jCollection
        Dim msg As String = ""
        Try
            If edits.Contains("Users") Then 'we have prox user edits
                XLogUserCount("ProcessUserEdits; jcEdits!Users.Count", edits)
                For Each j In edits.qi("Users").nodes
                    Dim accept As Boolean = True
                    If j.Contains("NameText") Then
                        If j.qi("NameText").st <> "" Then
                            username = GetUserNameFromPinLvu(j.name)
                            If UCase(j.qi("NameText").st) <> UCase(username) Then
                                accept = False
                                msg = "Users " & j.qi("NameText").st & "(Lock) and " & username & "(DB)" & vbNewLine _
                                    & "have both had their access to lock " & lsn & " removed" & vbNewLine _
                                    & "due to a credential conflict."
                                AddMsgBox(msg, MsgBoxStyle.Exclamation, "Process User Edit: Denied", "DbMsgBox")
                                ' The AccessRights rows are flagged rather than deleted, for both
                                ' the database owner of the credential and the user the lock
                                ' names, on this lock only.
                                ExecuteSqlNonQuery("UPDATE AccessRights SET Deleted = 1 WHERE (UserID = " _
                                                   & UserController.GetUserIdByName(username) & " OR UserID = " _
                                                   & UserController.GetUserIdByName(j.qi("NameText").st) _
                                                   & ") AND LockSN ='" & SqlText(lsn) & "'")
                                LogThisIDE_LVU("Unexpected in PUE: " & msg & " : Same Cred, different names!", False)
                                ' Action 0 makes PullUserFromGroups word its message as an
                                ' addition.
                                PullUserNameFromGroups(j.qi("NameText").st, 0)
                                PullUserNameFromGroups(username, 0)
                            End If
                        End If
                    End If
                    If accept Then
                        If j.Contains("Slot") Then
                            ' The row is matched through the user that GetUserIdFromPinLvu finds
                            ' for the credential.
                            ExecuteSqlNonQuery("UPDATE AccessRights SET SlotNum=" & j.qi("Slot").ii(99999) & " WHERE UserID = " _
                                                & GetUserIdFromPinLvu(j.name) & " AND LockSN ='" & SqlText(lsn) & "'")
                        End If
                        If j.Contains("PIN") Then
                            username = GetUserNameFromPinLvu(j.name)
                            ' The old dual PIN is read from the database image before the update,
                            ' so both the new PIN and the replaced PIN can be queued for
                            ' reassessment. Example: a change from 1111 to 2222 queues both.
                            dbPin = jcDb.qi("Users").qi(j.name).qi("PIN").sst("")
                            pin = j.qi("PIN").st
                            ' An empty PIN from the lock clears DualPIN and turns PINBased off;
                            ' any other value turns it on.
                            Dim pinbased As Short = If(pin = "", 0, 1)
                            ExecuteSqlNonQuery("UPDATE UserDef SET DualPIN='" & SqlText(pin) & "', PINBased=" & pinbased & " WHERE Username='" & SqlText(username) & "'")
                            If pin <> "" Then
                                LogThisIDE_LVU("DualPin edited for: " & username, False)
                                ' Only a non-empty PIN triggers permission-change propagation and
                                ' dual reassessment; clearing a dual PIN here does neither.
                                HandleUserPermissionChange(UserController.GetUserIdByName(username), username, lsn)
                                If IsUniqueDual Then
                                    AddToDualsToReassess(pin)
                                    AddToDualsToReassess(dbPin)
                                End If
                            End If
                        End If
                        If EfiMode Then
                            If j.Contains("Slot") OrElse j.Contains("PIN") Then
                                LogThisIDE_LVU("Lock edited user slot or DualPIN? " & ControlChars.NewLine & j.dumpString, False)
                            End If
                        End If
                    End If
                    RefreshDbLockLVU(MyDbOwner)
                Next
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears CanOpen flags for latches the Latch table marks inactive on this lock. Example: latch
    ''' 3 is inactive and the user carries CanOpen L3 = 1, so L3 becomes 0 and the change is logged.
    ''' Flags that are not already 1 are left alone. Errors are only logged.
    ''' </summary>
    Private Sub ClearCanOpenOfInactive(jc As jCollection, lsn As String, uname As String)
        Dim ln As Short
        Dim sql As String = "SELECT Latchnum FROM Latch WHERE LockSN = '" & SqlText(lsn) & "' AND Active = 0"
        Try
            Using rs = ExecuteSqlRS(sql)
                While Not rs.EOF
                    ln = CShort(rs.Fields("LatchNum").Value)
                    ' ii(0) reads a missing latch entry as 0, so that entry is skipped.
                    If jc.qi("CanOpen").qi("L" & ln).ii(0) = 1 Then
                        jc.qi("CanOpen").qi("L" & ln).i = 0
                        LogThisIDE_LVU(String.Format("User: {0} stripped of access to inactive latch {1}", uname, ln), False)
                    End If
                    rs.MoveNext()
                End While
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Folds the lock's user additions into the outgoing image toBe, enforcing the lock's user
    ''' limit and database ownership of credentials. Accepted adds are collected in jcuja and
    ''' unioned into toBe at the end; toBe is ByRef because the union returns a new collection. A
    ''' credential owned by a database user is accepted only when the names agree and the user is
    ''' not in the recycle bin. An unknown credential gets a unique name of at most 14 characters.
    ''' Errors go to the On Error handler, which logs them and still runs cleanup.
    ''' </summary>
    Private Sub PreProcessUserAdds(jcAdd As jCollection, ByRef toBe As jCollection, lsn As String)
        On Error GoTo Err_PreProcessUserAdds

        Dim jcuj As jCollection 'jCollection for temporary current user
        Dim jcuja As New jCollection
        Dim existingUser As New jCollection
        Dim userTB As New jCollection
        Dim csn As String = ""
        Dim slot As Integer
        Dim name As String = ""
        Dim uname As String = ""
        Dim dbName As String = ""
        Dim rejected As Boolean
        Dim msg As String = ""
        Dim pin As String = ""
        Dim sizeTB As Integer
        Dim userLimit As Integer
        Dim dualPin As String = ""
        Dim sql As String = ""
        Dim altName As String = ""

        Dim count As Short

        userLimit = GetUserLimitFromSn(lsn)

        jcuja.AddList("Users", New jCollection)

        'Begin Add Users deals
        If jcAdd.Contains("Users") Then
            ' sizeTB starts at the number of users already in toBe and grows with each candidate
            ' add; users already present do not count. Example: with limit 3 and two users in
            ' toBe, the first of two new credentials makes 3 and is accepted, and the second makes
            ' 4 and is denied.
            If toBe.Contains("Users") Then sizeTB = toBe.qi("Users").Count
            For Each jcuj In jcAdd.qi("Users").nodes
                If jcuj.Contains("PIN") Or jcuj.Contains("Slot") Or jcuj.Contains("NameText") Then
                    csn = jcuj.name
                    Dim cred_type = GetCredTypeFromPin(csn)

                    ' A credential of type FC is accepted only together with a Slot; otherwise the
                    ' add is logged and skipped.
                    If cred_type = "FC" AndAlso Not jcuj.Contains("Slot") Then
                        LogThisIDE_LVU("NOTICE: Unexpected Add to CredType 'FC' in PreProcessUserAdds; change rejected...", False)
                    Else
                        ' Reminders are removed from the added entry before it can be copied into
                        ' the image.
                        jcuj.removeName("Reminders")
                        ' 99999 marks "no slot"; the existing-user branch below applies only a
                        ' slot that differs from it.
                        slot = jcuj.qi("Slot").ii(99999)
                        name = jcuj.qi("NameText").sst("")

                        pin = ""
                        If jcuj.Contains("PIN") Then
                            pin = jcuj.qi("PIN").st
                        End If
                        ' A non-empty name here means the credential already belongs to a database
                        ' user.
                        uname = GetUserNameFromPinLvu(csn)
                        If uname <> "" Then 'we have DB user addition on the name
                            ' An empty lock name never conflicts; only a non-empty name that
                            ' differs, ignoring case, causes the denial.
                            If name <> "" AndAlso UCase(uname) <> UCase(name) Then
                                toBe.qi("Users").removeName(csn)
                                msg = "Lock -" & lsn & "- attempted to add a user named -" & name & "- to the system database." & vbNewLine & _
                                 "Addition denied- the credential is unavailable."
                                ' For EA credentials, the message leaves out the current owner's
                                ' name.
                                If Not cred_type = "EA" Then
                                    msg = msg & vbNewLine & "It is currently assigned to user " & uname & "."
                                End If
                                msg = msg & vbNewLine & "The credential's access to this lock has been removed."
                                AddMsgBox(msg, MsgBoxStyle.Exclamation, "Process User Add: Denied", "DbMsgBox")
                                Xlog("in PreProcessUserAdds: " & msg)
                                ' Only the database owner's rights on this lock are flagged
                                ' deleted. Both names are then pulled from groups with action 1,
                                ' which uses the removal wording.
                                ExecuteSqlNonQuery("UPDATE AccessRights SET Deleted = 1 WHERE UserID = " & UserController.GetUserIdByName(uname) & " AND LockSN = '" & SqlText(lsn) & "'")
                                PullUserNameFromGroups(uname, 1)
                                PullUserNameFromGroups(name, 1)
                            Else
                                sql = "SELECT Count(Username) FROM UserDef WHERE Username ='" & SqlText(uname) & "' AND Deleted = 1"
                                ' Zero deleted rows for the name means the user is live; the
                                ' lock's name is then replaced by the database name.
                                If GetSqlScalar(sql) = 0 Then
                                    name = uname
                                    If Not toBe.Contains("Users") Then
                                        rejected = False
                                    ElseIf toBe.qi("Users").Contains(csn) Then
                                        rejected = True
                                    Else
                                        rejected = False
                                    End If
                                    If rejected = False Then
                                        sizeTB = sizeTB + 1 'update size with additions
                                        If sizeTB <= userLimit Then
                                            dualPin = GetDualPinFromPin(csn)
                                            ' A dual PIN stored in the database overrides the PIN
                                            ' the lock sent.
                                            If dualPin <> "" Then pin = dualPin
                                            AddUserToUsersObject(uname, jcuja, slot, pin)
                                            ' A CanOpen sent by the lock is kept but cleared for
                                            ' inactive latches. Without one, MakeCanOpenActiveLvu
                                            ' builds it.
                                            If jcuj.Contains("CanOpen") Then
                                                userTB = jcuj.clone
                                                ClearCanOpenOfInactive(userTB, lsn, uname)
                                            Else
                                                userTB = MakeCanOpenActiveLvu(lsn)
                                            End If
                                            ' AddUserToUsersObject keyed its entry by the PIN
                                            ' looked up for uname, which is the credential csn
                                            ' here, so CanOpen attaches to that entry.
                                            jcuja.qi("Users").qi(csn).AddList("CanOpen", userTB.qi("CanOpen").clone)
                                        Else 'User Limit EXCEEDED
                                            LogThisIDE_LVU("Add of User: " & uname & " DENIED; this would exceed the User limit of " & userLimit & " for LockSN: " & lsn, False)
                                        End If
                                    Else 'user already in lock
                                        ' The credential is already in the image. The code works
                                        ' on a clone, fills a missing CanOpen from stored
                                        ' AccessRights, and overlays the lock's slot and PIN
                                        ' before adding the entry again.
                                        existingUser = toBe.qi("Users").qi(csn).clone
                                        If Not existingUser.Contains("CanOpen") Then
                                            LogThisIDE_LVU("NOTICE: User '" & name & "' missing CanOpen in PreProcessUserAdds...", False)
                                            userTB = MakeCanOpenFromArLvu(lsn, UserController.GetUserIdByName(name))
                                            existingUser.AddList("CanOpen", VB6SpecialMethods.AutoNew6(userTB).qi("CanOpen").clone)
                                        End If
                                        If slot <> 99999 Then
                                            existingUser.qi("Slot").i = slot
                                        End If
                                        If pin <> "" Then
                                            existingUser.qi("PIN").st = pin
                                        End If
                                        jcuja.qi("Users").AddList(csn, existingUser.clone)
                                        existingUser.ZAP()
                                    End If
                                Else 'Need to put user back into DB
                                    msg = "Lock -" & lsn & "- attempted to add user -" & name & "- to the system database." & vbNewLine & _
                                        "Addition denied- the user is in the recycle bin."
                                    AddMsgBox(msg, MsgBoxStyle.Exclamation, "Process User Add: Denied", "DbMsgBox")
                                End If
                            End If
                        Else 'we have adds on the pins
                            ' A credential unknown to the database counts toward the limit. If
                            ' within it, the entry is copied as sent, with a generated or
                            ' de-duplicated name.
                            sizeTB = sizeTB + 1 'update size with additions
                            If sizeTB <= userLimit Then
                                If name = "" Then
                                    ' Generated names are "$User" followed by GetGuid, cut to 14
                                    ' characters.
                                    name = Left("$User" & GetGuid, 14)
                                    jcuj.qi("NameText").st = name
                                Else
                                    ' Tries name2, name3 and so on until GetPinFromUsername finds
                                    ' no owner, trimming the base so the result stays within 14
                                    ' characters. Example: a taken name ABCDEFGHIJKLMNOP becomes
                                    ' ABCDEFGHIJKLM2; at count 10 the base is cut to 12
                                    ' characters.
                                    count = 2
                                    altName = ""
                                    dbName = GetPinFromUsername(name)
                                    While dbName <> ""
                                        altName = Left(name, 14 - Len(CStr(count))) & count
                                        dbName = GetPinFromUsername(altName)
                                        count = count + 1
                                    End While
                                    If altName <> "" Then
                                        name = altName
                                        jcuj.qi("NameText").st = name
                                    End If

                                End If
                                ' Any name starting with "$", including one generated above, is
                                ' blanked in NameText, so it is not sent to the lock.
                                If Left(name, 1) = "$" Then jcuj.qi("NameText").st = ""
                                If Not jcuj.Contains("CanOpen") Then
                                    VB6SpecialMethods.AutoNew6(userTB).ZAP()
                                    userTB = MakeCanOpenActiveLvu(lsn)
                                    jcuj.AddList("CanOpen", userTB.qi("CanOpen").clone)
                                End If
                                jcuja.qi("Users").AddList(csn, jcuj.clone)
                            End If
                        End If
                    End If
                End If
                VB6SpecialMethods.AutoNew6(userTB).ZAP()
                RefreshDbLockLVU(MyDbOwner)
            Next
            ' Removing Users from jcAdd stops GetNewLockImage's later union of YourAdds from
            ' adding the raw, unfiltered user entries. The filtered entries reach toBe below.
            jcAdd.removeName("Users") 'this removes the user object from jcuj
            If jcuja.qi("Users").Count > 0 Then
                toBe = jcUnionLVU(jcuja, toBe) 'for additions: jcTemp union jcAdd
            End If
        End If


' This cleanup runs on both the normal and the error path. Resume Next keeps a failure in one
' release from skipping the others.
Exit_PreProcessUserAdds:
        On Error Resume Next
        jcuj = Nothing
        jcuja.ZAP()
        jcuja = Nothing
        VB6SpecialMethods.AutoNew6(existingUser).ZAP()
        existingUser = Nothing
        VB6SpecialMethods.AutoNew6(userTB).ZAP()
        userTB = Nothing
        Exit Sub

Err_PreProcessUserAdds:
        ErrLog(Err.Number, Err.Description, "PreProcessUserAdds")
        GoTo Exit_PreProcessUserAdds
    End Sub

    ''' <summary>
    ''' Database-side counterpart of PreProcessUserAdds, called from ApplyImageToDb. For a database
    ''' user not yet on this lock, it pulls the user from groups, adopts the lock's PIN as dual PIN
    ''' when none is stored, and grants access. For a user already on the lock, it updates slot and
    ''' PIN. An unknown credential is inserted into UserDef under the lock's name or a generated
    ''' one, then granted access. Exceeding the user limit is logged and reported after the loop,
    ''' but the adds are still written.
    ''' </summary>
    Private Sub ProcessUserAdds(jcAdd As jCollection, ByRef jcInDb As jCollection, lsn As String)
        Dim jcuj As jCollection 'jCollection for temporary current user
        Dim slot As Integer
        Dim csn As String = ""
        Dim name As String = ""
        Dim pin As String = ""
        Dim pinDb As Short
        Dim sizeDb As Integer
        Dim userLimit As Integer
        Dim extantUser As Boolean
        Dim userInDb As Boolean

        Try

            userLimit = GetUserLimitFromSn(lsn)
            If jcAdd.Contains("Users") Then
                If jcInDb.Contains("Users") Then sizeDb = jcInDb.qi("Users").Count
                XLogUserCount("ProcessUserAdds; jcAdd!Users.Count", jcAdd)
                XLogUserCount("ProcessUserAdds; jcInDb!Users.Count", jcInDb)
                For Each jcuj In jcAdd.qi("Users").nodes
                    If jcuj.Contains("PIN") Or jcuj.Contains("Slot") Or jcuj.Contains("NameText") Then
                        ' In EfiMode, each added entry is dumped to the log.
                        If EfiMode Then LogThisIDE_LVU(String.Format("INFO: Added use dump: {0}", jcuj.dumpString), False)
                        csn = jcuj.name
                        slot = jcuj.qi("Slot").ii(99999)
                        name = jcuj.qi("NameText").sst("")
                        extantUser = False
                        ' pinDb records whether the lock supplied a PIN; it becomes PINbased in
                        ' the update for a user already on the lock.
                        If jcuj.Contains("PIN") Then
                            pin = jcuj.qi("PIN").st
                            pinDb = 1
                        Else
                            pin = ""
                            pinDb = 0
                        End If

                        'Check for extant user
                        Dim uid = 0
                        Dim userName = ""
                        ' uid 0 means no user owns the credential; GetUidAndNameFromPin also
                        ' returns 0 on a query error.
                        GetUidAndNameFromPin(csn, uid, userName)
                        If uid <> 0 Then  'we have DB user on x.qi("PIN")
                            ' Name conflicts and recycle-bin matches are only logged here; the
                            ' database name replaces the lock name and the add proceeds.
                            If name <> "" AndAlso UCase(userName) <> UCase(name) Then
                                LogThisIDE_LVU(String.Format("Unexpected Username conflict in ProcessUserAdds; Db: {0} - Lock: {1}", userName, name), False)
                            End If
                            Dim sql As String = "SELECT Count(Username) FROM UserDef WHERE Username ='" & SqlText(userName) & "' AND Deleted = 1"
                            If GetSqlScalar(sql) > 0 Then
                                LogThisIDE_LVU(String.Format("Unexpected in ProcessUserAdds: Username {0} found in Recycle Bin", name), False)
                            End If
                            name = userName
                            If Not jcInDb.Contains("Users") Then
                                userInDb = False
                            ElseIf jcInDb.qi("Users").Contains(csn) Then
                                userInDb = True
                            Else
                                userInDb = False
                            End If
                            If Not userInDb Then
                                sizeDb = sizeDb + 1 'update size with additions
                                If sizeDb > userLimit Then LogThisIDE_LVU("ProcessUserAdds: Exceeded User Limit", False)
                                LogThisIDE_LVU("User " & name & " added by lock " & lsn, False)
                                PullUserNameFromGroups(name, 0)

                                Dim dualPinDb As String = GetDualPinFromPin(csn)
                                ' With no stored dual PIN and a PIN from the lock, the lock's PIN
                                ' is adopted, the user is marked PIN-based, and the user is
                                ' undeleted. A different stored dual PIN is only logged and kept.
                                If dualPinDb = "" Then
                                    If pin <> "" Then
                                        extantUser = True
                                        ExecuteSqlNonQuery("UPDATE UserDef SET DualPIN='" & SqlText(pin) & "', PINbased=1, Deleted=0 WHERE Username='" & SqlText(userName) & "'")
                                    End If
                                ElseIf pin <> dualPinDb Then
                                    LogThisIDE_LVU("Unexpected in ProcessUserAdds: Mismatched Dual Pins.", False)
                                End If
                                ' Access is granted from the lock's CanOpen with force False, so
                                ' the AccessRights rows are written with Changed = 0.
                                GiveUserAccess(lsn, name, jcuj, slot, False)
                            Else
                                ' Slot is written only when the lock gave one.
                                If slot <> 99999 Then
                                    ExecuteSqlNonQuery("UPDATE AccessRights SET SlotNum = '" & slot & "' WHERE UserID = " _
                                                        & uid & " AND LockSN ='" & SqlText(lsn) & "'")
                                End If
                                If pin <> "" Then 'must be PinBased, as no 2nd pin
                                    ExecuteSqlNonQuery("UPDATE UserDef SET DualPIN='" & SqlText(pin) _
                                                       & "', PINbased=" & pinDb & " WHERE Username='" & SqlText(userName) & "'")
                                    extantUser = True
                                End If
                            End If
                            ' extantUser is set only when a PIN was written. It triggers
                            ' permission propagation and, in unique-dual mode, reassessment of
                            ' that PIN.
                            If extantUser Then 'user may be 2nd PIN add
                                LogThisIDE_LVU("DualPin ADDED to user: " & userName, False)
                                HandleUserPermissionChange(uid, userName, lsn)

                                If IsUniqueDual Then AddToDualsToReassess(pin)
                            End If
                        Else 'User NOT on DB
                            sizeDb = sizeDb + 1 'update size with additions
                            If sizeDb > userLimit Then LogThisIDE_LVU("ProcessUserAdds: Exceeded User Limit", False)
                            If name = "" Then
                                name = Left("$User" & GetGuid, 14)
                            End If
                            InsertNamedUserObjIntoUserDef(jcuj, lsn, name)
                            If Not jcuj.Contains("CanOpen") Then
                                LogThisIDE_LVU(String.Format("Unexpected in ProcessUserAdds: User {0} does not possess CanOpen.", name), False)
                            End If

                            GiveUserAccess(lsn, name, jcuj, slot, False)
                            If IsUniqueDual And pin <> "" Then AddToDualsToReassess(pin)
                        End If
                    End If
                    RefreshDbLockLVU(MyDbOwner)
                Next
                ' Reported once per call. Example: with limit 10, 9 users in the database image
                ' and 3 adds, sizeDb reaches 12 and the message reads Attempted 12, Allowed 10,
                ' Disallowed 2.
                If sizeDb > userLimit Then
                    AddMsgBox("Lock " & lsn & " attempted to add more users than are allowed." & vbNewLine & vbNewLine _
                              & "Attempted: " & sizeDb & "; Allowed: " & userLimit & "; Disallowed: " _
                              & sizeDb - userLimit, MsgBoxStyle.Exclamation, "User Limit Encountered", "DbMsgBox")
                End If
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        Finally
            jcuj = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Folds the lock's removals into toBe. A credential the lock no longer has is removed from the
    ''' image. A credential still on the lock whose removal entry carries a PIN loses only its
    ''' second PIN. Users is then stripped from remove, so GetNewLockImage's later diff of removals
    ''' out of the image does not act on user entries again.
    ''' </summary>
    Private Sub PreProcessUserRemovals(remove As jCollection, [is] As jCollection, ByRef toBe As jCollection)
        Dim jcuj As jCollection 'jCollection for temporary current user
        Try
            If remove.Contains("Users") Then 'we have user removals
                For Each jcuj In remove.qi("Users").nodes
                    If Not [is].qi("Users").Contains(jcuj.name) Then  'user is not in lock
                        toBe.qi("Users").removeName(jcuj.name)
                    Else 'user is in Lock
                        If jcuj.Contains("PIN") Then
                            toBe.qi("Users").qi(jcuj.name).removeName("PIN") 'remove second PIN if applicable
                        End If
                    End If
                    RefreshDbLockLVU(MyDbOwner)
                Next
                remove.removeName("Users") 'this removes the user object from jcuj
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Resolves a credential to user ID and name through UserDef.PIN. Both "not found" and any
    ''' error give 0 and an empty name, so callers test uid &lt;&gt; 0.
    ''' </summary>
    Private Sub GetUidAndNameFromPin(ByVal pin As String, ByRef uid As Integer, ByRef name As String)
        Try
            Using rs = ExecuteSqlRS(String.Format("SELECT UserID, Username FROM UserDef WHERE PIN = '{0}'", SqlText(pin)))
                If rs.EOF Then
                    uid = 0
                    name = ""
                Else
                    uid = CInt(rs.Fields("UserID").Value)
                    name = CStr(rs.Fields("UserName").Value)
                End If
                rs.Close()
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            uid = 0
            name = ""
        End Try
    End Sub

    ''' <summary>
    ''' Database-side counterpart of PreProcessUserRemovals. A credential gone from the lock loses
    ''' all its AccessRights on the lock and, when pullFromGroups is set, its group membership. A
    ''' credential still present loses its dual PIN if the removal carries PIN. Otherwise it loses
    ''' the AccessRights rows for each latch in its removed CanOpen. Exceptions are logged and
    ''' rethrown.
    ''' </summary>
    Private Sub ProcessUserRemovals(remove As jCollection, yours As jCollection, lsn As String, pullFromGroups As Boolean)
        Dim jcuj As jCollection 'jCollection for temporary current user
        Dim name As String = ""
        Dim uid As Integer
        Try
            If remove.Contains("Users") Then 'we have user removals
                'REMOVAL HACK:
                If Not pullFromGroups Then
                    'This is to handle a factory reset Lock (Removals, but no group info)
                    LogThisIDE_LVU("LSN " & lsn & " may have been factory reset. Pulling groups from lock.", False)
                    ExecuteSqlNonQuery("DELETE FROM AccessRightsGroup WHERE LockSN ='" & SqlText(lsn) & "'")
                End If
                XLogUserCount("ProcessUserRemovals: jcRemove!Users.Count", remove)
                For Each jcuj In remove.qi("Users").nodes
                    GetUidAndNameFromPin(jcuj.name, uid, name)
                    If Not yours.qi("Users").Contains(jcuj.name) Then  'user is not in lock
                        Xlog("User removed by lock: " & name)
                        ExecuteSqlNonQuery("DELETE FROM AccessRights WHERE UserID = " & uid & " AND LockSN ='" & SqlText(lsn) & "'")
                        If pullFromGroups Then
                            PullUserFromGroups(uid, name, 1)
                        End If
                    Else 'user present on lock
                        If jcuj.Contains("PIN") Then 'remove second PIN if applicable
                            Xlog("User 2nd PIN removed: " & name)
                            ' The dual PIN is cleared by matching the credential in UserDef.PIN,
                            ' which turns PIN-based access off. In unique-dual mode the removed
                            ' PIN is queued for reassessment.
                            ExecuteSqlNonQuery("UPDATE UserDef SET DualPin='', PinBased=0 WHERE PIN='" & SqlText(jcuj.name) & "'")
                            HandleUserPermissionChange(uid, name, lsn)
                            If IsUniqueDual Then AddToDualsToReassess(jcuj.qi("PIN").st)
                        ElseIf jcuj.Contains("CanOpen") Then
                            Xlog("Lock " & lsn & " removed Lx(s) from User " & name)
                            ' Each CanOpen leaf names a latch as "L" plus its number, so "L12"
                            ' maps to latch 12 through GetLatchID.
                            For Each jca As jCollection In jcuj.qi("CanOpen").Leaves
                                ExecuteSqlNonQuery("DELETE FROM AccessRights WHERE UserID = " & uid & " AND LockSN ='" & SqlText(lsn) & "' AND LatchID = " _
                                                   & GetLatchID(lsn, CShort(Mid(jca.name, 2))))
                            Next
                        End If
                    End If
                    RefreshDbLockLVU(MyDbOwner)
                Next
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
        'Finished clearing CanOpen & AccessRights
    End Sub

    ''' <summary>
    ''' Latch count from LatchConfig: values above 3 mean multilatch (stored as OpenMode + 4) and
    ''' give 32; anything else gives 2.
    ''' </summary>
    Function GetLatchQtyLVU(lsn As String) As Short
        If GetLatchConfig(lsn) > 3 Then
            Return 32
        End If
        Return 2 'for Standard Latch and Dual Latch locks
    End Function

    ''' <summary>
    ''' Inserts a UserDef row for a credential first uploaded by a lock. The node name becomes PIN,
    ''' and a PIN child becomes DualPIN and sets PINbased. An existing row with the same name or
    ''' credential throws; the catch only logs, so the insert is skipped and the caller continues.
    ''' The new user is then put in UserGroup with GroupID 0. Time restrictions come from the lock's
    ''' TimeRest, or an unrestricted row is created.
    ''' </summary>
    Private Sub InsertNamedUserObjIntoUserDef(user As jCollection, lsn As String, name As String)
        Try
            Dim cols As String = "", vals As String = ""
            Dim dualPin As String = ""

            Dim sql As String = String.Format("SELECT COUNT(*) FROM UserDef WHERE Username='{0}' OR PIN='{1}'", SqlText(name), SqlText(user.name))

            If GetSqlScalar(sql) > 0 Then
                Throw New Exception("Can't INSERT to UserDef: " & name & " or Pin: " & user.name & "; already exists")
            End If
            LogThisIDE_LVU(String.Format("Lock {0} has added new User '{1}' to the DB", lsn, name), False)
            AddColValForInsertUpdate("Fullname", "", True, cols, vals)
            AddColValForInsertUpdate("Company", "", True, cols, vals)
            If user.Contains("PIN") Then dualPin = user.qi("PIN").sst("")
            AddColValForInsertUpdate("DualPIN", dualPin, True, cols, vals)
            If dualPin = "" Then
                AddColValForInsertUpdate("PINbased", False, True, cols, vals)
            Else
                AddColValForInsertUpdate("PINbased", True, True, cols, vals)
            End If
            AddColValForInsertUpdate("Deleted", False, True, cols, vals)
            AddColValForInsertUpdate("UserName", name, True, cols, vals)
            AddColValForInsertUpdate("PIN", user.name, True, cols, vals)
            AddColValForInsertUpdate("PINType", GetCredTypeFromPin(user.name), True, cols, vals)
            AddColValForInsertUpdate("CreateDateTime", Now, True, cols, vals)
            ' CreateUser records the serial followed by the slot, such as "<serial> Slot3", or
            ' Slot99999 when the lock sent none.
            AddColValForInsertUpdate("CreateUser", lsn & " Slot" & user.qi("Slot").ii(99999).ToString, True, cols, vals)
            ' AccessLevel defaults to 1 and PassageMode to off when the lock omits them.
            AddColValForInsertUpdate("SuperLevel", user.qi("AccessLevel").ii(1), True, cols, vals)
            AddColValForInsertUpdate("PassageMode", user.qi("PassageMode").ii(0) <> 0, True, cols, vals)

            ExecuteSqlNonQuery("INSERT INTO UserDef (" & cols & ") VALUES(" & vals & ")")

            ' The new ID is found again by name, which the duplicate check above keeps unique.
            Dim uid As Integer = UserController.GetUserIdByName(name)

            'Put the new user in UserGroup with no Group
            ExecuteSqlNonQuery("INSERT INTO UserGroup (UserID, GroupID) VALUES(" & uid & ", " & 0 & ")")
            'Put User Time Restriction into restrict table
            If user.Contains("TimeRest") Then
                FillTimeRestTableFromUserObjectLVU(user, uid, 0)
            Else
                SetUserNoRestrictions(name)
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the user's GroupID, or 0 when the query fails. Users without a group hold GroupID 0,
    ''' as InsertNamedUserObjIntoUserDef writes.
    ''' </summary>
    Private Function GetGidForUser(uid As Integer) As Integer
        Dim gid As Integer
        Try
            gid = GetSqlScalar("SELECT GroupID FROM UserGroup WHERE UserId = " & uid)
        Catch ex As Exception
            gid = 0
        End Try
        Return gid
    End Function
    ''' <summary>
    ''' Wrapper around PullUserFromGroups that resolves the user ID from the name.
    ''' </summary>
    Sub PullUserNameFromGroups(name As String, action As Short)
        PullUserFromGroups(UserController.GetUserIdByName(name), name, action)
    End Sub
    ''' <summary>
    ''' Moves a grouped user to GroupID 0 and tells the operator why. action is used as a Boolean:
    ''' non-zero words the message as a deletion at the lock, 0 as an addition. A user with no group
    ''' gets no change and no message.
    ''' </summary>
    Sub PullUserFromGroups(uid As Integer, name As String, action As Short)
        Try
            Dim gid As Integer = GetGidForUser(uid)
            Dim state As String = ""
            Dim reason As String = ""
            If gid <> 0 Then 'was a member of a group
                ExecuteSqlNonQuery("UPDATE UserGroup SET GroupID = 0 WHERE UserID = " & uid)
                If action Then 'not adding, removing
                    state = "deleted"
                    reason = "deletion"
                Else 'adding
                    state = "added"
                    reason = "addition"
                End If
                AddMsgBox(String.Format("User {0} was {1} at the lock.{2}As a result of the {3} '{0}' was removed{2}from group ID: {4}", _
                          name, state, ControlChars.NewLine, reason, gid), MsgBoxStyle.Information, "User Pulled From Group", "DbMsgBox")
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes from a new lock's image any credential of a user in a group (GroupID &gt; 0), then
    ''' reports the count in a single message.
    ''' </summary>
    Private Sub RemoveGroupUsersFromLockObj(jc As jCollection)
        Dim count As Integer
        Dim rs = ExecuteSqlRS("Select DISTINCT Username, PIN FROM UserDef AS UD, UserGroup AS UG WHERE UD.UserID = UG.UserID AND " & _
                  "GroupID > 0")
        While Not rs.EOF
            If jc.qi("Users").Contains(rs.Fields("PIN")) Then
                jc.qi("Users").removeName(rs.Fields("PIN"))
                count = count + 1
            End If
            RefreshDbLockLVU(MyDbOwner)
            rs.MoveNext()
        End While
        rs.Close()
        If count > 0 Then
            Dim msg As String = String.Format("A new Lock attempted to upload {0} Group User(s) to the system database.{1}It is forbidden to upload such users.", count, ControlChars.NewLine)
            AddMsgBox(msg, MsgBoxStyle.Exclamation, "User Upload(s) Denied", "DbMsgBox")
            LogThisIDE_LVU(msg, False)
        End If
    End Sub

    ''' <summary>
    ''' Removes from a new lock's image the credentials of recycle-bin users (Deleted = 1), with one
    ''' message per removed user.
    ''' </summary>
    Private Sub RemoveRecycleBinUsersFromLockObj(ByRef jc As jCollection)
        Dim sql As String = "SELECT Username, PIN FROM UserDef WHERE Deleted = 1"
        Try
            With ExecuteSqlRS(sql)
                While Not .EOF
                    If jc.qi("Users").Contains(.Fields("PIN").Value) Then
                        jc.qi("Users").removeName(.Fields("PIN").Value)
                        AddMsgBox(String.Format("A new Lock attempted to upload user '{0}' to the system database.{1}The upload was denied because this user is in the recycle bin.", .Fields("UserName").Value, ControlChars.NewLine), MsgBoxStyle.Exclamation, "Upload Recycle Bin User: Denied", "DbMsgBox")
                    End If
                    .MoveNext()
                End While
                RefreshDbLockLVU(MyDbOwner)
                .Close()
            End With
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces every user's CanOpen with L1 = 1, plus L2 = 1 when LatchFunc.Latch2 is above 0, and
    ''' sets RequireCanOpen to 0. Example: Latch2 of 0 leaves users with L1 only. Errors are only
    ''' logged.
    ''' </summary>
    Private Sub InitForIndiLatch(ByRef jc As jCollection)
        Try
            Dim jcTemp As New jCollection
            jcTemp.AddList("CanOpen", New jCollection)
            jcTemp.qi("CanOpen").AddInt("L1", 1)
            If jc.qi("LatchFunc").qi("Latch2").ii(0) > 0 Then
                jcTemp.qi("CanOpen").AddInt("L2", 1)
            End If
            If jc.Contains("Users") Then
                For Each j As jCollection In jc.qi("Users").nodes
                    j.removeName("CanOpen")
                    j.AddList("CanOpen", jcTemp.qi("CanOpen").clone)
                Next
            End If
            jc.qi("RequireCanOpen").i = 0

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Sub LogLatchFunc(desc As String, jc As jCollection)
        If Not String.IsNullOrEmpty(desc) Then LogThisIDE_LVU(desc, False)
        If jc.Contains("LatchFunc") Then
            LogThisIDE_LVU(jc.qi("LatchFunc").vs(0), False)
        Else
            LogThisIDE_LVU("Unable to LogLatchFunc", False)
        End If

    End Sub

    ''' <summary>
    ''' Three-way add detection. jcDiffLVU mode 1 gives what the lock image and the database image
    ''' each added relative to WAS; mode 3 then compares the lock's adds with the database's adds.
    ''' </summary>
    Function GetYourAdds(jcYourIs As jCollection, jcMyIs As jCollection, jcWas As jCollection) As jCollection
        Dim jcYourAdds, jcMyAdds As jCollection
        jcYourAdds = jcDiffLVU(jcYourIs, jcWas, 1) 'adds
        jcMyAdds = jcDiffLVU(jcMyIs, jcWas, 1) 'adds
        Return jcDiffLVU(jcYourAdds, jcMyAdds, 3)
    End Function

    ''' <summary>
    ''' Same shape for edits: mode 2 against WAS on each side, then mode 1 between the two edit
    ''' sets.
    ''' </summary>
    Function GetYourEdits(jcLockIs As jCollection, jcDbIs As jCollection, jcWas As jCollection) As jCollection
        Dim jcYourEdits, jcMyEdits As jCollection
        jcYourEdits = jcDiffLVU(jcLockIs, jcWas, 2) 'edits
        jcMyEdits = jcDiffLVU(jcDbIs, jcWas, 2) 'edits
        Return jcDiffLVU(jcYourEdits, jcMyEdits, 1) 'differences
    End Function

    ''' <summary>
    ''' Removals reverse the diff order, WAS against the current image, so entries that existed
    ''' before and are gone now are found. The lock's set is then diffed against the database's set.
    ''' </summary>
    Function GetYourRemovals(jcLockIs As jCollection, jcDbIs As jCollection, jcLockWas As jCollection) As jCollection
        Dim jcYourDels, jcMyDels As jCollection
        jcYourDels = jcDiffLVU(jcLockWas, jcLockIs, 1) 'dels
        jcMyDels = jcDiffLVU(jcLockWas, jcDbIs, 1) 'dels
        Return jcDiffLVU(jcYourDels, jcMyDels, 1)
    End Function

    ''' <summary>
    ''' True when the lock and the database image disagree about whether LatchFunc holds a
    ''' Multilatch. This includes a lock that sent no LatchFunc while the database has a Multilatch.
    ''' </summary>
    Function MajorLatchFuncDiscrepancyExists(jcYourIs As jCollection, jcMyIs As jCollection) As Boolean
        If Not jcYourIs.Contains("LatchFunc") AndAlso jcMyIs.qi("LatchFunc").Contains("Multilatch") Then
            Return True
        ElseIf jcYourIs.qi("LatchFunc").Contains("Multilatch") AndAlso Not jcMyIs.qi("LatchFunc").Contains("Multilatch") Then
            Return True
        ElseIf Not jcYourIs.qi("LatchFunc").Contains("Multilatch") AndAlso jcMyIs.qi("LatchFunc").Contains("Multilatch") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes users from a new lock's image when their NameText and credential clash with UserDef.
    ''' A user is denied when two rows match, when the one row has a different PIN, or when the one
    ''' row has this PIN under another name, ignoring case. Users without NameText are not checked.
    ''' Users is replaced with the clone only when something was denied.
    ''' </summary>
    Private Sub RemoveConflictedUsersFromLockObject(jc As jCollection)
        'Micro checks for Register Sequencing conflicts and fullname conflicts

        Dim userIs As New jCollection
        Dim rs As ADORecordset
        userIs.AddList("Users", jc.qi("Users").clone)
        Dim denialCount As Integer
        ' The loop runs over the original while removals go to the clone, so the collection being
        ' enumerated is not changed.
        For Each j As jCollection In jc.qi("Users").nodes
            Dim denied As Boolean = False
            If j.qi("NameText").sst("") <> "" Then 'check for name and cred conflict
                rs = ExecuteSqlRS(String.Format("SELECT PIN, Username FROM UserDef WHERE PIN = '{0}' OR Username = '{1}'", SqlText(j.name), SqlText(j.qi("NameText").st)))
                If Not rs.EOF Then 'at least one
                    If rs.RecordCount > 1 Then
                        denied = True
                        Xlog(String.Format("USER CONFLICT- user's Name ({0}) and Cred ({1}) match two different users in the system DB", j.qi("NameText").st, j.name))
                    ElseIf rs.Fields("PIN").Value <> j.name Then
                        denied = True
                        Xlog(String.Format("USER CONFLICT- the user named '{0}' (cred: {1}) was found in the system DB, but using a different credential", j.qi("NameText").st, j.name))
                    ElseIf String.Compare(rs.Fields("UserName").Value, j.qi("NameText").st, True) <> 0 Then
                        denied = True
                        Xlog(String.Format("USER CONFLICT- user name '{0}' cannot use the same credential as User name '{1}'", j.qi("NameText").st, rs.Fields("UserName").Value))
                    End If
                End If
                rs.Close()
                If denied Then
                    denialCount = denialCount + 1
                    userIs.qi("Users").removeName(j.name)
                End If
            End If
        Next
        'Micro only does one Pin based denial
        'Gale has to check for dup DualPins to continue setup (you cant supress it)
        'Both, for sure should pop denied User Upload
        If denialCount > 0 Then
            jc.removeName("Users")
            jc.AddList("Users", userIs.qi("Users").clone)
            Dim msg As String = String.Format("A new Lock attempted to upload {0} conflicting credential(s) to the system database.{1}The uploads were denied.", denialCount, ControlChars.NewLine)
            AddMsgBox(msg, MsgBoxStyle.Exclamation, "User Upload(s) Denied", "DbMsgBox")
        End If
    End Sub

    ''' <summary>
    ''' In unique-dual mode only, removes a user whose second PIN is already the dual PIN of a
    ''' PIN-based database user with a different credential, ignoring case. "$$$" is the fallback
    ''' that marks a user without a PIN. Denials are applied through a clone, as in
    ''' RemoveConflictedUsersFromLockObject.
    ''' </summary>
    Private Sub RemoveBadDualPinUsers(jc As jCollection)
        '******* Gale has to check Lock's Pin2 for dup in SS's Pin2's
        'For Both, loop thru the Pin2s of new Lock (not checking field)
        'then see if a user in SS has the same Pin2 as in the lock, if so and it's not the same PIN reject the upload
        'In Micro loop thru the PIN or Pin2 whichever is the UserKey
        'compare against the field the pins are supposed to be in (DualPIN or PIN)
        '( WHERE DualPin = or Where PIN =)
        'edit out person with bad pin(s)

        If Not IsUniqueDual Then Exit Sub 'a multiuser lock upload good
        Dim rs As ADORecordset
        Dim userIs As New jCollection
        Dim denialCount As Integer

        userIs.AddList("Users", jc.qi("Users").clone)
        For Each j As jCollection In jc.qi("Users").nodes
            If j.qi("PIN").sst("$$$") <> "$$$" Then
                rs = ExecuteSqlRS(String.Format("SELECT PIN FROM UserDef WHERE DualPIN = '{0}' AND PINBased = 1", SqlText(j.qi("PIN").st)))
                If Not rs.EOF Then
                    If String.Compare(rs.Fields("PIN").Value, j.name, True) <> 0 Then 'TEMP fix for recycle bin bug
                        denialCount = denialCount + 1
                        userIs.qi("Users").removeName(j.name)
                    End If
                End If
                rs.Close()
            End If
        Next
        If denialCount > 0 Then
            jc.removeName("Users")
            jc.AddList("Users", userIs.qi("Users").clone)
            Dim msg As String = String.Format("A new Lock attempted to upload {0} User(s) with a non-unique Dual Pin.{1}The uploads were denied.", denialCount, ControlChars.NewLine)
            AddMsgBox(msg, MsgBoxStyle.Exclamation, "User Upload(s) Denied", "DbMsgBox")
        End If

    End Sub

    ''' <summary>
    ''' Applies the four new-lock user filters in turn; each one works on what the previous filter
    ''' left.
    ''' </summary>
    Private Sub RejectUnacceptableUsers(ByRef jc As jCollection)
        If jc.Contains("Users") Then
            RemoveGroupUsersFromLockObj(jc)
            RemoveRecycleBinUsersFromLockObj(jc)
            RemoveConflictedUsersFromLockObject(jc)
            RemoveBadDualPinUsers(jc)
        End If
    End Sub

    ''' <summary>
    ''' Normalises an uploaded image before comparison. Bits of type pick branches: bit 2 repairs
    ''' latch2Mode 3 to 2 and clears RequireCanOpen. A missing LatchFunc is filled from defaults
    ''' chosen by bit 4, hub, multiservo or standard. An existing lock loses corrupt LanTimes or
    ''' LockOpenTime. A new lock gets default timings, user filtering, merged latch defaults and
    ''' time zone settings. lockIs is ByRef because each union returns a new collection.
    ''' </summary>
    Public Sub ScrubLockImage(lsn As String, ByRef lockIs As jCollection, type As Byte, exist As Boolean)
        Xlog("ScrubLockImage: lock new - " & Not exist)
        If lockIs.Contains("LatchFunc") Then
            If (type And 2) <> 0 Then
                If lockIs.qi("LatchFunc").qi("latch2Mode").ii(0) = 3 Then
                    LogThisIDE_LVU("Note: Illegal Galletec Latch2Mode in ScrubLock; corrected", False)
                    lockIs.qi("LatchFunc").qi("latch2Mode").i = 2
                End If
                lockIs.qi("RequireCanOpen").i = 0
            ElseIf Not lockIs.qi("LatchFunc").Contains("Multilatch") Then
                If IsMultiServo(lsn) Then 'is multiServo
                    lockIs = jcUnionLVU(lockIs, GetDefaultMultiServoLFParamsLVU())
                    Xlog("ScrubLockImage: MultiLatch is missing from MultiServo Lock's LatchFunc")
                End If
            End If
        Else 'missing entire LatchFunc
            If ((type And 4) <> 0) OrElse IsHubLock(lsn) Then
                lockIs = jcUnionLVU(lockIs, GetDefaultMultiLFParamsLVU(type))
            ElseIf IsMultiServo(lsn) Then
                lockIs = jcUnionLVU(lockIs, GetDefaultMultiServoLFParamsLVU())
                Xlog("ScrubLockImage: MultiServo Lock is MISSING LatchFunc")
            Else
                lockIs = jcUnionLVU(lockIs, GetDefaultStdLFParamsLVU(type))
                LogThisIDE_LVU("NOTE: Lock was missing 'LatchFunc' in ScrubLockImage", False)
            End If
        End If
        ' TempLock is zeroed unless bit 1 of type is set and HardTempEnable is non-zero; a missing
        ' HardTempEnable counts as 1.
        If ((type And 1) = 0) OrElse lockIs.qi("HardTempEnable").ii(1) = 0 Then
            lockIs.qi("TempLock").i = 0 'cant determine if locked. default opposite of HardEnable
        End If

        If exist Then
            If LanTimesCorrupt(lockIs) Then lockIs.removeName("LanTimes") 'will revert to template values
            If LockOpenTimeCorrupt(lockIs) Then lockIs.removeName("LockOpenTime") 'will revert to template values
        Else 'is a new Lock
            ' When IsAccessDb is true, a new lock with LanTimes gets SuccessRepeat -60 if bit 4 is
            ' set, and NetworkLock 0 otherwise. Otherwise NetworkLock is zeroed only when
            ' HardNetEnable is 0.
            If IsAccessDb() Then 'Micro does not agree with this (only set -60 success)
                If lockIs.Contains("LanTimes") Then
                    If (type And 4) <> 0 Then
                        lockIs.qi("LanTimes").qi("SuccessRepeat").i = -60
                    Else 'SnapStd does not want a -60
                        lockIs.qi("NetworkLock").i = 0
                    End If
                End If
            ElseIf lockIs.qi("HardNetEnable").ii(1) = 0 Then 'this is for Gale Discreet only
                lockIs.qi("NetworkLock").i = 0
            End If
            RejectUnacceptableUsers(lockIs)  'pull bad users from object

            ' The defaults 43200, 1800, 2 and 10800 all lie inside the ranges LanTimesCorrupt
            ' checks, so the repaired image passes.
            If LanTimesCorrupt(lockIs) Then
                'code a default LanTimes
                lockIs.qi("LanTimes").qi("SuccessRepeat").i = 43200
                lockIs.qi("LanTimes").qi("RetryRepeat").i = 1800
                lockIs.qi("LanTimes").qi("RetryCount").i = 2
                lockIs.qi("LanTimes").qi("FailureRepeat").i = 10800
                LogThisIDE_LVU("Note: Lock attempted to upload corrupt LanTimes values", False)
            End If
            If LockOpenTimeCorrupt(lockIs) Then
                lockIs.qi("LockOpenTime").i = 60
                LogThisIDE_LVU("Note: Lock attempted to upload corrupt LockOpenTime value", False)
            End If
            ' For bit 4 locks, when UseCanOpen is 0 it becomes 1 and every user receives CanOpen
            ' L32 = 1.
            If (type And 4) <> 0 Then
                lockIs = jcUnionLVU(lockIs, GetDefaultMultiLFParamsLVU(type))
                'need to force fill UseCanOpen, Latch32 CanOpen =1 for all, make RequireCanOpen IndiLatch style
                If lockIs.qi("UseCanOpen").ii(0) = 0 Then
                    lockIs.qi("UseCanOpen").i = 1 'convert former MultiServo to IndiSlave
                    For Each j As jCollection In lockIs.qi("Users").nodes
                        j.qi("CanOpen").qi("L32").i = 1
                    Next
                    LogThisIDE_LVU("Note: Converted Lock for use with IndiSlave FW", False)
                End If
            ElseIf IsMultiServo(lsn) Then
                'See if we want to put "1" in defaultStdParams["DoorJamSense"] to protect dooropen feature (that alone should lock Multis)
                Xlog("'Completing' LatchFunc of new MultiServo Lock.")
                lockIs = jcUnionLVU(lockIs, GetDefaultMultiServoLFParamsLVU())
            ElseIf IsHubLock(lsn) OrElse lockIs.qi("LatchFunc").Contains("Multilatch") Then
                lockIs = jcUnionLVU(lockIs, GetDefaultMultiLFParamsLVU(type))
            ElseIf Not lockIs.Contains("RequireCanOpen") Then
                InitForIndiLatch(lockIs)
                LogThisIDE_LVU("Note: Updated LockSN: " & lsn & " for use in IndiLatch system", False)
            End If

            ' New locks get the default time zone name and its bias, DST on, and the same
            ' FirstSpring and LastFall values that RepairMyTime writes.
            Dim tzName = GetDefaultTZname()
            lockIs.qi("Time").qi("TimezoneName").st = tzName
            lockIs.qi("Time").qi("Timezone").i = GetTzBIASfromName(tzName)
            lockIs.qi("Time").qi("UseDST").i = 1
            lockIs.qi("Time").qi("FirstSpring").i = 7
            lockIs.qi("Time").qi("LastFall").i = 124
        End If
    End Sub

    ''' <summary>
    ''' Clears a lock's access rights in two steps per table. Rows neither completed nor deleted are
    ''' deleted outright, then every remaining row is flagged Deleted = 1, Completed = 0. Running
    ''' the update first would flag the pending rows, and the delete would then match nothing.
    ''' </summary>
    Private Sub RemoveAllLockAccessRights(lsn As String)
        Try
            ExecuteSqlNonQuery(String.Format("DELETE FROM AccessRights WHERE Completed = 0 And Deleted = 0 And LockSN = '{0}'", SqlText(lsn)))
            ExecuteSqlNonQuery(String.Format("UPDATE AccessRights SET Deleted = 1, Completed=0 WHERE LockSN = '{0}'", SqlText(lsn)))

            ExecuteSqlNonQuery(String.Format("DELETE FROM AccessRightsGroup WHERE Completed = 0 And Deleted = 0 And LockSN = '{0}'", SqlText(lsn)))
            ExecuteSqlNonQuery(String.Format("UPDATE AccessRightsGroup SET Deleted = 1, Completed=0 WHERE LockSN = '{0}'", SqlText(lsn)))
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' True only when a product is registered for the serial and that product reports IsDylan, read
    ''' late-bound through Object.
    ''' </summary>
    Function IsDylan(lsn As String) As Boolean
        Dim p As Object = ProductHelper.GetByLsn(lsn)
        Return p IsNot Nothing AndAlso p.IsDylan
    End Function
#Region "If we want to validate LatchFunc"

    ''' <summary>
    ''' When the lock and the database disagree about Multilatch, the lock's LatchFunc replaces the
    ''' one in jc. If the lock sent no LatchFunc, jc keeps its own or gets standard defaults, and
    ''' LatchFunc is dropped from lockWas. The states before and after are logged.
    ''' </summary>
    Sub ValidateLatchFunc(lockIs As jCollection, ByRef jc As jCollection, ByRef lockWas As jCollection, lsn As String)
        If MajorLatchFuncDiscrepancyExists(lockIs, jc) Then
            LogThisIDE_LVU("Major LatchFunc Discrepancy for LSN: " & lsn, False)
            LogLatchFunc("Your LatchFunc", lockIs)
            LogLatchFunc("LatchFunc ToBe BEFORE", jc)
            If Not lockIs.Contains("LatchFunc") Then
                lockWas.removeName("LatchFunc") 'tricks new determination of jcAdd
                If Not jc.Contains("LatchFunc") Then
                    jc.AddList("LatchFunc", GetDefaultStdLFParamsLVU(1).qi("LatchFunc"))
                End If
            Else
                jc.removeName("LatchFunc")
                jc.AddList("LatchFunc", lockIs.qi("LatchFunc"))
            End If
            LogLatchFunc("LatchFunc ToBe AFTER", jc)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Builds the image to send to the lock. A serial missing from Locks is new: its image is
    ''' cloned, scrubbed as new and returned, with dbIs empty. For a known lock, the upload is
    ''' scrubbed in place and dbIs is rebuilt from the tables. The lock's adds, removals and edits
    ''' since WAS are filtered and merged into a clone of dbIs. pullFromGroups is True only when the
    ''' lock reports users and the product, if known, can delete users.
    ''' </summary>
    Function GetNewLockImage(lsn As String, ByRef lockIs As jCollection, ByRef dbIs As jCollection, ByRef [isNew] As Boolean, ByRef pullFromGroups As Boolean) As jCollection
        Dim lockTB As jCollection, lockWas As jCollection
        Dim YourAdds As jCollection, YourRemovals As jCollection, YourEdits As jCollection
        Dim type As Byte
        Dim lockSizeCurrent As Integer
        Try
            type = GetByteLockType(lsn, lockIs)

            If lockIs.Contains("Users") Then lockSizeCurrent = lockIs.qi("Users").Count
            pullFromGroups = lockSizeCurrent > 0

            ' When Product is Nothing, the lock's user count alone decides.
            If clsUpdate.LockSyncController.Product IsNot Nothing Then
                If Not clsUpdate.LockSyncController.Product.CanDeleteUser Then
                    pullFromGroups = False
                End If
            End If

            XLogUserCount("GetNewLockImage: jcLockIs!Users.Count", lockIs)
            If GetSqlScalar("SELECT COUNT(*) from Locks WHERE LockSN='" & SqlText(lsn) & "'") = 0 Then
                [isNew] = True
                dbIs = New jCollection
                LogThisIDE_LVU(String.Format("Evaluating NEW Lock SN {0} in GetNewLockImage", lsn), False)
                lockTB = lockIs.clone

                ' Comparing the counts before and after ScrubLockImage shows how many users
                ' RejectUnacceptableUsers dropped.
                Dim beforCount = lockTB.qi("Users").Count()
                ScrubLockImage(lsn, lockTB, type, False)
                Dim afterCount = lockTB.qi("Users").Count()
                If beforCount <> afterCount Then
                    LogThisIDE_LVU(String.Format("ATTN: New Lock User(s) were denied: UserCnt before: {0} after: {1}", beforCount, afterCount), False)
                End If
            Else 'lock is on DB; get last time info
                [isNew] = False
                ScrubLockImage(lsn, lockIs, type, True)
                lockWas = GetLockObject(lsn, "WAS")
                ' A WAS image with fewer than 10 entries is treated as never synced, and a clone
                ' of the lock's own image is used as WAS.
                If lockWas.Count < 10 Then
                    LogThisIDE_LVU("FIRST TIME CONNECTION FOR LOCK MANUALLY ADDED TO DB: " & lsn, False)
                    lockWas = lockIs.clone
                    ' LatchFunc (for bit 32 types that are not Dylan products), HardNetEnable and
                    ' HardTempEnable are removed from this WAS, so they no longer match WAS in the
                    ' diffs below.
                    If ((type And 32) <> 0) AndAlso Not IsDylan(lsn) Then
                        lockWas.removeName("LatchFunc")
                    End If
                    lockWas.removeName("HardNetEnable")
                    lockWas.removeName("HardTempEnable")
                Else
                    Dim userCntPrev As Integer
                    If lockWas.Contains("Users") Then
                        userCntPrev = lockWas.qi("Users").Count
                    Else
                        userCntPrev = 0
                    End If
                    XLogUserCount("After PREVIOUS Update, LOCK USER COUNT", lockWas)
                    ' A lock that reports no users after having users in its last WAS is treated
                    ' as factory reset. All its AccessRights and AccessRightsGroup rows are
                    ' deleted or flagged.
                    If lockSizeCurrent = 0 AndAlso userCntPrev > 0 Then
                        LogThisIDE_LVU("LSN " & lsn & " may have been Factory Reset;" & ControlChars.NewLine & "  - Deleting all of Lock's AR and ARG records...", False)
                        RemoveAllLockAccessRights(lsn)
                    End If
                End If
                dbIs = MakeLockObjectFromTables(lsn)
                lockTB = dbIs.clone
                XLogUserCount("Enter GetNewLockImage() with DB USER COUNT", lockTB)
                If (type And 4) = 0 Then
                    'this should also push for NumTempLocks=0;TempLock=0;TempLockWas=0 ETC
                    ValidateLatchFunc(lockIs, lockTB, lockWas, lsn)
                End If
                ' These entries are removed from both the database copy and the WAS copy, so only
                ' the lock's values take part in the diffs.
                If lockIs.Contains("VerInfo") Then
                    lockTB.removeName("VerInfo")
                    lockWas.removeName("VerInfo")
                End If
                If lockIs.Contains("CardAccessType") Then
                    lockTB.removeName("CardAccessType")
                    lockWas.removeName("CardAccessType")
                End If
                YourAdds = GetYourAdds(lockIs, lockTB, lockWas)

                If VB6SpecialMethods.AutoNew6(YourAdds).Count > 0 Then
                    ' UseCanOpen and RequireCanOpen are never taken from the lock's adds, removals
                    ' or edits. For bit 4 locks, LatchFunc adds are ignored as well.
                    YourAdds.removeName("UseCanOpen")
                    YourAdds.removeName("RequireCanOpen")
                    If (type And 4) <> 0 Then
                        YourAdds.removeName("LatchFunc")
                    End If
                    PreProcessUserAdds(YourAdds, lockTB, lsn)
                End If
                YourRemovals = GetYourRemovals(lockIs, lockTB, lockWas)
                If VB6SpecialMethods.AutoNew6(YourRemovals).Count > 0 Then
                    ' The lock may not remove NetworkLock. Removals of LanTimes, LockOpenTime,
                    ' Time, UseCanOpen, RequireCanOpen, Alerts and LatchFunc are also dropped, so
                    ' lockTB keeps the database's entries for them.
                    If YourRemovals.Contains("NetworkLock") Then
                        LogThisIDE_LVU("WARN: Lock tried to remove NetworkLock parameter - DENIED!", False)
                        YourRemovals.removeName("NetworkLock")
                    End If
                    YourRemovals.removeName("LanTimes")
                    YourRemovals.removeName("LockOpenTime")
                    YourRemovals.removeName("Time")
                    YourRemovals.removeName("UseCanOpen")
                    YourRemovals.removeName("RequireCanOpen")
                    YourRemovals.removeName("Alerts")
                    YourRemovals.removeName("LatchFunc")
                    PreProcessUserRemovals(YourRemovals, lockIs, lockTB)
                End If
                YourEdits = GetYourEdits(lockIs, lockTB, lockWas)
                If VB6SpecialMethods.AutoNew6(YourEdits).Count > 0 Then
                    If (type And 4) <> 0 Then
                        YourEdits.removeName("LatchFunc")
                    Else
                        ' Bit 4 locks ignore LatchFunc edits entirely; other types pass them
                        ' through ProcessLatchEdits.
                        ProcessLatchEdits(lockTB, YourEdits, lsn)
                    End If
                    YourEdits.removeName("UseCanOpen")
                    YourEdits.removeName("RequireCanOpen")
                    PreProcessUserEdits(lockTB, YourEdits)
                    If YourEdits.Contains("Time") Then
                        If YourEdits.qi("Time").Contains("Timezone") Then
                            ' An edit to the time zone bias renames the zone from the bias, with "
                            ' Changed" appended; a missing bias reads as -6.
                            lockTB.qi("Time").qi("TimezoneName").st = MakeTzNameFromBias(YourEdits.qi("Time").qi("Timezone").ii(-6)) & " Changed"
                        End If
                    End If
                End If
                ' Merge order: adds are unioned in, removals are diffed out, and edits are unioned
                ' last. User entries were already folded into lockTB by the PreProcess helpers and
                ' removed from these sets.
                lockTB = jcUnionLVU(YourAdds, lockTB)
                lockTB = jcDiffLVU(lockTB, YourRemovals, 1) 'removes removals
                lockTB = jcUnionLVU(YourEdits, lockTB)
                If (type And 4) <> 0 Then
                    ' For bit 4 locks, FeatureByte is copied straight from the lock.
                    lockTB.qi("FeatureByte").i = lockIs.qi("FeatureByte").i
                End If
                ' Stat is carried over from WAS into the outgoing image.
                If lockWas.Contains("Stat") Then
                    lockTB.AddList("Stat", lockWas.qi("Stat").clone)
                End If
                YourAdds.ZAP()
                YourRemovals.ZAP()
                YourEdits.ZAP()
                lockWas.ZAP()
            End If 'end lock is on DB; get last time info
            ' Diagnostics only. The empty catch keeps a missing LatchFunc from failing the update.
            If LogAll Then
                XLogUserCount("GetNewLockImage() SENDING TO LOCK USER COUNT", lockTB)
                Try
                    If lockTB.qi("LatchFunc").Contains("Multilatch") Then
                        Xlog("GetNewLockImage sending MULTILATCH to Lock")
                    Else
                        Xlog("GetNewLockImage NOT sending MULTILATCH to Lock")
                    End If
                Catch ex As Exception

                End Try

            End If
            Return lockTB
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Saves the database-side image text as LockIS, with IsTime, in the lsLocks row with
    ''' RecordType 1. An existing row is updated; otherwise a row is inserted that also sets
    ''' PollTime and UpdateTime. Errors are logged and rethrown.
    ''' </summary>
    Sub StoreDbIs(lsn As String, img As String)
        Try
            Dim sql As String
            If GetSqlScalar("SELECT COUNT(*) FROM lsLocks WHERE LockSN = '" & SqlText(lsn) & "' AND RecordType = 1") > 0 Then
                sql = "UPDATE lsLocks SET LockIS = '" & SqlText(img) & "', IsTime = " & TimeFunction & " WHERE LockSN = '" & SqlText(lsn) & "' AND RecordType = 1"
            Else
                sql = "INSERT INTO lsLocks(Recordtype, LockSN, IsTime, PollTime, UpdateTime, LockIs) VALUES(1, '" & SqlText(lsn) & "', " & TimeFunction & ", " & TimeFunction & ", " & TimeFunction & ", '" & SqlText(img) & "')"
            End If
            ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same upsert for the WAS image, into LockWas with WasTime. Unlike StoreDbIs, errors here are
    ''' only logged.
    ''' </summary>
    Sub StoreLockWas(lsn As String, img As String)
        Try
            Dim sql As String
            If GetSqlScalar("SELECT COUNT(*) FROM lsLocks WHERE LockSN = '" & SqlText(lsn) & "' AND RecordType = 1") > 0 Then
                sql = "UPDATE lsLocks SET WasTime = " & TimeFunction & ", LockWas = '" & SqlText(img) & "' WHERE LockSN = '" & SqlText(lsn) & "' AND RecordType = 1"
            Else
                sql = "INSERT INTO lsLocks(Recordtype, LockSN, WasTime, PollTime, LockWas) VALUES(1, '" & SqlText(lsn) & "', " & TimeFunction & ", " & TimeFunction & ", '" & SqlText(img) & "')"
            End If
            ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the image's user count, or notes that Users is absent.
    ''' </summary>
    Sub XLogUserCount(msg As String, jc As jCollection)
        If jc.Contains("Users") Then
            Xlog(msg & ": " & jc.qi("Users").Count)
        Else
            Xlog(msg & ":  does NOT have a Users Collection!")
        End If
    End Sub

    ''' <summary>
    ''' Writes the agreed image into the database. For a known lock, the lock's adds, removals and
    ''' edits relative to dbIs and WAS go through the Process helpers, in that order. Locks and
    ''' Latch rows are then rewritten from the merged image, and a new lock also gets users and
    ''' access rights. The merged image is saved as LockIS. In unique-dual mode, dual PINs are
    ''' reassessed: all of them for a new lock, otherwise only those queued. On failure the update
    ''' time is set and the exception rethrown.
    ''' </summary>
    Sub ApplyImageToDb(lsn As String, lockToBe As jCollection, dbIs As jCollection, pullFromGroups As Boolean, [isNew] As Boolean)
        Dim sw = New Stopwatch()

        Try
            sw.Start()

            Xlog("BEGIN: ApplyImageToDb (" & lsn & ")")
            XLogUserCount("ApplyImageToDb given: jcInDb!Users.Count", dbIs)
            XLogUserCount("ApplyImageToDb given: Lock Users Count", lockToBe)

            Dim lockToBeClone = lockToBe.clone

            DualsToReassess = "" 'This is a String that starts empty each Sync Session and holds dualpin that need to be investigated
            Dim lockWas As jCollection, joinOfLockAndDb As jCollection
            Dim YourAdds As jCollection, YourRemovals As jCollection, YourEdits As jCollection
            Dim type = GetByteLockType(lsn, lockToBeClone)   'For Flag Deductions

            ' For an existing bit 4 lock, unless the UpgradeState setting is DbSelected, LatchFunc
            ' is replaced by the one rebuilt from the Latch table, so the lock's latch settings
            ' are not written.
            If ((type And 4) <> 0) AndAlso Not [isNew] AndAlso SettingsHelper.DbGet("UpgradeState", "NA") <> "DbSelected" Then
                lockToBeClone.removeName("LatchFunc")
                lockToBeClone.AddList("LatchFunc", GetLFParamsLVU(lsn).qi("LatchFunc")) 'Use DB LatchFunc
            End If
            ' joinOfLockAndDb is the copy written to the tables; lockToBeClone is used for the
            ' diffs and then released.
            joinOfLockAndDb = lockToBeClone.clone

            RefreshDbLockLVU(MyDbOwner)
            If [isNew] Then 'All other info newly in joinOfLockAndDb
                LogThisIDE_LVU("Uploading New Lock SN " & lsn & " into system", False)
            Else
                lockWas = GetLockObject(lsn, "WAS")
                'repair corrupt times if any
                If LanTimesCorrupt(joinOfLockAndDb) Then
                    ' Corrupt LanTimes and LockOpenTime are dropped from the copy written to the
                    ' tables.
                    joinOfLockAndDb.removeName("LanTimes")
                    LogThisIDE_LVU("WARN: LanTimes corrupted on LockSN: " & lsn, False)
                End If
                If LockOpenTimeCorrupt(joinOfLockAndDb) Then
                    joinOfLockAndDb.removeName("LockOpenTime")
                    LogThisIDE_LVU("WARN: LockOpenTime corrupted on LockSN: " & lsn, False)
                End If
                RefreshDbLockLVU(MyDbOwner)

                ' A LatchFunc discrepancy here is only logged.
                If (type And 4) = 0 AndAlso MajorLatchFuncDiscrepancyExists(lockToBeClone, dbIs) Then
                    'should never be problem with Multilatch (Hub Make or Model repair software)
                    LogThisIDE_LVU("WARN: Unexpected LatchFunc Discrepancy in ApplyImageToDb!", False)
                    LogLatchFunc("Lock LatchFunc", lockToBeClone)
                    LogLatchFunc("Db LatchFunc", dbIs)
                End If

                YourAdds = GetYourAdds(lockToBeClone, dbIs, lockWas)
                If VB6SpecialMethods.AutoNew6(YourAdds).Count > 0 Then
                    ProcessUserAdds(YourAdds, dbIs, lsn)
                End If

                YourRemovals = GetYourRemovals(lockToBeClone, dbIs, lockWas)
                If VB6SpecialMethods.AutoNew6(YourRemovals).Count > 0 Then
                    'hack attempt
                    YourRemovals.removeName("Alerts")

                    ProcessUserRemovals(YourRemovals, lockToBeClone, lsn, pullFromGroups)
                End If

                YourEdits = GetYourEdits(lockToBeClone, dbIs, lockWas)
                If VB6SpecialMethods.AutoNew6(YourEdits).Count > 0 Then
                    ProcessUserEdits(dbIs, YourEdits, lsn)
                End If
                ' dbIs is released as well, so it cannot be used after this block.
                YourAdds.ZAP()
                YourAdds = Nothing
                YourRemovals.ZAP()
                YourRemovals = Nothing
                YourEdits.ZAP()
                YourEdits = Nothing
                lockToBeClone.ZAP()
                lockToBeClone = Nothing
                lockWas.ZAP()
                lockWas = Nothing
                dbIs.ZAP()
                dbIs = Nothing
            End If

            RefreshDbLockLVU(MyDbOwner)
            ' Every lock gets its Locks row written. Users and access rights are written from the
            ' image only for a new lock, since an existing lock had its changes applied above.
            UpdateTableLocksFromObject(lsn, joinOfLockAndDb)
            If [isNew] Then
                UpdateTablesUsers_AccessFromObject(lsn, joinOfLockAndDb)
            End If

            StoreDbIs(lsn, joinOfLockAndDb.dumpString)

            RefreshDbLockLVU(MyDbOwner)
            If IsUniqueDual Then
                If [isNew] Then
                    ReassessRedFlags("")
                ElseIf DualsToReassess <> "" Then
                    ReassessRedFlags(DualsToReassess)
                End If
            End If
            joinOfLockAndDb.ZAP()
            joinOfLockAndDb = Nothing
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            SetUpdateTime(lsn)
            Throw
        Finally
            sw.Stop()
            Xlog("END: ApplyImageToDb (" & lsn & ") in " & sw.ElapsedMilliseconds & " milliseconds")
        End Try
    End Sub

    ''' <summary>
    ''' Creates user and access records for a newly uploaded lock. All of the lock's AccessRights
    ''' rows are deleted first, then each credential is matched against UserDef by PIN or name. With
    ''' no match, a new user is inserted and granted access. Two rows, a different PIN or a
    ''' different name rejects the user, as does group membership, and rejected users are removed
    ''' from toBe. A clean match takes the user's settings from the database and grants access with
    ''' force True.
    ''' </summary>
    Private Sub UpdateTablesUsers_AccessFromObject(lsn As String, toBe As jCollection)
        Dim credential As String = ""
        Dim username As String = ""
        Dim dbUserName As String = ""
        Dim jcUser As jCollection
        Dim reject, denial, groupMember As Boolean
        Dim msg As String = ""
        Try
            ExecuteSqlNonQuery("DELETE FROM AccessRights WHERE LockSN='" & SqlText(lsn) & "'") ' we have sync

            If toBe.Contains("Users") Then
                For Each jcUser In toBe.qi("Users").nodes
                    credential = jcUser.name
                    username = Trim(jcUser.qi("NameText").sst(""))
                    reject = False
                    denial = False
                    groupMember = False
                    dbUserName = ""

                    Using rs = ExecuteSqlRS(String.Format("SELECT * FROM UserDef WHERE PIN='{0}' OR Username='{1}'", SqlText(credential), SqlText(username)))
                        If rs.EOF Then
                            dbUserName = username
                            denial = True
                        Else

                            If rs.RecordCount > 1 Then
                                reject = True
                                LogThisIDE_LVU("UPDATE VIOLATION- User denied: User name and PIN exist in separate records! in UpdateTablesUsers_AccessFromObject", False)
                                ' In the two-row case, the message names the row that does not
                                ' match the lock's name; if the first row is the name match, the
                                ' recordset moves to the second.
                                If UCase(rs.Fields("UserName").Value) = UCase(username) Then rs.MoveNext()
                                dbUserName = rs.Fields("UserName").Value
                            Else 'can be found by PIN and/or Name text
                                dbUserName = rs.Fields("UserName").Value
                                If rs.Fields("PIN").Value <> credential Then 'requesting a new credential that's been removed
                                    reject = True
                                    LogThisIDE_LVU("UPDATE VIOLATION - User denied: User PIN changed! in UpdateTablesUsers_AccessFromObject", False)
                                ElseIf GetGidForUser(rs.Fields("UserID")) <> 0 Then
                                    groupMember = True
                                    LogThisIDE_LVU("UPDATE VIOLATION - User denied: User is Group member! in UpdateTablesUsers_AccessFromObject", False)
                                ElseIf username <> "" Then
                                    ' This name comparison is case-sensitive, unlike the UCase
                                    ' comparisons elsewhere in the module.
                                    If username <> dbUserName Then
                                        reject = True
                                        LogThisIDE_LVU("UPDATE VIOLATION - User denied: User Name conflict! in UpdateTablesUsers_AccessFromObject", False)
                                    End If
                                ElseIf Left(dbUserName, 1) <> "$" Then
                                    username = dbUserName
                                    jcUser.qi("NameText").st = dbUserName
                                End If
                            End If
                        End If

                        If reject Then 'we have an error condition
                            msg = "Lock -" & lsn & "- attempted to add a user named -" & username & "- to the system database." & vbNewLine & _
                            "Addition denied- the credential is unavailable."
                            ' PINType is read from the current row, which in the two-row case may
                            ' be the row reached by MoveNext. For EA credentials, the owner's name
                            ' is not shown.
                            If rs.Fields("PINType").Value <> "EA" Then
                                msg = msg & vbNewLine & "It is currently assigned to user -" & dbUserName & "-."
                            End If
                            AddMsgBox(msg, MsgBoxStyle.Exclamation, "Lock User Add Denied", "DbMsgBox")
                            LogThisIDE_LVU(msg, False)
                            'sweep the lock of this user as if it never existed, not add to AR file
                            toBe.qi("Users").removeName(credential)
                        ElseIf groupMember Then
                            msg = "Lock -" & lsn & "- attempted to add a user named -" & username & "- to the system database." & vbNewLine & _
                             "Addition denied- The user is a Group member."
                            AddMsgBox(msg, MsgBoxStyle.Exclamation, "Lock User Add Denied", "DbMsgBox")
                            LogThisIDE_LVU(msg, False)
                            toBe.qi("Users").removeName(credential)
                        ElseIf denial Then
                            'sweep the lock of this user as if it never existed
                            If dbUserName = "" Then
                                dbUserName = Left("$User" & GetGuid, 14)
                            End If
                            InsertNamedUserObjIntoUserDef(jcUser, lsn, dbUserName)
                            GiveUserAccess(lsn, dbUserName, jcUser, jcUser.qi("Slot").ii(99999), False)
                        Else
                            ExecuteSqlNonQuery(String.Format("UPDATE UserDef SET Deleted=0 WHERE Username='{0}'", SqlText(dbUserName)))
                            'set up AccessRights file here
                            jcUser.qi("AccessLevel").i = rs.Fields("Superlevel").Value
                            If rs.Fields("PassageMode").Value = True Then
                                jcUser.qi("PassageMode").i = 1
                            Else
                                jcUser.qi("PassageMode").i = 0
                            End If
                            jcUser.removeName("TimeRest")
                            jcUser.AddList("TimeRest", MakeRestrictsObjectLVU(username))
                            If jcUser.Contains("PIN") Then
                                ' The database decides the second PIN. A PIN-based user gets the
                                ' stored DualPIN, a user who is not PIN-based loses the lock's
                                ' PIN, and a PIN-based user whose lock entry had no PIN gets one
                                ' added.
                                If Not CBool(rs.Fields("PINbased").Value) Or rs.Fields("DualPIN").Value <> jcUser.qi("PIN").st Then
                                    If rs.Fields("PINbased").Value Then
                                        jcUser.qi("PIN").st = rs.Fields("DualPIN").Value
                                    Else
                                        jcUser.removeName("PIN")
                                    End If
                                End If
                            Else
                                If rs.Fields("PINbased").Value Then 'shouldnt happen, but just to be safe
                                    jcUser.AddString("PIN", rs.Fields("DualPIN").Value)
                                End If
                            End If
                            GiveUserAccess(lsn, dbUserName, jcUser, jcUser.qi("Slot").ii(99999), True)
                        End If
                        RefreshDbLockLVU(MyDbOwner)
                        rs.Close()
                    End Using

                Next
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Maps False to 0 and True to 1; GetLFParamsLVU still uses it for the Active column.
    ''' </summary>
    <Obsolete>
    Function BoolToInt(bool As Boolean) As Integer
        If bool = False Then
            Return 0
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Builds LatchFunc parameters from the Latch and Locks tables; with no Latch rows it returns
    ''' defaults by type. LatchConfig above 3 means multilatch: each latch's LType, Lname and Active
    ''' come from its row, and OpenMode is LatchConfig - 4, so 5 gives 1. Otherwise LatchConfig
    ''' becomes latch2Mode, latches 1 and 2 are filled, and rows above 2 are deleted with their
    ''' access rights. NoPinReq, PassageMode, RequireCanOpen and LockOpenTime are added only when
    ''' rows exist.
    ''' </summary>
    Function GetLFParamsLVU(lsn As String) As jCollection
        Dim jc As New jCollection
        Dim jcDbLock As jCollection = GetJcObjectFromLocksLvu(lsn)
        Dim type As Byte = GetByteLockType(lsn)
        ' ORDER BY LatchNum reads the latches in number order; the loops key each entry by its
        ' number.
        With ExecuteSqlRS(String.Format("SELECT Latch.*, LatchConfig FROM Latch, Locks WHERE Latch.LockSN = '{0}' AND Latch.LockSN = Locks.LockSN ORDER BY LatchNum", SqlText(lsn)))
            If .EOF Then 'Latches Table does not have info on this LSN(typical)
                If ((type And 4) <> 0) OrElse IsHubLock(lsn) Then
                    jc = GetDefaultMultiLFParamsLVU(type)
                ElseIf IsMultiServo(lsn) Then
                    jc = GetDefaultMultiServoLFParamsLVU()
                Else
                    jc = GetDefaultStdLFParamsLVU(type)
                End If
            Else 'found in Latches Table
                jc.AddList("LatchFunc", New jCollection)
                Dim latchFuncType As Short = CShort(.Fields("LatchConfig").Value)
                ' In the multilatch branch, the empty LatchFunc list just added is replaced by a
                ' default set before the rows are applied.
                If latchFuncType > 3 Then 'type is Multilatch
                    If IsMultiServo(lsn) Then
                        jc = GetDefaultMultiServoLFParamsLVU()
                    Else
                        jc = GetDefaultStdLFParamsLVU(type)
                    End If
                    While Not .EOF
                        Dim ln As String = "L" & .Fields("LatchNum").Value
                        jc.qi("LatchFunc").qi("Multilatch").qi(ln).qi("LType").i = CInt(.Fields("LType").Value)
                        jc.qi("LatchFunc").qi("Multilatch").qi(ln).qi("Lname").st = .Fields("Lname").Value
                        jc.qi("LatchFunc").qi("Multilatch").qi(ln).qi("Active").i = BoolToInt(.Fields("Active").Value)
                        .MoveNext()
                    End While
                    jc.qi("LatchFunc").qi("Multilatch").AddInt("OpenMode", latchFuncType - 4)
                Else 'is a STD latch lock
                    jc.qi("LatchFunc").AddInt("latch2Mode", latchFuncType)
                    While Not .EOF
                        Dim ln As Short = CShort(.Fields("LatchNum").Value)
                        If ln > 2 Then
                            LogThisIDE_LVU(String.Format("STD LATCH LOCK possesses LatchNum = {0}? Deleted from Latch table...", ln), False)
                            ' A standard lock holds latches 1 and 2 only. A row above 2 is deleted
                            ' together with its AccessRights and AccessRightsGroup rows while the
                            ' read continues.
                            ExecuteSqlNonQuery(String.Format("DELETE FROM AccessRights WHERE LatchID = {0}", .Fields("LatchID").Value))
                            ExecuteSqlNonQuery(String.Format("DELETE FROM AccessRightsGroup WHERE LatchID = {0}", .Fields("LatchID").Value))
                            ExecuteSqlNonQuery(String.Format("DELETE FROM Latch WHERE LatchID = {0}", .Fields("LatchID").Value))
                        Else
                            jc.qi("LatchFunc").AddInt("Latch" & ln, CInt(.Fields("Ltype").Value))
                            ' Only LatchConfig 3 takes latch names from the table; other standard
                            ' locks get "Latch 1" and "Latch 2".
                            If latchFuncType = 3 Then
                                'we Galletec (when is a Std only Lock really Galletec?)
                                jc.qi("LatchFunc").AddString(String.Format("L{0}Name", ln), .Fields("Lname").Value)
                            Else
                                jc.qi("LatchFunc").AddString(String.Format("L{0}Name", ln), "Latch " & ln)
                            End If
                        End If
                        .MoveNext()
                    End While
                End If
                jc.AddInt("NoPinReq", jcDbLock.qi("NoPinReq").ii(0))
                jc.AddInt("PassageMode", jcDbLock.qi("PassageMode").ii(0))

                ' For types without bit 4, RequireCanOpen is 1 only when LatchConfig is 3.
                If ((type And 4) = 0) Then
                    If latchFuncType = 3 Then
                        jc.AddInt("RequireCanOpen", 1)
                    Else
                        jc.AddInt("RequireCanOpen", 0)
                    End If
                End If
                ' LockOpenTime falls back to 60 when bit 4 or bit 2 is set, and to 5 otherwise.
                If ((type And 4) Or (type And 2)) <> 0 Then
                    jc.AddInt("LockOpenTime", jcDbLock.qi("LockOpenTime").ii(60))
                Else
                    jc.AddInt("LockOpenTime", jcDbLock.qi("LockOpenTime").ii(5))
                End If
            End If
            .Close()
        End With 'latch table read
        Return jc.clone

    End Function


    ''' <summary>
    ''' Removes AccessRights and AccessRightsGroup rows for a latch that should have none. For each
    ''' table that had rows, it logs and sets the lock's update time.
    ''' </summary>
    Private Sub DeleteInvalidLatchARRecs(lsn As String, ltid As Integer)
        Try
            If GetSqlScalar("SELECT COUNT(*) FROM AccessRights WHERE LatchID = " & ltid) > 0 Then
                LogThisIDE_LVU(String.Format("Unexpected AR record for InActive Latch ID: {0}", ltid), False)
                ExecuteSqlNonQuery("DELETE FROM AccessRights WHERE LatchID = " & ltid)
                SetUpdateTime(lsn)
            End If
            If GetSqlScalar("SELECT COUNT(*) FROM AccessRightsGroup WHERE LatchID = " & ltid) > 0 Then
                LogThisIDE_LVU(String.Format("Unexpected ARG record for InActive Latch ID: {0}", ltid), False)
                ExecuteSqlNonQuery("DELETE FROM AccessRightsGroup WHERE LatchID = " & ltid)
                SetUpdateTime(lsn)
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates one Latch row, keyed by lock and latch number. An insert writes type,
    ''' name, active flag, serial and number. An update writes only type and active, so an existing
    ''' name is kept. Deactivating an existing latch purges its access rights before the update
    ''' runs. The third argument to AddColValForInsertUpdate is True for an insert.
    ''' </summary>
    Private Sub UpdateLatchRecord(lsn As String, lnum As Short, ltype As Short, name As String, active As Boolean)
        Dim exists
        Dim ltid As Integer
        Try
            Dim sql As String
            Dim cols As String = "", vals As String = ""
            sql = String.Format("SELECT COUNT(*) FROM Latch WHERE LockSN = '{0}' AND LatchNum = {1}", SqlText(lsn), lnum)
            If GetSqlScalar(sql) > 0 Then
                ltid = GetLatchID(lsn, lnum)
                exists = True
            End If

            AddColValForInsertUpdate("LType", ltype, Not exists, cols, vals)
            If Not exists Then
                AddColValForInsertUpdate("LName", name, True, cols, vals)
            End If
            AddColValForInsertUpdate("Active", active, Not exists, cols, vals)

            If Not exists Then
                AddColValForInsertUpdate("LockSN", lsn, True, cols, vals)
                AddColValForInsertUpdate("LatchNum", lnum, True, cols, vals)
                sql = "INSERT INTO Latch (" & cols & ") VALUES(" & vals & ")"
                Xlog("LATCH INSERT: " & sql)
            Else
                sql = "UPDATE Latch SET " & cols & " WHERE LatchID = " & ltid
                If Not active Then
                    DeleteInvalidLatchARRecs(lsn, ltid)
                End If
            End If
            ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes multilatch Latch rows. jcLmc holds the parameters derived from the tables, and
    ''' jcDefault is the image unioned with them. A new MatrixTwo gets the table latches with L1
    ''' named "Main Cart". Other new locks get the union of both multilatch lists, and existing
    ''' locks only the jcDiffLVU mode 3 differences. Each latch then takes its number from its name,
    ''' so "L7" gives 7, plus a default name when empty.
    ''' </summary>
    Private Sub SetLatchRecordsMulti(lsn As String, jcIs As jCollection, isNew As Boolean)
        Dim jcLmc As jCollection 'just a list of latchfunc Leaves
        Dim jcDefault As jCollection 'all latchfunc leaves that should be in Definition table
        Dim jcUpdate As New jCollection 'differences
        jcLmc = GetLFParamsLVU(lsn)
        jcDefault = jcUnionLVU(jcIs, jcLmc) 'this is a multilatch composite
        Dim product = ProductHelper.GetByLsn(lsn)
        If isNew Then
            If product IsNot Nothing AndAlso product.GetType() Is GetType(MatrixTwo) Then
                jcUpdate = jcLmc.qi("LatchFunc").qi("Multilatch")
                jcDefault.qi("LatchFunc").AddList("Multilatch", jcUpdate.clone)
                jcDefault.qi("LatchFunc").qi("Multilatch").qi("L1").qi("Lname").st = "Main Cart"
            Else
                jcUpdate.importString(jcUnionLVU(jcIs.qi("LatchFunc").qi("Multilatch"), jcLmc.qi("LatchFunc").qi("Multilatch")).dumpString)
            End If
        Else
            jcUpdate = jcDiffLVU(jcDefault.qi("LatchFunc").qi("Multilatch"), jcLmc.qi("LatchFunc").qi("Multilatch"), 3) 'corrected(additions, removals, edits)
        End If

        If jcUpdate Is Nothing Then
            Xlog(String.Format("LSN: {0}: jcMLDiff in SetLatchRecordsMulti is NOTHING (typical)", lsn))
        Else
            Xlog(String.Format("LSN: {0}: jcMLDiff in SetLatchRecordsMulti applied to DB: {1}", lsn, jcUpdate.vs(0)))
            Dim latchNum As Short
            Dim ltype As Short
            Dim lname As String
            Dim isSnap As Boolean = LockIsDortaTroLVU(lsn)
            For Each j As jCollection In jcUpdate.nodes
                If Not j.name.Equals("OpenMode", StringComparison.OrdinalIgnoreCase) Then
                    latchNum = CShort(j.name.Substring(1))
                    ltype = CShort(jcDefault.qi("LatchFunc").qi("Multilatch").qi(j.name).qi("LType").ii(0))
                    lname = jcDefault.qi("LatchFunc").qi("Multilatch").qi(j.name).qi("Lname").sst("")
                    If lname = "" Then
                        If isSnap Then
                            lname = GetDefaultLatchNameLVU(4, latchNum)
                        Else
                            lname = GetDefaultLatchNameLVU(2, latchNum)
                        End If
                    End If
                    ' Active defaults to 1 when the entry lacks it.
                    Dim isActive = jcDefault.qi("LatchFunc").qi("Multilatch").qi(j.name).qi("Active").ii(1) = 1

                    If product IsNot Nothing Then
                        ' For Dravebex2_Adv and Dravebex2_AdvDigital products, latch 4 is always
                        ' written inactive.
                        If TypeOf product Is Dravebex2_Adv OrElse TypeOf product Is Dravebex2_AdvDigital Then
                            If latchNum = 4 Then isActive = False
                        End If
                    End If

                    ' AndAlso binds tighter than OrElse, so this reads isActive OrElse (isSnap
                    ' AndAlso latchNum = 32). Latch 32 is written active whenever
                    ' LockIsDortaTroLVU is true.
                    If isActive OrElse isSnap AndAlso latchNum = 32 Then
                        UpdateLatchRecord(lsn, latchNum, ltype, lname, True)
                    Else
                        UpdateLatchRecord(lsn, latchNum, ltype, lname, False)
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Standard locks: latch 1 is always written active, with type defaulting to 1. Latch 2 is
    ''' active only when latch2Mode is above 0; otherwise it is written with type 0, inactive, and
    ''' its access rights are purged. Any Latch row above 2 is deleted along with its access rights.
    ''' Multilatch images go to SetLatchRecordsMulti instead.
    ''' </summary>
    Private Sub UpdateTablesFromLatchFunc(lsn As String, lockIs As jCollection, isNew As Boolean)
        If lockIs.qi("LatchFunc").Contains("Multilatch") Then
            SetLatchRecordsMulti(lsn, lockIs, isNew)
        Else 'has to be stdlatch
            UpdateLatchRecord(lsn, 1, lockIs.qi("LatchFunc").qi("Latch1").ii(1), lockIs.qi("LatchFunc").qi("L1name").sst("Latch 1"), True)
            If lockIs.qi("LatchFunc").qi("latch2Mode").ii(0) > 0 Then
                UpdateLatchRecord(lsn, 2, lockIs.qi("LatchFunc").qi("Latch2").ii(1), lockIs.qi("LatchFunc").qi("L2name").sst("Latch 2"), True)
            Else
                UpdateLatchRecord(lsn, 2, 0, lockIs.qi("LatchFunc").qi("L2name").sst("Latch 2"), False)
                Try
                    DeleteInvalidLatchARRecs(lsn, GetLatchID(lsn, 2))
                Catch ex As Exception
                    LogThisIDE_LVU("WARNING: Failed to obtain ID for inactive Latch 2", False)
                End Try

            End If
            'must purge any latches > 2 if sees them
            Dim rs = ExecuteSqlRS(String.Format("SELECT LatchID FROM Latch WHERE LockSN = '{0}' AND LatchNum > 2", SqlText(lsn)))
            While Not rs.EOF
                ExecuteSqlNonQuery("DELETE FROM Latch WHERE LatchID = " & rs.Fields("LatchID").Value)
                DeleteInvalidLatchARRecs(lsn, rs.Fields("LatchID").Value)
                rs.MoveNext()
            End While
            rs.Close()
        End If
    End Sub

    ''' <summary>
    ''' Inserts or updates the Locks row from the merged image. Some values go into Locks columns;
    ''' the rest are gathered in jc and stored as JCObject text, merged with the stored JCObject for
    ''' an existing lock. A new lock gets the name "$" plus the last 13 characters of its serial, an
    ''' empty location, and a NewLock entry in DbKeys. Latch rows are written before the Locks row,
    ''' and EntryLogHistory takes the lock name afterwards.
    ''' </summary>
    Private Sub UpdateTableLocksFromObject(lsn As String, toBe As jCollection)
        Dim jc As New jCollection
        Dim locktype As String = ""
        Dim extantType As String = ""
        Dim sql As String = ""
        Dim extantName As String = ""
        Dim cols As String = ""
        Dim vals As String = ""
        Try
            'Get the extant lockname and type
            Dim isNew As Boolean
            Using rs0 = ExecuteSqlRS(String.Format("SELECT LockType, Lockname FROM Locks WHERE LockSN = '{0}'", SqlText(lsn)))
                If rs0.EOF Then 'adding new entries in Locks table
                    LogThisIDE_LVU("Adding new Lock SN " & lsn & " in UpdateTableLocksFromObject", False)
                    extantType = "X"
                    extantName = "$" & Right(lsn, 13)
                    isNew = True
                Else
                    extantType = rs0.Fields("LockType").Value
                    extantName = rs0.Fields("LockName").Value
                    isNew = False
                End If
            End Using

            If isNew Then
                AddColValForInsertUpdate("LockName", extantName, True, cols, vals)
                AddColValForInsertUpdate("LockLocation", "", True, cols, vals)
                AddColValForInsertUpdate("LockSN", lsn, True, cols, vals)
            End If

            If Not toBe.Contains("LatchFunc") Then
                LogThisIDE_LVU(String.Format("NOTE: LockSN: {0} is missing 'LatchFunc' in UpdateTableLocksFromObject!", lsn), False)
            End If

            ' "X" from GetLockTypeChar means the type could not be determined, so the stored type
            ' is kept; for a new lock that stored type is also "X".
            locktype = GetLockTypeChar(lsn, toBe)
            If locktype = "X" Then
                LogThisIDE_LVU(String.Format("INFO: UpdateTableLocksFromObject failed to determine the lock type of SN: {0}", lsn), False)
                locktype = extantType
            ElseIf extantType <> locktype Then
                LogThisIDE_LVU(String.Format("INFO: UpdateTableLocksFromObject corrected the lock type for SN: {0}, from {1} to {2}", lsn, extantType, locktype), False)
            End If
            AddColValForInsertUpdate("LockType", locktype, isNew, cols, vals)
            AddColValForInsertUpdate("Voltage", CStr(toBe.qi("Voltage").ii(9)), isNew, cols, vals)


            ' The image holds penalty times in seconds. They are divided by 60 here and
            ' SetObjectLockoutLVU multiplies them back, so whole minutes survive and remainders
            ' are dropped: BaseTime 330 becomes 5 minutes and is stored as 300. Without penalties
            ' in the image, type "A" gets 5, 5, 5 and other types 0.
            If toBe.Contains("BadPinPenalties") Then
                SetObjectLockoutLVU(jc, CShort(toBe.qi("BadPinPenalties").qi("Count").ii(5)), _
                           CShort(toBe.qi("BadPinPenalties").qi("BaseTime").ii(300) \ 60), CShort(toBe.qi("BadPinPenalties").qi("Penalty").ii(300) \ 60))
            ElseIf locktype = "A" Then
                SetObjectLockoutLVU(jc, 5, 5, 5)
            Else
                SetObjectLockoutLVU(jc, 0, 0, 0)
            End If
            ' Type "S" stores audio and tilt as device steps scaled from the image's 0-99 values,
            ' so default audio 33 gives 3 and default tilt 48 gives 4. Other types store audvolume
            ' unscaled, defaulting to 5.
            If locktype = "S" Then
                jc.AddInt("LockOpenTime", toBe.qi("LockOpenTime").ii(60))
                AddColValForInsertUpdate("AudioVolume", CStr(ScaleFromHundred(AudVol, toBe.qi("audvolume").ii(33))), isNew, cols, vals)
                AddColValForInsertUpdate("Tiltsensitivity", CStr(ScaleFromHundred(TiltSens, toBe.qi(TiltSens).ii(48))), isNew, cols, vals)
                AddColValForInsertUpdate("DrawerAlarm", toBe.qi("DrawerAlarm").ii(0) <> 0, isNew, cols, vals)
                'TILT and VOL params must go in JCO
                jc.AddInt("LockOnShake", toBe.qi("LockOnShake").ii(0))
                jc.AddInt("TiltAlarmTime", toBe.qi("TiltAlarmTime").ii(60))
            Else
                jc.AddInt("LockOpenTime", toBe.qi("LockOpenTime").ii(5))
                AddColValForInsertUpdate("AudioVolume", CStr(toBe.qi("audvolume").ii(5)), isNew, cols, vals)
                AddColValForInsertUpdate("DrawerAlarm", False, isNew, cols, vals)
                jc.AddInt("PwrSave", toBe.qi("PwrSave").ii(1))
                jc.AddInt("LowBattProt", toBe.qi("LowBattProt").ii(1))
                AddJcListToFrom("DoorAlarm", jc, toBe)
                AddJcListToFrom("TempList", jc, toBe)
                AddJcListToFrom("VerInfo", jc, toBe)
                AddJcListToFrom("Galletec", jc, toBe)
                ' A missing NetworkLock is stored with both NetworkLock and HardNetEnable set to
                ' 1. Otherwise both come from the image, with 0 as the fallback.
                If Not toBe.Contains("NetworkLock") Then
                    LogThisIDE_LVU("WARN: LockImage missing the NetworkLock param for " & lsn & " in UpdateTableFromObject; default to ON", False)
                    jc.AddInt("HardNetEnable", 1)
                    jc.AddInt("NetworkLock", 1)
                Else
                    jc.AddInt("HardNetEnable", toBe.qi("HardNetEnable").ii(0)) 'if set to discreet by removing HardNetEnable
                    jc.AddInt("NetworkLock", toBe.qi("NetworkLock").ii(0))
                End If
                jc.AddInt("HardTempEnable", toBe.qi("HardTempEnable").ii(0)) 'if set to discreet by removing HardNetEnable
                jc.AddInt("TempLock", toBe.qi("TempLock").ii(0))
                jc.AddInt("RequireCanOpen", toBe.qi("RequireCanOpen").ii(0))
            End If

            AddJcListToFrom("LanTimes", jc, toBe)
            AddJcListToFrom("Time", jc, toBe)

            jc.AddInt("NoPinReq", toBe.qi("NoPinReq").ii(1))
            jc.AddInt("PassageMode", toBe.qi("PassageMode").ii(0))
            ' LatchConfig is OpenMode + 4 for a multilatch image, so OpenMode 0 stores 4; for a
            ' standard image it is latch2Mode. GetLFParamsLVU and GetLatchQtyLVU read it back with
            ' the same rule.
            Dim latchConfig As Short
            If toBe.qi("LatchFunc").Contains("Multilatch") Then
                latchConfig = toBe.qi("LatchFunc").qi("Multilatch").qi("OpenMode").ii(0) + 4
            Else
                'for STDLatch locks
                latchConfig = toBe.qi("LatchFunc").qi("latch2Mode").ii(0)
            End If
            AddColValForInsertUpdate("LatchConfig", latchConfig, isNew, cols, vals)

            UpdateTablesFromLatchFunc(lsn, toBe, isNew)
            If Not isNew Then
                ' For an existing lock, the new values are unioned with the stored JCObject, and
                ' CardAccessType is kept out of the stored text.
                jc = jcUnionLVU(jc, GetJcObjectFromLocksLvu(lsn))
                jc.removeName("CardAccessType")
            End If
            AddColValForInsertUpdate("JCObject", jc.dumpString, isNew, cols, vals)

            ' Each reader column is True when CardAccessType has the matching key.
            If toBe.Contains("CardAccessType") Then
                AddColValForInsertUpdate("Reader_KBD", toBe.qi("CardAccessType").Contains("KBD"), isNew, cols, vals)
                AddColValForInsertUpdate("Reader_PRX", toBe.qi("CardAccessType").Contains("PRX"), isNew, cols, vals)
                AddColValForInsertUpdate("Reader_MAG", toBe.qi("CardAccessType").Contains("MAG"), isNew, cols, vals)
                AddColValForInsertUpdate("Reader_BAR", toBe.qi("CardAccessType").Contains("BAR"), isNew, cols, vals)
                AddColValForInsertUpdate("Reader_XBA", toBe.qi("CardAccessType").Contains("XBA"), isNew, cols, vals)
            End If

            If isNew Then
                ExecuteSqlNonQuery("INSERT INTO DbKeys (DbKeyName, DbKeyValue) VALUES ('NewLock','T')")
                sql = String.Format("INSERT INTO Locks ({0}) VALUES({1})", cols, vals)
            Else
                sql = String.Format("UPDATE Locks SET {0} WHERE LockSN = '{1}'", cols, SqlText(lsn))
            End If
            ExecuteSqlNonQuery(sql)
            ' EntryLogHistory takes the stored or generated lock name, not a name from the image.
            sql = String.Format("UPDATE EntryLogHistory SET LockName = '{0}' WHERE LockSN = '{1}'", SqlText(extantName), SqlText(lsn))
            ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies a clone of the named list when the source has it; callers in this module ignore the
    ''' Boolean result.
    ''' </summary>
    Private Function AddJcListToFrom(name As String, jcTo As jCollection, jcFrom As jCollection) As Boolean
        If jcFrom.Contains(name) Then
            jcTo.AddList(name, jcFrom.qi(name).clone)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the same Count, BaseTime and Penalty to the pin, card and key penalty lists,
    ''' converting minutes to seconds, so 5 minutes becomes 300. If BadPinPenalties exists, the
    ''' three lists are updated in place; otherwise all three are added.
    ''' </summary>
    Sub SetObjectLockoutLVU(ByRef jc As jCollection, badCnt As Short, baseMins As Short, penaltyMins As Short)
        If jc.Contains("BadPinPenalties") Then
            jc.qi("BadPinPenalties").qi("Count").i = badCnt
            jc.qi("BadPinPenalties").qi("BaseTime").i = baseMins * 60
            jc.qi("BadPinPenalties").qi("Penalty").i = penaltyMins * 60
            jc.qi("BadCardPenalties").qi("Count").i = badCnt
            jc.qi("BadCardPenalties").qi("BaseTime").i = baseMins * 60
            jc.qi("BadCardPenalties").qi("Penalty").i = penaltyMins * 60
            jc.qi("BadKeyPenalties").qi("Count").i = badCnt
            jc.qi("BadKeyPenalties").qi("BaseTime").i = baseMins * 60
            jc.qi("BadKeyPenalties").qi("Penalty").i = penaltyMins * 60
        Else
            Dim jcTempPins As New jCollection
            jcTempPins.AddInt("Count", badCnt)
            jcTempPins.AddInt("BaseTime", baseMins * 60)
            jcTempPins.AddInt("Penalty", penaltyMins * 60)
            jc.AddList("BadPinPenalties", jcTempPins.clone)
            jc.AddList("BadCardPenalties", jcTempPins.clone)
            jc.AddList("BadKeyPenalties", jcTempPins.clone)
        End If
    End Sub
    ''' <summary>
    ''' Sets Time.FirstSpring to 7 and LastFall to 124 when the image has Time; a Nothing argument
    ''' is accepted.
    ''' </summary>
    Public Sub RepairMyTime(ByRef jc As JColDLL.jCollection)
        If Not IsNothing(jc) AndAlso jc.Contains("Time") Then
            jc.qi("Time").qi("FirstSpring").i = 7
            jc.qi("Time").qi("LastFall").i = 124
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the database's view of a lock as a lock image; with no Locks row it returns an
    ''' empty collection, as for new uploads. Base values are SetupMode 0, UseCanOpen 1 and Locks
    ''' columns, with audio and tilt scaled to 0-99 for bit 4 types. Unioned in after that, in
    ''' order: the stored JCObject, CardAccessType, latch parameters, reminders and users. NarcID
    ''' follows when IsNarcLock is true. Errors are logged and rethrown.
    ''' </summary>
    Function MakeLockObjectFromTables(lsn As String) As jCollection
        Dim jcLock As New jCollection
        Try
            Dim rs = ExecuteSqlRS(String.Format("SELECT * FROM Locks WHERE LockSN = '{0}'", SqlText(lsn)))

            If rs.EOF Then
                Xlog("FYI - EOF in MakeLockObjectFromTables for LSN: " & lsn & " (typical for new lock uploads)")
                rs.Close()
                rs = Nothing
                Return New jCollection
            End If
            Dim type = GetByteLockType(lsn)

            jcLock.AddInt("SetupMode", 0)
            jcLock.AddInt("UseCanOpen", 1)
            If (type And 4) <> 0 Then
                jcLock.AddInt("audvolume", ScaleToHundred(AudVol, Val(rs.Fields("AudioVolume").Value)))
                jcLock.AddInt(TiltSens, ScaleToHundred(TiltSens, Val(rs.Fields("TiltSensitivity").Value)))
                If rs.Fields("DrawerAlarm").Value Then
                    jcLock.AddInt("DrawerAlarm", 1)
                Else
                    jcLock.AddInt("DrawerAlarm", 0)
                End If
            Else
                jcLock.AddInt("audvolume", Val(rs.Fields("AudioVolume").Value))
                jcLock.AddInt("Voltage", Val(rs.Fields("Voltage").Value))
                If EfiMode AndAlso (type And 16) <> 0 Then
                    jcLock.AddInt("UserLimit", 15000)
                End If
            End If
            Dim jcTemp2 As New jCollection, jcTemp3 As jCollection
            jcTemp2.importString(rs.Fields("JCObject").Value)
            If IsNothing(jcTemp2) Then Throw New Exception("jcTEMP is Nothing in MLOFT on jcObject: " & rs.Fields("JCObject").Value)
            If IsNothing(jcLock) Then Throw New Exception("jcLock is Nothing in MLOFT")
            rs.Close()
            rs = Nothing
            ' Global alerts are merged when the stored object has no Alerts, or when its Global
            ' flag is 1, which is also the value read when the flag is absent.
            If Not jcTemp2.Contains("Alerts") OrElse jcTemp2.qi("Alerts").qi("Global").ii(1) = 1 Then
                jcTemp2 = jcUnionLVU(GetGlobalAlertsObjectLVU, jcTemp2)
            End If
            RepairMyTime(jcTemp2)
            Try
                jcLock = jcUnionLVU(jcTemp2, jcLock) 'get the best combination for Lock's knowledge
            Catch ex As Exception
                Throw New Exception("jcUnion in MLOFT", ex)
            End Try
            jcTemp2.ZAP()

            jcTemp2 = MakeCardAccessTypeCol(lsn)
            jcLock.AddList("CardAccessType", jcTemp2.qi("CardAccessType"))

            jcLock = jcUnionLVU(GetLFParamsLVU(lsn), jcLock)

            jcTemp3 = GetLockRemindersObject(lsn)
            jcLock = jcUnionLVU(VB6SpecialMethods.AutoNew6(jcTemp3), jcLock)
            jcLock = jcUnionLVU(MakeUsersObject(lsn), jcLock)
            If IsNarcLock(lsn) Then
                jcLock = jcUnionLVU(MakeNarcObject(), jcLock)
            End If
            Return jcLock.clone
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Builds NarcID from settings and active Fates rows. IncidentOn defaults to off, BeepMissing
    ''' and FlashMissing default to on, and NarcFates maps each code to its description. Errors are
    ''' logged, and whatever was built is returned.
    ''' </summary>
    Private Function MakeNarcObject() As jCollection
        Dim jc As New jCollection
        Try
            jc.AddList("NarcID", New jCollection)
            ' The If converts the setting text to Boolean, so the strings "False" and "True"
            ' select the branch.
            If SettingsHelper.DbGet("IncidentOn", "False") Then
                jc.qi("NarcID").AddInt("IncidentOn", 1)
            Else
                jc.qi("NarcID").AddInt("IncidentOn", 0)
            End If
            If SettingsHelper.DbGet("ALI-Beep", "True") Then
                jc.qi("NarcID").AddInt("BeepMissing", 1)
            Else
                jc.qi("NarcID").AddInt("BeepMissing", 0)
            End If
            If SettingsHelper.DbGet("ALI-Flash", "True") Then
                jc.qi("NarcID").AddInt("FlashMissing", 1)
            Else
                jc.qi("NarcID").AddInt("FlashMissing", 0)
            End If
            jc.qi("NarcID").AddList("NarcFates", New jCollection)
            Using rs2 = ExecuteSqlRS("SELECT Code, Description FROM Fates WHERE Active = 1")
                While Not rs2.EOF
                    jc.qi("NarcID").qi("NarcFates").AddString(rs2.Fields("Code").Value, rs2.Fields("Description").Value)
                    rs2.MoveNext()
                End While
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return jc.clone
    End Function

    ''' <summary>
    ''' Writes a user's time restrictions. With gid 0, one DayTimeRestrictions row is inserted from
    ''' the TimeRest leaves D0 to D6, each filling that day's F and T columns, and MAX(DTRID) is
    ''' taken as its ID. With any other gid, the group's DTRID is reused. The user's DTRID is then
    ''' set, or set to 0 if the ID lookup failed.
    ''' </summary>
    Sub FillTimeRestTableFromUserObjectLVU(jcUserIn As jCollection, uid As Integer, gid As Integer)
        Dim day As String = ""
        Dim ftime As String = ""
        Dim ttime As String = ""
        Dim ftimes As String = ""
        Dim fields As String = ""
        Dim vals As String = ""
        Try
            Dim dtid As Integer
            If gid = 0 Then
                For Each j As jCollection In jcUserIn.qi("TimeRest").Leaves
                    ' Leaf name D3 gives index 3, which GetDayFromIdx turns into Wed.
                    day = GetDayFromIdx(Val(Mid(j.name, 2)))
                    ttime = j.st
                    ' The last four characters are a duration in minutes: 1440 is the whole day,
                    ' and 0000 means no access. Example: 08300090 becomes From 08:30 AM, To 10:00
                    ' AM.
                    If Right(ttime, 4) = "1440" Then 'restriction is no restricts
                        ftime = "No Restrictions" : ftimes = "No Restrictions"
                    ElseIf Right(ttime, 4) = "0000" Then
                        ftime = "No Access" : ftimes = "No Access"
                    Else
                        ftime = GetFTimeFromTimeCode(ttime)
                        ftimes = GetTTimeFromTimeCode(ttime)
                    End If
                    fields = fields & "," & day & "F," & day & "T"
                    vals = vals & ",'" & SqlText(ftime) & "','" & SqlText(ftimes) & "'"
                Next
                ' Mid(..., 2) drops the leading comma from both lists.
                fields = Mid(fields, 2) : vals = Mid(vals, 2)
                ExecuteSqlNonQuery("INSERT INTO DayTimeRestrictions (" & fields & ") VALUES(" & vals & ")")
                Try
                    dtid = GetSqlScalar("SELECT MAX(DTRID) FROM DayTimeRestrictions")
                Catch ex As Exception
                    LogThisIDE_LVU(ex)
                    dtid = 0
                End Try
            Else
                ' We are here when glance into group and applying, not when putting a member into a group
                Try
                    dtid = GetSqlScalar("SELECT DTRID FROM GroupDef WHERE GroupID = " & gid)
                Catch ex As Exception
                    LogThisIDE_LVU(ex)
                    dtid = 0
                End Try
            End If
            ExecuteSqlNonQuery("UPDATE UserDef SET DTRID = " & dtid & " WHERE UserID = " & uid)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the first four characters of a time code (HHMM, 24-hour) as 12-hour text. Examples:
    ''' 1330 gives 01:30 PM, 0015 gives 12:15 AM, and 1200 gives 12:00 PM.
    ''' </summary>
    Function GetFTimeFromTimeCode(code As String) As String
        Dim ftime As String
        Dim tod As String
        Dim hour As String
        Dim min As String
        hour = Left(code, 2) : min = Mid(code, 3, 2)
        tod = ""
        If CShort(hour) > 11 Then tod = "PM" Else tod = "AM"
        If hour = "00" Then hour = "12"
        If CShort(hour) > 12 Then hour = Val(hour) - 12
        hour = Right("0" & hour, 2)
        ftime = hour & ":" & min & " " & tod
        Return ftime
    End Function
    ''' <summary>
    ''' Adds the duration in the last four characters to the start time and formats the end time.
    ''' Example: 08300090 adds 90 minutes, 1 hour and 30, giving 10:00 AM. The end wraps past
    ''' midnight, so 22000240 gives 02:00 AM.
    ''' </summary>
    Function GetTTimeFromTimeCode(code As String) As String
        Dim tod As String = ""
        Dim hour As String = ""
        Dim min As String = ""
        Dim hours, mins As Short

        Dim addMin As Short = Val(Right(code, 4))
        Dim addHour As Short = addMin \ 60
        addMin = addMin Mod 60
        hours = Val(Left(code, 2)) + addHour
        mins = Val(Mid(code, 3, 2)) + addMin
        If mins > 59 Then mins = mins - 60 : hours = hours + 1
        If hours > 23 Then hours = hours - 24
        hour = Right("0" & hours, 2) : min = Right("0" & mins, 2)
        tod = code
        ' The Mid statement overwrites the first four characters of the copy, and
        ' GetFTimeFromTimeCode reads only those four.
        Mid(tod, 1, 2) = hour : Mid(tod, 3, 2) = min
        Return GetFTimeFromTimeCode(tod)
    End Function
    ''' <summary>
    ''' Flags a user's AccessRights rows as Changed and moves the UpdateTime in lsLocks for the
    ''' affected locks. With lsn empty, every lock where the user has live rights is flagged;
    ''' otherwise the given lock is excluded. AccessRightsGroup rows of the user's groups (GroupID
    ''' &gt; 0) are flagged too. With lsn empty, that filter excludes only rows with an empty
    ''' serial.
    ''' </summary>
    Public Sub HandleUserPermissionChange(uid As Integer, name As String, Optional lsn As String = "")
        Try
            LogThisIDE_LVU("HandleUserPermissionChange for: " & name, False)
            Dim sql As String = ""

            If lsn = "" Then ' because new Group
                ExecuteSqlNonQuery(String.Format("UPDATE AccessRights SET Changed=1 WHERE UserID = {0} AND Deleted = 0", uid))
                sql = String.Format("SELECT DISTINCT LockSN from AccessRights WHERE UserID = {0} AND DELETED = 0", uid)
            Else ' because removed from group
                ExecuteSqlNonQuery(String.Format("UPDATE AccessRights SET Changed=1 WHERE UserID = {0} AND LockSN <> '{1}' AND Deleted = 0", uid, SqlText(lsn)))
                sql = String.Format("SELECT DISTINCT LockSN from AccessRights WHERE UserID = {0} AND LockSN <> '{1}' AND DELETED = 0", uid, SqlText(lsn))
            End If

            ExecuteSqlNonQuery("UPDATE lsLocks SET UpdateTime = " & TimeFunction & " WHERE LockSN IN(" & sql & ") AND RecordType = 1")

            'second approach for changes to Priv Group Members
            Dim gsqluid As String = "SELECT GroupID from UserGroup WHERE UserID = " & uid & " AND GroupID > 0"

            ExecuteSqlNonQuery("UPDATE AccessRightsGroup SET Changed=1 WHERE GroupID IN(" & gsqluid & ") AND LockSN <> '" & SqlText(lsn) & "' AND Deleted = 0")
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Maps each username with live rights on the lock to day codes D0 to D6. Text containing
    ''' "Rest" (No Restrictions) becomes 00001440, and text containing "Access" (No Access) becomes
    ''' 00000000; other values go through MakeAccessString. Dictionary.Add throws on a repeated
    ''' username; the catch logs it and the entries gathered so far are returned.
    ''' </summary>
    Public Function GetUserRestrictsForLock(lsn As String) As Dictionary(Of String, jCollection)
        Dim jcGrpDay As jCollection
        Dim daygList = New Dictionary(Of String, jCollection)
        Dim sql As String = String.Format("SELECT DISTINCT Username, DTR.* FROM DayTimeRestrictions AS DTR, UserDef AS UD, AccessRights AS AR WHERE UD.DTRID = DTR.DTRID AND AR.LockSN ='{0}' AND AR.DELETED = 0 AND UD.UserID = AR.UserID", SqlText(lsn))
        Try
            Using rs = ExecuteSqlRS(sql)
                While Not rs.EOF
                    jcGrpDay = New jCollection
                    Dim i As Short
                    Dim day As Object
                    For i = 0 To 6
                        day = GetDayFromIdx(i)
                        Dim ftime = rs.Fields(day & "F").Value
                        If InStr(1, ftime, "Rest") > 0 Then
                            jcGrpDay.AddString("D" & i, "00001440")
                        ElseIf InStr(1, ftime, "Access") <> 0 Then
                            jcGrpDay.AddString("D" & i, "00000000")
                        Else
                            Dim ttime = rs.Fields(day & "T").Value
                            jcGrpDay.AddString("D" & i, MakeAccessString(ftime, ttime))
                        End If
                    Next
                    daygList.Add(rs.Fields("UserName").Value, jcGrpDay)
                    rs.MoveNext()
                End While
                rs.Close()
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return daygList
    End Function

    ''' <summary>
    ''' Builds a parameter object for each user with live rights on the lock, keyed by username.
    ''' Each holds reminders and NameText (unless the name starts with "$"). It also holds passage
    ''' mode, access level, and the dual PIN when the user is PIN-based. Time restrictions default
    ''' to all-day. Slot is the lowest across the user's latches, and MiscObj is merged in. Errors
    ''' are logged and rethrown.
    ''' </summary>
    Private Function GetUserParamsForLock(lsn As String) As Dictionary(Of String, jCollection)
        Try
            Dim userDaysForLock As Dictionary(Of String, jCollection) = New Dictionary(Of String, jCollection)()
            Dim jcTempDay As jCollection
            Dim jcGrpDay As New jCollection
            Dim jcDefaultDay As jCollection = New jCollection
            Dim daysForUserList As Dictionary(Of String, jCollection) = GetUserRestrictsForLock(lsn)

            ' GROUP BY with MIN(SlotNum) gives one row per user, even when AccessRights has a row
            ' for each of several latches.
            Dim sql As String = String.Format("SELECT MIN(SlotNum) as MinSlotNum, UD.UserID, Username, PassageMode, SuperLevel, PinBased, DualPin, MiscObj FROM AccessRights as AR, UserDef as UD WHERE AR.LockSN ='{0}' AND AR.DELETED = 0 AND UD.UserID = AR.UserID GROUP BY UD.UserID, Username, PassageMode, SuperLevel, PinBased, DualPin, MiscObj", SqlText(lsn))

            For i As Short = 0 To 6
                jcDefaultDay.AddString("D" & i, "00001440")
            Next

            Using rs = ExecuteSqlRS(sql)
                While Not rs.EOF
                    Dim dbusername = rs.Fields("UserName").Value
                    Dim userRemindersObject As Object = GetUserRemindersObject(CInt(rs.Fields("UserID").Value))
                    If userRemindersObject.Count() > 0 Then
                        jcTempDay = userRemindersObject.clone()
                    Else
                        jcTempDay = New jCollection
                    End If
                    If Left(dbusername, 1) <> "$" Then jcTempDay.AddString("NameText", dbusername)
                    jcTempDay.AddInt("PassageMode", If(rs.Fields("PassageMode").Value, 1, 0))
                    jcTempDay.AddInt("AccessLevel", rs.Fields("SuperLevel").Value)
                    If rs.Fields("PINbased").Value Then
                        jcTempDay.AddString("Pin", CStr(rs.Fields("DualPIN").Value))
                    Else
                        jcTempDay.removeName("Pin")
                    End If
                    If daysForUserList.TryGetValue(dbusername, jcGrpDay) Then
                        jcTempDay.AddList("TimeRest", jcGrpDay)
                    Else
                        jcTempDay.AddList("TimeRest", jcDefaultDay)
                    End If
                    jcTempDay.AddInt("Slot", CInt(rs.Fields("MinSlotNum").Value))
                    If Not VB6VariantMethods.[IsNull6](rs.Fields("MiscObj").Value) Then
                        Dim jcMiscObj As jCollection = New jCollection()

                        jcMiscObj.importString(rs.Fields("MiscObj").Value)
                        jcTempDay = jcUnionLVU(jcTempDay, jcMiscObj.clone)
                    End If
                    userDaysForLock.Add(dbusername, jcTempDay)
                    rs.MoveNext()

                End While
                rs.Close()

            End Using

            Return userDaysForLock
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds one user's parameter object by name. Pin is included only when a dualPin argument is
    ''' given; it is then replaced by the stored DualPIN if the user is PIN-based, or removed
    ''' otherwise. Slot is included unless it is 0 or 99999. An unknown name gives an empty object.
    ''' </summary>
    Public Function GetUserParamsObjectLVU(name As String, Optional slot As Integer = 0, Optional dualPin As String = "") As jCollection
        Dim jc As New jCollection
        Try
            With ExecuteSqlRS(String.Format("SELECT * FROM UserDef WHERE UserName='{0}'", SqlText(name)))
                If Not .EOF Then
                    Dim jcRems As jCollection = GetUserRemindersObject(CInt(.Fields("UserID").Value))
                    If jcRems.Count() > 0 Then
                        jc = jcRems.clone()
                    End If
                    If Left(name, 1) <> "$" Then jc.AddString("NameText", name)
                    jc.AddInt("PassageMode", If(.Fields("PassageMode").Value, 1, 0))
                    jc.AddInt("AccessLevel", .Fields("SuperLevel").Value)
                    If dualPin <> "" Then
                        jc.AddString("Pin", dualPin)
                        If .Fields("PINbased").Value Then
                            jc.AddString("Pin", CStr(.Fields("DualPIN").Value))
                        Else
                            jc.removeName("Pin")
                        End If
                    End If
                    Dim jcTemp = MakeRestrictsObjectLVU(name)
                    jc.AddList("TimeRest", jcTemp.clone)
                    If slot <> 0 And slot <> 99999 Then jc.AddInt("Slot", slot)
                    If Not VB6VariantMethods.[IsNull6](.Fields("MiscObj").Value) Then
                        jcTemp.importString(.Fields("MiscObj").Value)
                        jc = jcUnionLVU(jc, jcTemp.clone)
                    End If
                End If
            End With
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return jc.clone
    End Function

    ''' <summary>
    ''' Lists a user's unexpired reminders, keyed "EncodedTime:RemText", each holding its segments
    ''' as SnapVSegs. The Reminders list is added only when rows exist, so an empty result has Count
    ''' 0, which callers test.
    ''' </summary>
    Function GetUserRemindersObject(uid As Integer) As jCollection
        Dim rs As New ADORecordset, jc As New jCollection
        Dim remKey As String = ""
        Try
            rs = ExecuteSqlRS(String.Format("SELECT R.* FROM Reminders AS R, LockUserReminders AS LUR WHERE R.ReminderID = LUR.ReminderID AND UserID={0} AND (Expires is NULL OR Expires>{1})", uid, TimeFunction))
            If Not rs.EOF Then
                jc.AddList("Reminders", New jCollection)
                While Not rs.EOF
                    remKey = rs.Fields("EncodedTime").Value & ":" & rs.Fields("RemText").Value
                    jc.qi("Reminders").AddList(remKey, New jCollection)
                    jc.qi("Reminders").qi(remKey).AddString("SnapVSegs", rs.Fields("RemSegs").Value)
                    rs.MoveNext()
                End While
            End If
            rs.Close()
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return jc.clone
    End Function


    ''' <summary>
    ''' Builds a lock's Users list from live AccessRights rows joined to users and latches. Rows are
    ''' ordered by username, then latch, so each user's rows are consecutive, which both builders
    ''' rely on. Multilatch and IndiLatch locks get a CanOpen for each latch; other locks get user
    ''' parameters only.
    ''' </summary>
    Function MakeUsersObject(lsn As String) As jCollection 'used to build users list for lock update, includes canopen
        Dim jcUsersObject As New jCollection
        jcUsersObject.AddList("Users", New jCollection)

        Using rs = ExecuteSqlRS(String.Format("SELECT LU.UserID, LU.UserName, AR.SlotNum, LU.PIN, LT.LatchNum FROM AccessRights as AR, UserDef as LU, Latch as LT WHERE LT.LatchID = AR.LatchID AND AR.LockSN ='{0}' AND AR.DELETED=0 AND LU.UserID=AR.UserID ORDER BY LU.Username, LatchNum", SqlText(lsn)))
            If Not rs.EOF Then
                If LockIsMultilatchLVU(lsn) OrElse LockIsIndiLatchLVU(lsn) Then
                    MakeUsersObjectWithCanOpen(rs, jcUsersObject, lsn)
                Else
                    MakeUsersObjectWithOutCanOpen(rs, jcUsersObject, lsn)
                End If
            End If
        End Using
        Return jcUsersObject
    End Function
    ''' <summary>
    ''' Walks each username's group of consecutive rows. The user's parameters are added under the
    ''' PIN, then each row in the group sets CanOpen L&lt;latch&gt; to 1; rows on latches 1 and 3
    ''' give L1 = 1 and L3 = 1. Rows with an empty PIN are skipped one at a time. The indexer
    ''' expects an entry in GetUserParamsForLock's result for every username read here.
    ''' </summary>
    Private Sub MakeUsersObjectWithCanOpen(ByRef rs As ADORecordset, ByRef jcUsersObj As jCollection, lsn As String)
        Dim index As String = ""
        Dim userObject As Dictionary(Of String, jCollection) = GetUserParamsForLock(lsn)
        While Not rs.EOF
            If rs.Fields("PIN").Value <> "" Then
                jcUsersObj.qi("Users").AddList(CType(rs.Fields("PIN").Value, String), userObject(rs.Fields("UserName").Value))
                index = rs.Fields("UserName").Value
                While Not rs.EOF AndAlso rs.Fields("UserName").Value = index
                    jcUsersObj.qi("Users").qi(rs.Fields("PIN").Value).qi("CanOpen").qi("L" & rs.Fields("LatchNum").Value).i = 1
                    rs.MoveNext()
                End While
            Else
                rs.MoveNext()
            End If
            RefreshDbLockLVU(MyDbOwner)
        End While
    End Sub
    ''' <summary>
    ''' Same grouping without CanOpen: one entry per user. A username missing from the parameter
    ''' dictionary is only logged, and the rest of its rows are skipped.
    ''' </summary>
    Private Sub MakeUsersObjectWithOutCanOpen(ByRef rs As ADORecordset, ByRef jc As jCollection, lsn As String)
        Dim userObject As Dictionary(Of String, jCollection) = GetUserParamsForLock(lsn)

        While Not rs.EOF
            If (rs.Fields("PIN").Value <> "") Then
                Dim tempUserParams = New jCollection
                If (userObject.TryGetValue(rs.Fields("UserName").Value, tempUserParams)) Then
                    jc.qi("Users").AddList(rs.Fields("PIN").Value, userObject(rs.Fields("UserName").Value))
                Else
                    Xlog("No Username: " & rs.Fields("UserName").Value)
                End If
                Dim index = rs.Fields("UserName").Value

                While Not rs.EOF AndAlso rs.Fields("UserName").Value = index
                    rs.MoveNext()
                End While
            Else
                rs.MoveNext()
            End If
            RefreshDbLockLVU(MyDbOwner)
        End While
    End Sub

    'use this anytime you add a User element to the Users collection, but is ONLY used to figure out how to
    'Assign the user access rights, if necessary.  It does not install a user
    Public Sub AddUserToUsersObject(username As String, jc As jCollection, Optional slot As Integer = 0, Optional dualPin As String = "")
        ' Nothing is added when the username has no PIN.
        Dim pin As String = GetPinFromUsername(username)
        If Not jc.Contains("Users") Then jc.AddList("Users", New jCollection)
        If pin <> "" Then jc.qi("Users").AddList(pin, GetUserParamsObjectLVU(username, slot, dualPin))
    End Sub

    ''' <summary>
    ''' Grants access on each latch whose CanOpen leaf is 1; CanOpen L1 = 1, L2 = 0 grants latch 1
    ''' only. Without CanOpen, the grant goes to latch 32 on DortaTro locks and to latch 1
    ''' otherwise.
    ''' </summary>
    Private Sub GiveUserAccess(lsn As String, username As String, col As jCollection, Optional slot As Integer = 99999, Optional force As Boolean = False)
        'col could be
        ' a)jcAdd.qi("User") or
        ' b)toBe.qi("User") or
        ' c)jcJoin.qi("User") (used only if mode is multilatch)
        Try
            If col.Contains("CanOpen") Then
                For Each jc As jCollection In col.qi("CanOpen").Leaves
                    If jc.i = 1 Then FinishGiveUserAccess(lsn, GetLatchID(lsn, CShort(Mid(jc.name, 2))), username, slot, force)
                Next
            Else '(IS-A or MATRIX1)
                If LockIsDortaTroLVU(lsn) Then
                    FinishGiveUserAccess(lsn, GetLatchID(lsn, 32), username, slot, force)
                Else
                    FinishGiveUserAccess(lsn, GetLatchID(lsn, 1), username, slot, force)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Creates or refreshes one AccessRights row for a user, lock and latch; a latch ID below 1 is
    ''' skipped with a warning. The row always ends with Deleted = 0. The local named deleted goes
    ''' into Completed: it is 1 when the existing row was deleted or a slot other than 99999 is
    ''' given. Changed is 1 only when force is set. The user is then undeleted in UserDef.
    ''' </summary>
    Private Sub FinishGiveUserAccess(lsn As String, latchId As Integer, username As String, slot As Integer, force As Boolean)
        If latchId < 1 Then
            LogThisIDE_LVU("WARNING: LatchID = 0 in FinishGiveUserAccess", False)
            Exit Sub
        End If
        Dim insert As Boolean, deleted As String = "0", changed As String = ""
        Dim uid As Integer = UserController.GetUserIdByName(username)

        Try
            Dim sql As String = String.Format("SELECT Deleted FROM AccessRights WHERE UserID={0} AND LockSN ='{1}' AND LatchID = {2}", _
                                uid, SqlText(lsn), latchId)
            Using rs = ExecuteSqlRS(sql)
                If rs.EOF Then
                    insert = True
                Else
                    insert = False
                    If Not VB6VariantMethods.IsNull6(rs.Fields("Deleted").Value) Then
                        If CBool(rs.Fields("Deleted").Value) Then
                            deleted = "1"
                        End If
                    End If
                End If
            End Using

            changed = If(force, "1", "0")

            If slot <> 99999 Then 'has to be discreet slot
                deleted = "1"
            End If

            If insert Then
                sql = String.Format("INSERT INTO AccessRights (UserID, LockSN, SlotNum, Deleted, Completed, Changed, LatchID) " _
                                       & "VALUES({0}, '{1}', {2}, 0, {3}, {4}, {5}) ", uid, SqlText(lsn), slot, deleted, changed, latchId)
            Else
                sql = String.Format("UPDATE AccessRights SET SlotNum={0}, Deleted=0, Completed={1}, Changed={2} WHERE UserID = {3} AND LockSN ='{4}' AND LatchID = {5}", slot, deleted, changed, uid, SqlText(lsn), latchId)
            End If
            ExecuteSqlNonQuery(sql)
            ExecuteSqlNonQuery(String.Format("UPDATE UserDef SET Deleted=0 WHERE UserID = {0}", uid))
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the PIN for a name, or "" on error; callers treat "" as no such user.
    ''' </summary>
    Private Function GetPinFromUsername(name As String) As String
        Try
            Return GetSqlString(String.Format("SELECT PIN FROM UserDef WHERE Username = '{0}'", SqlText(name)))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Inserts a DayTimeRestrictions row with "No Restrictions" in every day's F and T columns and
    ''' links it to the user through MAX(DTRID). An empty name does nothing.
    ''' </summary>
    Sub SetUserNoRestrictions(name As String)
        If Not String.IsNullOrEmpty(name) Then
            Dim day As String = ""
            Dim fields As String = ""
            Dim vals As String = ""
            Try
                Dim uid As Object = UserController.GetUserIdByName(name)

                For i As Short = 0 To 6
                    day = GetDayFromIdx(i)
                    fields = String.Format("{0},{1}F,{1}T", fields, day)
                    vals = vals & ",'No Restrictions','No Restrictions'"
                Next
                fields = Mid(fields, 2) : vals = Mid(vals, 2)
                ExecuteSqlNonQuery(String.Format("INSERT INTO DayTimeRestrictions ({0}) VALUES({1})", fields, vals))
                Dim dtid As Object = GetSqlScalar("SELECT MAX(DTRID) FROM DayTimeRestrictions")
                ExecuteSqlNonQuery(String.Format("UPDATE UserDef SET DTRID = {0} WHERE UserID = {1}", dtid, uid))
            Catch ex As Exception
                LogThisIDE_LVU(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The user limit comes from the product registered for the serial: MaxUsersEfi in EfiMode,
    ''' MaxUsers otherwise. Without a product, it comes from the lock type in Locks. That gives 6000
    ''' for a lock not in Locks or on error, the table value for a listed type, and 3000 for an
    ''' unlisted type.
    ''' </summary>
    Function GetUserLimitFromSn(lsn As String) As Integer
        Dim lock = ProductHelper.GetByLsn(lsn)
        If lock IsNot Nothing Then
            Return If(EfiMode, lock.MaxUsersEfi, lock.MaxUsers)
        End If

        Return GetUserLimitFromLocksTable(lsn)
    End Function

    Private Function GetUserLimitFromLocksTable(lsn As String) As Integer
        Dim userLimit As Integer

        Try
            Using rs = ExecuteSqlRS(String.Format("SELECT LockType From Locks WHERE LockSN ='{0}'", SqlText(lsn)))
                If rs.EOF Then 'lock not yet in db- add
                    Return 6000
                Else
                    Dim limits As Dictionary(Of String, Integer) = If(EfiMode, ProductHelper.LockTypeMaxUsersEfi, ProductHelper.LockTypeMaxUsers)
                    If limits.TryGetValue(rs.Fields("LockType").Value, userLimit) Then
                        Return userLimit
                    Else
                        Return 3000
                    End If
                End If
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return 6000
    End Function
    ''' <summary>
    ''' Reads a user's DayTimeRestrictions into day codes the same way GetUserRestrictsForLock does;
    ''' no row or an empty name gives 00001440 for all seven days.
    ''' </summary>
    Function MakeRestrictsObjectLVU(user As String) As jCollection
        Dim fd As String = "", td As String = "", fromstri As String = ""
        Dim jcUser As New jCollection
        Try
            Dim rs As ADORecordset = ExecuteSqlRS(String.Format("SELECT DTR.* FROM DayTimeRestrictions AS DTR, UserDef AS UD WHERE UD.DTRID = DTR.DTRID AND UserName='{0}'", SqlText(user)))
            If rs.EOF Or user = "" Then
                For i As Short = 0 To 6 'no restrictions
                    jcUser.AddString("D" & i, "00001440")
                Next
            Else
                For i As Short = 0 To 6
                    fd = GetDayFromIdx(i)
                    fromstri = rs.Fields(fd & "F").Value
                    If InStr(1, fromstri, "Rest") > 0 Then
                        jcUser.AddString("D" & i, "00001440")
                    ElseIf InStr(1, fromstri, "Access") <> 0 Then
                        jcUser.AddString("D" & i, "00000000")
                    Else
                        td = rs.Fields(fd & "T").Value
                        jcUser.AddString("D" & i, MakeAccessString(fromstri, td))
                    End If
                Next
            End If
            rs.Close()
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return jcUser.clone
    End Function

    ''' <summary>
    ''' Converts from and to times such as "08:30 AM" into HHMM followed by a four-digit duration in
    ''' minutes: 08:30 AM to 10:00 AM gives 08300090. An end earlier than the start wraps to the
    ''' next day, so 10:00 PM to 02:00 AM gives 22000240. Inputs that are not exactly 8 characters
    ''' give 00000000, the code read as no access.
    ''' </summary>
    Function MakeAccessString(from As String, [to] As String) As String
        If Len(from) <> 8 Or Len([to]) <> 8 Then Return "00" & "00" & "0000"
        Dim f1 As Short, t1 As Short
        Dim m1 As Short
        Dim f2 As Short
        f1 = Left(from, 2) : m1 = Mid(from, 4, 2) : t1 = Left([to], 2) : f2 = Mid([to], 4, 2)
        If InStr(1, from, "PM") > 0 And f1 < 12 Then
            f1 = f1 + 12
        ElseIf InStr(1, from, "AM") > 0 And f1 = 12 Then
            f1 = f1 - 12
        End If
        If InStr(1, [to], "PM") > 0 And t1 < 12 Then
            t1 = t1 + 12
        ElseIf InStr(1, [to], "AM") > 0 And t1 = 12 Then
            t1 = t1 - 12
        End If
        If f1 > t1 Or (f1 = t1 And m1 > f2) Then t1 = t1 + 24
        Dim duration As Short = 60 * (t1 - f1) + f2 - m1
        from = PadString(CStr(f1), 2, "0", 0) & PadString(CStr(m1), 2, "0", 0)
        Return from & PadString(CStr(duration), 4, "0", 0)
    End Function

    ''' <summary>
    ''' Pads to num characters with padChar: dir 0 pads on the left, 1 on the right, and any other
    ''' value on both sides with the extra on the right. A string of num characters or more is cut
    ''' to its first num. Examples: "7", 2, "0", 0 gives 07; "ab" centred to 6 gets two pad
    ''' characters on each side.
    ''' </summary>
    Function PadString(str As String, num As Short, padChar As String, dir As Short) As String
        Dim localStr As String = If(str, "")
        If localStr.Length >= num Then Return Left(localStr, num)
        If dir = 0 Then
            Return localStr.PadLeft(num, CChar(padChar))
        End If
        If dir = 1 Then
            Return localStr.PadRight(num, CChar(padChar))
        End If
        Dim middle As Integer = CInt((((num - localStr.Length) / 2) + localStr.Length))
        Return localStr.PadLeft(middle, CChar(padChar)).PadRight(num, CChar(padChar))
    End Function
    ''' <summary>
    ''' Returns the lock's unexpired reminders in the same shape as GetUserRemindersObject, except
    ''' that the Reminders list is always present, even when empty. Errors give an empty collection.
    ''' </summary>
    Function GetLockRemindersObject(lsn As String) As jCollection
        ' Gets the Lock Reminders
        Dim jcT As New jCollection, rs As New ADORecordset
        Dim remKey As String = ""
        Try
            rs = ExecuteSqlRS(String.Format("SELECT * FROM Reminders WHERE EXISTS (SELECT * FROM LockUserReminders WHERE LockUserReminders.ReminderID= Reminders.ReminderID AND LockUserReminders.LockSN = '{0}') AND (Expires is NULL OR Expires>{1})", SqlText(lsn), TimeFunction))
            jcT.AddList("Reminders", New jCollection)
            While Not rs.EOF
                remKey = rs.Fields("EncodedTime").Value & ":" & rs.Fields("RemText").Value
                jcT.qi("Reminders").AddList(remKey, New jCollection)
                jcT.qi("Reminders").qi(remKey).AddString("SnapVSegs", rs.Fields("RemSegs").Value)
                rs.MoveNext()
            End While
            rs.Close()
            Return jcT.clone
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Return New jCollection
        End Try
    End Function

    ''' <summary>
    ''' Index 0 to 6 maps to Sun through Sat by three-character slices, so 3 gives Wed.
    ''' </summary>
    Public Function GetDayFromIdx(i As Short) As String
        Return Mid("SunMonTueWedThuFriSat", i * 3 + 1, 3)
    End Function

End Module
