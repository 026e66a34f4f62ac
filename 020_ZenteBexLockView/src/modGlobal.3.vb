' Moves a time-specific relock setting and a relock warning between a settings form and a
' jCollection, and removes users and locks from the database. Users are first sent to a recycle
' bin by marking their rows Deleted, and are permanently removed only when no AccessRights rows
' remain for them. DeleteLock takes a database lock on the serial through GetDbLock, asks for
' confirmation, archives the entry and drug logs, clears the lock's rows, and releases the lock in
' a Finally block. HardDeleteLock removes every trace of a lock, including archives, and is
' offered only while a debugger is attached. After a lock or user is deleted, the refresh helpers
' update whichever forms are open.
Imports DorteTia
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.modGlobalConstants
Imports ZenteBex.LockView.LVConstants
Imports ZenteBex.LockView.UserGroupPermsCache

Partial Public Module modGlobal

#Region " GLOBAL VARIABLES "

    ''' <summary>
    ''' ReportNotesRequired checks for notes only while this is 0.
    ''' </summary>
    Public lacl%

#End Region

#Region " FORMS "

#End Region

#Region " CONSTANTS "

#End Region


#Region " PROPERTIES "

#End Region


#Region " DELETION & PURGE FUNCTIONS "

    ''' <summary>
    ''' TimeSpecific is stored in minutes and shown as 12-hour text plus an AM/PM index, with AM as
    ''' the starting selection.
    ''' </summary>
    Public Sub FillFraGalletec(frm As VB6Form, jc As ZenteBex.JColDLL.jCollection)
        CObj(frm).cmbAMPM.ListIndex = 0
        If jc.Contains("Galletec") Then
            ' The value is converted to seconds (minutes × 60) for the text helpers, which the
            ' branches below then adjust.
            Dim tsAl% = jc.qi("Galletec").qi("TimeSpecific").ii(-1)
            CObj(frm).txtRelockWarn.Text = CStr(jc.qi("Galletec").qi("RelockWarn").ii(0))
            ' A negative value is the "none" marker that SaveFraGalletec writes when hours and
            ' minutes are both zero, so it shows as 0:00.
            If tsAl% < 0 Then
                CObj(frm).txtTSALhrs.Text = "0"
                CObj(frm).txtTSALmins.Text = "0"
            ElseIf tsAl% = 0 Then
                ' Zero minutes is midnight, shown as 12:00 with AM still selected.
                CObj(frm).txtTSALhrs.Text = "12"
                CObj(frm).txtTSALmins.Text = ZeroZero
            Else
                CObj(frm).txtTSALhrs.Text = GetTxtHHfromSecs(tsAl% * 60)
                CObj(frm).txtTSALmins.Text = GetTxtMMfromSecs(tsAl% * 60)
                ' Under 60 minutes the hour is 0, which a 12-hour clock shows as 12 AM. For
                ' example, 30 becomes 12:30 AM.
                If tsAl% < 60 Then
                    CObj(frm).txtTSALhrs.Text = "12"
                ElseIf Val(CObj(frm).txtTSALhrs.Text) > 11 Then
                    If Val(CObj(frm).txtTSALhrs.Text) > 12 Then
                        CObj(frm).txtTSALhrs.Text = CStr(Val(CObj(frm).txtTSALhrs.Text) - 12)
                    End If
                    CObj(frm).cmbAMPM.ListIndex = 1
                End If
            End If
        Else
            ' When there is no Galletec entry, the defaults are all zero, and saving them stores
            ' TimeSpecific = -1.
            CObj(frm).txtRelockWarn.Text = "0"
            CObj(frm).txtTSALhrs.Text = "0"
            CObj(frm).txtTSALmins.Text = "0"
        End If
    End Sub

    Public Sub SaveFraGalletec(frm As VB6Form, jc As ZenteBex.JColDLL.jCollection)
        ' Both fields reading 0 (including blank text, through Val) stores -1, the value
        ' FillFraGalletec shows as 0:00.
        If Val(CObj(frm).txtTSALhrs.Text) = 0 And Val(CObj(frm).txtTSALmins.Text) = 0 Then
            jc.qi("Galletec").qi("TimeSpecific").i = -1
        Else
            ' The seconds from GetSecsFromHhMm are integer-divided by 60 back to whole minutes,
            ' the unit FillFraGalletec reads.
            jc.qi("Galletec").qi("TimeSpecific").i = GetSecsFromHhMm(CStr(CObj(frm).txtTSALhrs.Text), CStr(CObj(frm).txtTSALmins.Text), CShort(CObj(frm).cmbAMPM.ListIndex)) \ 60
        End If
        ' Val reads empty or non-numeric text as 0.
        jc.qi("Galletec").qi("RelockWarn").i = CInt(Val(CObj(frm).txtRelockWarn.Text))
    End Sub

    ''' <summary>
    ''' If the EntryLog table contains any entries for which notes are required, offer to enter the notes now.
    ''' </summary>
    Public Sub ReportNotesRequired()
        ' Any failure, including the query, is logged and not rethrown to the caller.
        Try
            If lacl = 0 Then
                ' Rows that still need notes carry the XYESX marker in ExtraData. A single such
                ' row is enough to offer the notes form.
                If GetSqlScalar("SELECT COUNT(*) FROM EntryLog WHERE ExtraData = 'XYESX'") > 0 Then
                    If ZenteBex.LockView.Helpers.FormHelper.ModalYesNo("Do you want to enter notes now?") = Windows.Forms.DialogResult.Yes Then
                        frmNotesReqd.Show(1, Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the lookup to _lvu unchanged.
    ''' </summary>
    Public Function GetJcObjectFromLocksProxy(lsn As String) As ZenteBex.JColDLL.jCollection
        Return _lvu.GetJcObjectFromLocks(lsn)
    End Function

    Public Sub HardDeleteAllUsers()
        ' Only users already sent to the recycle bin by DoDeleteUser (Deleted = 1) are considered.
        Using cn As ADORecordset = db.ExecuteQuery("SELECT UserID FROM UserDef WHERE Deleted = 1")
            If cn.EOF Then
                ZenteBex.LockView.Helpers.FormHelper.ModalMsgInfo("The recycle bin is empty.")
            Else
                If ZenteBex.LockView.Helpers.FormHelper.ModalYesNo("Are you sure you want to permanently delete all users from the recycle bin?") = Windows.Forms.DialogResult.Yes Then
                    Do While Not cn.EOF
                        ' Users that still have AccessRights rows are skipped without a message.
                        ' The remaining users are passed with ask = False and justAllow = True, so
                        ' HardDeleteUser neither prompts again nor repeats the count query.
                        If UserDeleteAllowable(CInt(cn.Fields("UserID").Value)) Then
                            HardDeleteUser(CInt(cn.Fields("UserID").Value), False, True)
                        End If
                        cn.MoveNext()
                    Loop
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' uid 0 is reported as "no longer in the recycle bin". By default the user is prompted, and
    ''' the AccessRights check runs unless justAllow is set.
    ''' </summary>
    Public Sub HardDeleteUser(uid%, Optional ask As Boolean = True, Optional justAllow As Boolean = False)
        If uid = 0 Then
            ZenteBex.LockView.Helpers.FormHelper.ModalMsgInfo("User is no longer in the recycle bin.")
        ElseIf justAllow OrElse UserDeleteAllowable(uid) Then
            ' Any answer other than No proceeds. The reminder rows are deleted before their
            ' LockUserReminders links, because the subquery finds the reminders through those
            ' links.
            If Not ask OrElse ZenteBex.LockView.Helpers.FormHelper.ModalYesNo("Do you want to permanently delete the user?") <> Windows.Forms.DialogResult.No Then
                'Remove reminders unless shared.
                db.ExecuteSqlNonQuery($"DELETE FROM Reminders WHERE ReminderID IN (SELECT ReminderID FROM LockUserReminders WHERE UserID = {uid} AND LockSN = '')")
                db.ExecuteSqlNonQuery($"DELETE FROM LockUserReminders WHERE UserID = {uid} AND LockSN = ''")
                db.ExecuteSqlNonQuery($"DELETE FROM UserGroup WHERE UserID = {uid}")
                db.ExecuteSqlNonQuery($"DELETE FROM UserDef WHERE UserID = {uid}")
            End If
        Else
            ZenteBex.LockView.Helpers.FormHelper.ModalMsgInfo("The user still has access to a system Lock. The deletion cannot be allowed.")
        End If
    End Sub

    Public Function UserDeleteAllowable(uid%) As Boolean
        ' All AccessRights rows count, including the ones DoDeleteUser kept and marked Deleted. A
        ' user who still has such rows cannot be hard deleted.
        Return GetSqlScalar($"SELECT COUNT(*) FROM AccessRights WHERE UserID = {uid}") = 0
    End Function

    Public Sub DeleteLock(lsn As String)
        ' The snap flag later skips the inventory warning and the drug-log, inventory and status
        ' cleanup.
        Dim snap As Boolean = LockIsDortaTro(lsn)
        ' Single quotes are doubled because the serial is placed inside quoted SQL literals.
        Dim sqlLsn$ = Replace(lsn, "'", "''")
        Try
            ' The hard-delete choice exists only while a debugger is attached. No falls through to
            ' the standard delete, and Cancel leaves everything unchanged.
            If Debugger.IsAttached Then
                Dim rc As MsgBoxResult = CType(ZenteBex.LockView.Helpers.FormHelper.ModalYesNoCancel($"Would you like to hard delete this lock?{Constants.vbCrLf}" _
                                                                           & $"Yes - hard delete (all trace of lock is removed from db){Constants.vbCrLf}" _
                                                                           & $"No - Perform a standard delete{Constants.vbCrLf}" _
                                                                           & $"Cancel - Do nothing"), MsgBoxResult)
                If rc = MsgBoxResult.Yes Then
                    HardDeleteLock(lsn)
                    DoPostLockAddDeleteRefresh()
                    Exit Sub
                ElseIf rc = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If

            ' GetDbLock returning False means the lock is communicating. In that case nothing is
            ' deleted, but the Finally block still calls DropDbLock.
            If GetDbLock(lsn, False) Then

                ' The inventory warning applies only to non-Access databases and to locks that are
                ' not dortatro, matching the DrugLogs and Inventories cleanup further down.
                If Not IsAccessDb AndAlso Not snap AndAlso GetSqlScalar($"SELECT COUNT(*) FROM Inventories WHERE LockSN = '{sqlLsn}'") > 0 _
                AndAlso UserAbortAfterWarning($"You face security risks if you leave narcs in a deleted safe.{vbCrLf}{vbCrLf}" _
                    & $"Before the safe is deleted you should:{vbCrLf}" _
                    & $"1) Remove all narcs from the safe{vbCrLf}" _
                    & $"2) Shift change on the empty safe{vbCrLf}" _
                    & $"3) Upload safe's zero inventory to the system.{vbCrLf}{vbCrLf}" _
                    & $"Do you still want to delete this safe?") _
                    Then Exit Sub

                ' Any active or marked AccessRights row for this serial triggers this warning.
                If GetSqlScalar($"SELECT COUNT(*) FROM AccessRights WHERE LockSN = '{sqlLsn}'") > 0 _
                AndAlso UserAbortAfterWarning($"You face security risks if you allow users to remain in a deleted lock.{vbCrLf}" _
                    & $"You should:{vbCrLf}{vbCrLf}" _
                    & $"A) Use LockView to remove (and confirm removal) of users before lock deletion{vbCrLf}" _
                    & $"-OR-{vbCrLf}" _
                    & $"B) Ensure a factory reset is performed upon the lock immediately after its deletion.{vbCrLf}{vbCrLf}" _
                    & $"Do you still want to delete this lock?") _
                    Then Exit Sub

                ' Every path reaches this final confirmation. Answering anything but Yes on any
                ' warning exits before any data changes.
                If UserAbortAfterWarning($"Note: After deletion you must use the setup code to return this lock to service.{vbCrLf}" _
                    & $"The lock's audit trail will be archived.{vbCrLf}{vbCrLf}" _
                    & $"Are you sure you want to delete this Lock?") _
                    Then Exit Sub
            Else
                ZenteBex.LockView.Helpers.FormHelper.ModalMsgInfo("Sorry - this Lock is actively communicating with the system.")
                Exit Sub
            End If

            ' DoProcessLogs runs before the EntryLog rows are copied to the archive and deleted.
            DoProcessLogs(False)
            db.ExecuteSqlNonQuery($"UPDATE EntryLogHistory SET Archived=1 WHERE LockSN='{sqlLsn}'")
            ' The copy into EntryLogArchive must come before the delete on the next line, or the
            ' audit trail would be lost.
            db.ExecuteSqlNonQuery("INSERT INTO EntryLogArchive SELECT * FROM EntryLog WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM EntryLog WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery($"DELETE FROM AccessRights WHERE LockSN = '{sqlLsn}'")
            db.ExecuteSqlNonQuery($"DELETE FROM AccessRightsGroup WHERE LockSN = '{sqlLsn}'")
            db.ExecuteSqlNonQuery($"DELETE FROM Latch WHERE LockSN = '{sqlLsn}'")
            ' Only reminders tied to the lock itself (UserID = 0) are removed here.
            db.ExecuteSqlNonQuery($"DELETE FROM LockUserReminders WHERE LockSN = '{sqlLsn}' AND UserID=0")
            db.ExecuteSqlNonQuery("DELETE FROM lsFirmware WHERE ApplyTo='" & sqlLsn & "'")
            If Not IsAccessDb Then
                db.ExecuteSqlNonQuery($"DELETE FROM ReportLock WHERE LockSN = '{sqlLsn}'")
            End If
            If (Not IsAccessDb) AndAlso (Not snap) Then
                db.ExecuteSqlNonQuery("INSERT INTO DrugLogsArchive SELECT * FROM DrugLogs WHERE LockSN='" & sqlLsn & "'")
                db.ExecuteSqlNonQuery("DELETE FROM DrugLogs WHERE LockSN='" & sqlLsn & "'")
                db.ExecuteSqlNonQuery($"DELETE FROM Inventories WHERE LockSN = '{sqlLsn}'")
                db.ExecuteSqlNonQuery($"DELETE FROM LockRecip WHERE LockSN = '{sqlLsn}'")
                Dim terminatedMsg As String = " **** TERMINATED: Lock deleted from system by " & OperatorName & vbCrLf
                ' Matching notifications get a TERMINATED prefix and a SQUELCH status rather than
                ' being deleted. This must run before LockStatus is cleared, because the subquery
                ' finds them through LockStatus.
                db.ExecuteSqlNonQuery("UPDATE Notifications SET Subject='TERMINATED alert: '+Subject, Body='" _
                                                & Replace(terminatedMsg, "'", "''") & "'+Body, Status='SQUELCH' WHERE StatusID IN" _
                                                & "(SELECT StatusID FROM LockStatus WHERE LockSN='" & sqlLsn & "')")
                db.ExecuteSqlNonQuery("DELETE FROM LockStatus WHERE LockSN='" & sqlLsn & "'")
            End If
            ' These three tables are cleared last, after every table that refers to the serial has
            ' been handled.
            db.ExecuteSqlNonQuery("DELETE FROM lsPasscodes WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM lsLocks WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM Locks WHERE LockSN='" & sqlLsn & "'")

            DoPostLockAddDeleteRefresh()
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ' The database lock is released on every path, including early exits and exceptions.
            DropDbLock(lsn)
        End Try
    End Sub

    Private Function UserAbortAfterWarning(msg$) As Boolean
        ' Returns True for any answer other than Yes, which aborts the delete.
        Return Not (ZenteBex.LockView.Helpers.FormHelper.ModalYesNo(msg) = Windows.Forms.DialogResult.Yes)
    End Function

    Public Sub DoPostLockAddDeleteRefresh()
        RefreshSystemState(False)
        If IsReadWriteOpen Then
            ' When the read/write form is already on tab 0 it is refreshed directly. Otherwise the
            ' form is only switched to tab 0.
            If My.Forms.eLock2_frmReadWrite.SSTab1.Tab = 0 Then
                RefreshFrmRwTab("")
            Else
                My.Forms.eLock2_frmReadWrite.SSTab1.Tab = 0
            End If
        End If
        If IsLockUserOpen Then
            RefreshFrmLuTab("12")
        End If
        If bWizardsOpen Then
            RefreshWizList()
        End If
    End Sub

    Public Sub HardDeleteLock(lsn$)
        ' Each failing statement is skipped and the remaining deletes still run, so a partial
        ' failure leaves some rows in place without any report.
        On Error Resume Next
        If lsn <> "" Then
            Dim sqlLsn$ = Replace(lsn, "'", "''")
            db.ExecuteSqlNonQuery("DELETE FROM lsLockBin WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM lsFirmware WHERE ApplyTo='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM lsLockLogInfo WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM lsLog WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM Latch WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM AccessRightsGroup WHERE LockSN='" & sqlLsn & "'")
            ' The test reads LockType from the open frmLockUser form. When bit 4 is set, TempLog
            ' and the status and notification rows are kept.
            If (My.Forms.eLock2_frmLockUser.LockType And 4) = 0 Then
                db.ExecuteSqlNonQuery("DELETE FROM TempLog WHERE LockSN='" & sqlLsn & "'")
                If Not IsAccessDb Then
                    ' Notifications in both tables are deleted before LockStatus and
                    ' LockStatusArchive, because the subqueries find them through those tables.
                    db.ExecuteSqlNonQuery("DELETE FROM Notifications WHERE StatusID IN(SELECT StatusID FROM LockStatus WHERE LockSN='" & sqlLsn & "')")
                    db.ExecuteSqlNonQuery("DELETE FROM NotificationsArchive WHERE StatusID IN(SELECT StatusID FROM LockStatus WHERE LockSN='" & sqlLsn & "')")
                    db.ExecuteSqlNonQuery("DELETE FROM Notifications WHERE StatusID IN(SELECT StatusID FROM LockStatusArchive WHERE LockSN='" & sqlLsn & "')")
                    db.ExecuteSqlNonQuery("DELETE FROM NotificationsArchive WHERE StatusID IN(SELECT StatusID FROM LockStatusArchive WHERE LockSN='" & sqlLsn & "')")
                    db.ExecuteSqlNonQuery("DELETE FROM LockStatus WHERE LockSN='" & sqlLsn & "'")
                    db.ExecuteSqlNonQuery("DELETE FROM LockStatusArchive WHERE LockSN='" & sqlLsn & "'")
                End If
            End If
            db.ExecuteSqlNonQuery("DELETE FROM EntryLogHistory WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM DrugLogs WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM DrugLogsArchive WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM Inventories WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM AccessRights WHERE LockSN='" & sqlLsn & "'")
            ' The first four characters of the serial are replaced by the BAK or ERR prefix. For
            ' example, ABCD1234 matches BAK%1234. A serial shorter than four characters makes
            ' Substring throw, and the statement is skipped.
            db.ExecuteSqlNonQuery("DELETE FROM lsLog WHERE LockSN LIKE 'BAK%" & sqlLsn.Substring(4) & "'")
            db.ExecuteSqlNonQuery("DELETE FROM lsLog WHERE LockSN LIKE 'ERR%" & sqlLsn.Substring(4) & "'")
            db.ExecuteSqlNonQuery("DELETE FROM EntryLog WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM EntryLogArchive WHERE LockSN='" & sqlLsn & "'")
            If Not IsAccessDb Then
                db.ExecuteSqlNonQuery($"DELETE FROM LockRecip WHERE LockSN = '{sqlLsn}'")
                db.ExecuteSqlNonQuery($"DELETE FROM ReportLock WHERE LockSN = '{sqlLsn}'")
            End If
            ' Reminders are deleted before their LockUserReminders links, for the same subquery
            ' reason as in HardDeleteUser.
            db.ExecuteSqlNonQuery($"DELETE FROM Reminders WHERE ReminderID IN(SELECT ReminderID FROM LockUserReminders WHERE LockSN = '{sqlLsn}')")
            db.ExecuteSqlNonQuery($"DELETE FROM LockUserReminders WHERE LockSN = '{sqlLsn}'")
            db.ExecuteSqlNonQuery("DELETE FROM lsPasscodes WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM lsLocks WHERE LockSN='" & sqlLsn & "'")
            db.ExecuteSqlNonQuery("DELETE FROM Locks WHERE LockSN='" & sqlLsn & "'")
        End If
    End Sub


#End Region

#Region " DELETE USER "

    Public Sub DoDeleteUser(uid%)
        Try
            Dim pinBased As Boolean
            Dim dbrs As New ADORecordset
            ' PinBased is read before any update, but its value is taken from the recordset only
            ' after the changes below.
            Dim sSql$ = $"SELECT PinBased FROM UserDef WHERE UserID = {uid}"
            dbrs = db.ExecuteQuery(sSql)
            Try
            ' The affected locks are collected before the AccessRights rows change, so the list
            ' still includes every lock the user can open.
            SetUpdateTimeOfAffectedLockSNs($"SELECT DISTINCT LockSN FROM AccessRights WHERE Deleted = 0 AND UserID = {uid}")
            ' Rights not yet completed are removed outright. The remaining rows are kept but
            ' marked Deleted with Completed reset to 0.
            db.ExecuteSqlNonQuery($"DELETE FROM AccessRights WHERE Completed=0 AND UserID = {uid}")
            db.ExecuteSqlNonQuery($"UPDATE AccessRights SET Deleted = 1, Completed=0 WHERE UserID = {uid}")
            ' GroupID 0 takes the user out of their group while keeping the UserGroup row.
            db.ExecuteSqlNonQuery($"UPDATE UserGroup SET GroupID = 0 WHERE UserID = {uid}")
            db.ExecuteSqlNonQuery($"UPDATE UserDef SET Deleted = 1 WHERE UserID = {uid}")
            pinBased = CBool(dbrs.Fields("PINbased").Value)
            ' Only PIN-based users go through the red-flag reassessment. sDualsToReassess is
            ' cleared first so it holds only this user's dual.
            If pinBased Then
                sDualsToReassess = ""
                AddToDualsToReassess(GetDualIfRedFlagged(uid))
                If sDualsToReassess <> "" Then
                    ReassessRedFlags(sDualsToReassess)
                End If
            End If
            Finally
            ' The recordset is closed even when an update or the PinBased read fails. The outer
            ' Catch then logs the error.
            dbrs.Close()
            End Try
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the name through GetUserIdFromName and applies the same soft delete.
    ''' </summary>
    Public Sub DoDeleteUser(name$)
        DoDeleteUser(GetUserIdFromName(name))
    End Sub

    Public Sub DoPostUserDeleteRefresh()
        RefreshFrmLuTab("")
        RefreshWizList()
        RefreshFrmRwTab("1")
    End Sub

    ''' <summary>
    ''' Determines if a user's removal from the system can be allowed.
    ''' </summary>
    ''' <param name="name">User's name</param>
    ''' <returns>True if removal can be allowed</returns>
    Public Function DeleteUserOk(name As String) As Boolean
        Try
            Dim sql$
            If IsAccessDb Then
                ' Access SQL has no COUNT(DISTINCT ...), so the distinct serials are counted
                ' through a subquery.
                sql = $"SELECT COUNT(*) FROM (SELECT DISTINCT LockSN FROM AccessRights WHERE Deleted = 0 AND UserID = {GetUserIdFromName(name)})"
            Else
                sql = $"SELECT COUNT(DISTINCT LockSN) FROM AccessRights WHERE Deleted = 0 AND UserID = {GetUserIdFromName(name)}"
            End If
            Dim count% = GetSqlScalar(sql)
            ' When the user still has rights, the prompt names the lock count. Either way,
            ' answering No returns False.
            If count > 0 Then
                If ZenteBex.LockView.Helpers.FormHelper.ModalYesNo("This user is has access rights to '" & CStr(count) & "' lock(s)." & vbCr & vbCr _
                                & "Are you sure you want to send " & name & " to the recycle bin?") _
                                = Windows.Forms.DialogResult.No _
                Then Return False
            ElseIf ZenteBex.LockView.Helpers.FormHelper.ModalYesNo("Are you sure you want to send this user to the recycle bin?") = Windows.Forms.DialogResult.No Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ' An error is shown to the user, and the method falls through to return False.
            ZenteBex.LockView.Helpers.FormHelper.ModalMsgError(ex)
        End Try
        Return False
    End Function

    Public Function GetGroupIDFromName(ByVal name As String) As Integer
        Try
            ' Quotes in the name are doubled for the SQL literal. On any exception the function
            ' returns Nothing, which for an Integer result is 0.
            Return GetSqlScalar($"SELECT GroupID FROM GroupDef WHERE GroupName = '{Replace(name, "'", "''")}'")
        Catch
            Return Nothing
        End Try
    End Function


#End Region

End Module
