' Event handlers and helpers for a user, lock and group management form. They rebuild the user
' list from the UserDef table, delete users, groups and locks, search the access-rights tree
' views, and open modal sub-forms. The `Tag` handed to each sub-form encodes whether the form is
' in add/edit mode. Several pieces of form-wide state tie the handlers together: `bfrmLUAddEdit`
' holds the edit mode, `_subFormOpen` is raised only while a modal sub-form is showing, and
' `UsersNeedRefresh` marks the user list as stale. The group tab runs as a cycle:
' `EnableGroupTabForEdit(True)` enters editing, `ValidateGroupTab` checks the entries, and
' `EnableGroupTabForEdit(False)` leaves editing.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.StrHelper
Imports DorteTia.LightODBC
Imports IxlaLix.Common
Imports IxlaLix.LockView
Imports ZenteBex.LockView.Helpers



Partial Friend Class eLock2_frmLockUser
    Inherits VB6Form

    ''' <summary>
    ''' Rebuilds the list only when forced or when `UsersNeedRefresh` is set, so repeated calls are
    ''' cheap. After a rebuild, the previously selected user is selected again if still present;
    ''' otherwise the first item is. For example, if "bob" was selected and has since been deleted,
    ''' item 0 becomes selected.
    ''' </summary>
    Public Sub RefreshLstUserEdit(Optional forceRefresh As Boolean = False)
        Dim sSel As String
        Dim sSQL As String
        Dim bFound As Boolean

        Try
            ' The selection text is captured before `Clear` runs, because clearing the list would
            ' lose it.
            sSel = lstUserEdit.Text

            ' The flag is cleared before the list is rebuilt and set again if filling fails, so the
            ' list is rebuilt on the next call.
            If forceRefresh Or UsersNeedRefresh Then

                UsersNeedRefresh = False
                lstUserEdit.Clear()
                InitializeUserEditor()

                ' Only users not flagged as deleted are listed, in the order the database sorts
                ' UserName.
                sSQL = "SELECT Username FROM UserDef WHERE Deleted = 0 ORDER BY UserName"

                Using rs As ADORecordset = db.ExecuteQuery(sSQL)
                    InitPBar(rs.RecordCount, "Fill User List...")

                    lstUserEdit.BeginUpdate()
                    Try
                        Do While Not rs.EOF
                            ' The match is checked before the item is added, so `bFound` is only
                            ' true when the old selection is among the fresh rows.
                            If rs.Fields("UserName").Value = sSel Then bFound = True
                            lstUserEdit.AddItem(CStr(rs.Fields("UserName").Value))
                            rs.MoveNext()
                            SetPBar(lvBarStyle.Increment)
                        Loop
                    Finally
                        ' Runs even if reading a row throws, so the progress bar closes and the
                        ' list leaves update mode. The exception then reaches the outer `Catch`,
                        ' which sets the refresh flag again.
                        ClosePBar()

                        lstUserEdit.EndUpdate()
                    End Try

                    ' The test on `sSel` keeps an empty previous selection from counting as a
                    ' match.
                    If sSel <> "" And bFound Then
                        lstUserEdit.Text = sSel
                    ElseIf lstUserEdit.ListCount > 0 Then
                        lstUserEdit.Selected(0) = True
                    End If
                End Using
            End If
        Catch ex As Exception
            UsersNeedRefresh = True
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Editing is refused without a loaded user name. `bKillAllTimers` is raised before the editor
    ''' is enabled. `DoEvents6` lets the enable take effect before focus is moved, and focus goes to
    ''' `txtFullName` only if it actually became enabled.
    ''' </summary>
    Sub cmdEditUser_Click() Handles cmdEditUser.Click 'cmdEditUser.Click

        If IsNothingOrEmpty(txtUserName.Text) Then
            ModalMsgInfo("You must select a user to perform this action.")
        Else
            bKillAllTimers = True

            EnableUserEdit(True)
            VB6Methods.DoEvents6()
            If txtFullName.Enabled Then txtFullName.SetFocus()
        End If
    End Sub

    Private Sub cmdAlertSetup_Click() Handles cmdAlertSetup.Click 'cmdAlertSetup.Click

        If txtLockName.Text = "" Then
            ModalMsgError("You must select a lock to perform this action.")
        Else
            ' The button stays disabled while the modal alert dialog is open. The dialog receives
            ' the lock serial through its `Tag`, looked up from the name selected in `lstLocks`.
            cmdAlertSetup.Enabled = False

            frmLockAlertConfig.Tag = GetLsnFromName(lstLocks.Text)

            frmLockAlertConfig.Show(vbModal)

            cmdAlertSetup.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' With `doSearch` set, only `tvLeft` is searched. Otherwise `tvNoAccess` is searched first and
    ''' `tvAccess` only if nothing was found there. A result of 0 is treated as not found; any other
    ''' value is used as the node index.
    ''' </summary>
    Private Sub ARnameFinder(ByVal doSearch As Boolean, ByVal find As String)
        Dim n As Integer

        Try
            If doSearch Then
                n = SearchTreeView(tvLeft, find)

                If n = 0 Then
                    ModalMsgInfo("Search string '" & find & "' was not found")
                Else
                    tvLeft.Nodes(n).EnsureVisible()
                    tvLeft.Nodes(n).Selected = True
                    ShowAccessToSelectedNode()
                End If
            Else
                n = SearchTreeView(tvNoAccess, find)

                If n = 0 Then
                    n = SearchTreeView(tvAccess, find)

                    If n = 0 Then
                        ModalMsgInfo("Search string '" & find & "' was not found")
                    Else
                        ' The selection helper is cleared before the found node is clicked, so the
                        ' node becomes the only selected entry.
                        _selAccess.Clear(True)
                        tvAccess.Nodes(n).EnsureVisible()
                        _selAccess.NodeClick(tvAccess.Nodes(n))
                    End If
                Else
                    _selNoAccess.Clear(True)
                    tvNoAccess.Nodes(n).EnsureVisible()
                    _selNoAccess.NodeClick(tvNoAccess.Nodes(n))
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub cmdARlockFinder_Click() Handles cmdARlockFinder.Click 'cmdARlockFinder.Click
        StartFind(SortLock)
    End Sub

    Private Sub cmdARuserFinder_Click() Handles cmdARuserFinder.Click ' cmdARuserFinder.Click
        StartFind(SortUser)
    End Sub

    ''' <summary>
    ''' `str` is `SortUser` or `SortLock`. The left tree is searched when the left pane shows the
    ''' same kind of item; otherwise the right-hand trees are searched. For example, with
    ''' `optUsersLeft` set and a lock search, the call is `ARnameFinder(False, ...)`. An empty reply
    ''' cancels the search.
    ''' </summary>
    Private Sub StartFind(ByVal str As String)
        Dim myresponse As String

        myresponse = ModalInput("Type the leading characters of the " & str & " name you wish to locate.", "")

        If myresponse <> "" Then
            If (optUsersLeft.Value And str = SortUser) Or (optLocksLeft.Value And str = SortLock) Then
                ARnameFinder(True, myresponse)
            Else
                ARnameFinder(False, myresponse)
            End If
        End If
    End Sub

    Private Sub cmdBadCred_Click() Handles cmdBadCred.Click 'cmdBadCred.Click
        ' The sub-form receives "+" in add/edit mode and "-" otherwise.
        If bfrmLUAddEdit Then
            frmBadCred.Tag = "+"
        Else
            frmBadCred.Tag = "-"
        End If

        _subFormOpen = True
        frmBadCred.Show(vbModal)
        _subFormOpen = False
    End Sub

    Sub cmdClose_Click() Handles cmdClose.Click 'cmdClose.Click
        VB6Methods.Unload6(Me)
    End Sub

    Private Sub cmdDayTime_Click() Handles cmdDayTime.Click 'cmdDayTime.Click
        Try
            Dim dayTimeForm As New frmDayTime(Me)
            _subFormOpen = True
            dayTimeForm.Show(vbModal)
            _subFormOpen = False
            ' The day/time display is refreshed after the modal form closes, so it picks up
            ' whatever the dialog saved.
            DayTime_Refresh()
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub cmdDeleteGroup_Click() Handles cmdDeleteGroup.Click 'cmdDeleteGroup.Click
        Dim n As Short
        Dim sSQL As String = ""
        Dim intGroupID As Integer
        Dim goodToDelete As Boolean = False

        Try
            If lstGroupEdit.Text = "" Then
                ModalMsgError("You must select a group to perform this action.")
            Else
                ' The number of users in the group is counted first, so the confirmation can warn
                ' that those users keep the group's current rights.
                intGroupID = GetGroupIDFromName(lstGroupEdit.Text)

                sSQL = $"SELECT COUNT(*) FROM UserGroup WHERE GroupID = {intGroupID}"
                n = GetSqlScalar(sSQL)

                If n > 0 Then
                    If ModalYesNo($"FYI: There are currently {n} user(s) assigned to this group.{vbCrLf}{vbCrLf}After you delete this restriction group, all users assigned to it will retain{vbCrLf}the group's current access rights and restrictions.{vbCrLf}{vbCrLf}Are you sure you want to delete this restriction group?") = DialogResult.Yes Then
                        goodToDelete = True
                    End If
                Else
                    If ModalYesNo("Are you sure you want to delete this restriction group?") = DialogResult.Yes Then
                        goodToDelete = True
                    End If
                End If

                If goodToDelete Then

                    ' Users are moved to GroupID 0 before the group definition and its access
                    ' rights are removed, so no UserGroup row is left pointing at the deleted
                    ' group.
                    sSQL = $"UPDATE UserGroup SET GroupID = 0 WHERE GroupID = {intGroupID}"
                    db.ExecuteSqlNonQuery(sSQL)
                    sSQL = $"DELETE FROM GroupDef WHERE GroupID = {intGroupID}"
                    db.ExecuteSqlNonQuery(sSQL)
                    sSQL = $"DELETE FROM AccessRightsGroup WHERE GroupID = {intGroupID}"
                    db.ExecuteSqlNonQuery(sSQL)

                    txtGroupname.Text = ""

                    GroupsRefresh()
                End If

            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub cmdDeleteLock_Click() Handles cmdDeleteLock.Click 'cmdDeleteLock.Click
        Try
            If txtLockSN.Text = "" Then
                ModalMsgError("You must select a lock to perform this action.")
                lstLocks.SetFocus()
            Else
                DeleteLock(txtLockSN.Text)
                lstLocks.SetFocus()
            End If
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refresh is disabled for the whole handler. With several users selected, every list entry is
    ''' walked and only the selected ones are deleted and logged. `SetPBar` receives the loop index,
    ''' and the list is refreshed once at the end. With one user selected, the selected item's value
    ''' is used after its own confirmation.
    ''' </summary>
    Private Sub cmdDelUser_MouseUp(ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef Y As Single) Handles cmdDelUser.MouseUp
        Dim n As Short, uName As Object

        cmdRefresh.Enabled = False

        If Me.lstUserEdit.SelectedItem Is Nothing Then
            ModalMsgError("You must select a user to perform this action.")
        ElseIf lstUserEdit.SelCount > 1 Then
            If DeleteManyUsersOK() Then
                InitPBar(lstUserEdit.ListCount, "Deleting Users...")
                For n = 0 To lstUserEdit.ListCount - 1
                    If lstUserEdit.Selected(n) = True Then
                        LogThisIDE("frmLU: Delete User : " & lstUserEdit.List(n), "", True, "ERROR")
                        DoDeleteUser(lstUserEdit.List(n))
                    End If
                    SetPBar(n)
                Next
                DoPostUserDeleteRefresh()
                ClosePBar()
            End If
        Else
            uName = Me.lstUserEdit.SelectedItem.Value

            If DeleteUserOk(uName) Then
                DoDeleteUser(uName)
                DoPostUserDeleteRefresh()
            End If
        End If

        cmdRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Counts the selected users who hold at least one non-deleted access right, then asks for
    ''' confirmation. For example, with 5 users selected and 2 holding rights, the prompt reads "2
    ''' of the selected users have access to a lock". Any answer other than No confirms. An
    ''' exception is logged and the method returns False.
    ''' </summary>
    Private Function DeleteManyUsersOK() As Boolean
        Dim accessRightsCount As Integer = 0
        Dim sqlAccessRights As String

        Try
            'First, find out how many users have access rights
            For i As Short = 0 To lstUserEdit.ListCount - 1
                If lstUserEdit.Selected(i) = True Then
                    ' Access databases do not support `COUNT(DISTINCT ...)`, so the distinct lock
                    ' serials are counted through a subquery instead.
                    If IsAccessDb Then
                        sqlAccessRights = "SELECT COUNT(*) FROM (SELECT DISTINCT LockSN FROM AccessRights WHERE Deleted = 0 AND UserID = " & GetUserIdFromName(lstUserEdit.List(i)) & ")"
                    Else
                        sqlAccessRights = "Select COUNT(DISTINCT LockSN) FROM AccessRights WHERE Deleted = 0 " & _
                        "And UserID = " & GetUserIdFromName(lstUserEdit.List(i))
                    End If
                    If GetSqlScalar(sqlAccessRights) > 0 Then
                        accessRightsCount += 1
                    End If
                End If
            Next

            If accessRightsCount = 0 Then
                Return ModalYesNo("Are you sure you want to delete " & lstUserEdit.SelCount & " users?") <> DialogResult.No
            Else
                Return ModalYesNo(accessRightsCount & " of the selected users have access to a lock." & vbCrLf & vbCrLf & _
                                       "Are you sure you want to send these users to the recycle bin?") <> DialogResult.No
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

        Return False
    End Function

    Private Sub cmdDoorSwitch_Click() Handles cmdDoorSwitch.Click 'cmdDoorSwitch.Click

        ' The `Tag` combines the edit mode with the lock type: "N"/"+" in edit mode and "n"/"-"
        ' otherwise, with the letter used when `IsNarc` is true for the lock serial.
        If bfrmLUAddEdit Then
            If IsNarc(txtLockSN.Text) Then
                frmDoorSwitch.Tag = "N"
            Else
                frmDoorSwitch.Tag = "+"
            End If
        Else
            If IsNarc(txtLockSN.Text) Then
                frmDoorSwitch.Tag = "n"
            Else
                frmDoorSwitch.Tag = "-"
            End If
        End If

        ' The dialog is positioned 500 units (20 * 25) above and to the left of the button,
        ' measured from the form's own position.
        frmDoorSwitch.frmTop = Me.Top + cmdDoorSwitch.Top - (20 * 25)
        frmDoorSwitch.frmLeft = Me.Left + cmdDoorSwitch.Left - (20 * 25)

        _subFormOpen = True
        frmDoorSwitch.Show(vbModal)
        _subFormOpen = False
    End Sub

    Private Sub cmdEditGroup_Click() Handles cmdEditGroup.Click 'cmdEditGroup.Click
        If lstGroupEdit.Text = "" Then
            ModalMsgInfo("Please select a Group from the list for edit.")
        Else
            _isEditingGroup = True

            EnableGroupTabForEdit(True)
        End If
    End Sub

    Private Sub EnableGroupControls(Optional ByVal enable As Boolean = True)
        lstGroupEdit.Enabled = enable
        cmdAddGroup.Enabled = enable
        cmdEditGroup.Enabled = enable
        cmdDeleteGroup.Enabled = enable
        cmdShowGroupUsers.Enabled = enable
        cmdPrintGroupUsers.Enabled = enable
        cmdRefresh.Enabled = enable
        cmdAssign.Enabled = enable
    End Sub

    ''' <summary>
    ''' Enabling edit mode disables the group list and its command buttons, and disabling edit mode
    ''' enables them again. `bKillAllTimers` and `bfrmLUAddEdit` follow the same flag.
    ''' `txtGroupname` is only ever disabled here. The restriction frame is enabled only when
    ''' restrictions are selected and edit mode is on.
    ''' </summary>
    Private Sub EnableGroupTabForEdit(Optional ByVal enable As Boolean = True)
        bKillAllTimers = enable

        EnableGroupControls(Not enable)

        bfrmLUAddEdit = enable
        XLog("Robin State - EnableGroupTabForEdit: bfrmLUAddEdit = " & bfrmLUAddEdit, "", "DEBUG")

        If Not enable Then txtGroupname.Enabled = enable

        optRes.Enabled = enable
        optNoRes.Enabled = enable

        cmdGroupOK.Enabled = enable
        cmdGroupCancel.Enabled = enable

        EnableMyFrame(Me, Me.fraGroupRestrict, optRes.Value And enable, False)
    End Sub

    Private Sub cmdFindSN_Click() Handles cmdFindSN.Click 'cmdFindSN.Click
        Dim n As Short, myresponse As String, sLockName As String, sSQL As String

        myresponse = ModalInput("Enter the serial number you are looking for. You may use the percent (%) as a wildcard.", "")
        If myresponse = "" Then Return

        ' A % in the input switches the query from an exact match to LIKE. Single quotes are
        ' doubled in both forms.
        If InStr(1, myresponse, "%") > 0 Then
            sSQL = "SELECT LockName FROM Locks WHERE LockSN LIKE '" & myresponse.Replace("'", "''") & "'"
        Else
            sSQL = "SELECT LockName FROM Locks WHERE LockSN = '" & myresponse.Replace("'", "''") & "'"
        End If

        Try
            ' One lock name is read for the serial, and the first list entry with that name is
            ' selected. If no entry matches, nothing is selected and no message is shown.
            sLockName = GetSqlString(sSQL)

            For n = 0 To Me.lstLocks.ListCount - 1
                If sLockName = lstLocks.List(n) Then
                    lstLocks.ListIndex = n
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    Private Sub cmdGenerate_Click() Handles cmdGenerate.Click 'cmdGenerate.Click
        Try
            frmGenerate.Show(vbModal)
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub cmdView_Click() Handles cmdView.Click 'cmdView.Click
        Dim n As Short

        ' The read/write form is opened without blocking if it is not already open. The lock is
        ' selected while tab 0 is showing; its click handler is then run and the form switches to
        ' tab 3. The `ListItems` collection is indexed from 1.
        If Not IsReadWriteOpen Then eLock2_frmReadWrite.Show(vbModeless)

        eLock2_frmReadWrite.SSTab1.Tab = 0

        For n = 1 To eLock2_frmReadWrite.lvLocks.ListItems.Count
            If eLock2_frmReadWrite.lvLocks.ListItems(n).Text = lstLocks.Text Then
                eLock2_frmReadWrite.lvLocks.SelectedItem = eLock2_frmReadWrite.lvLocks.ListItems(n)
                Exit For
            End If
        Next

        eLock2_frmReadWrite.lvLocks_Click()
        eLock2_frmReadWrite.SSTab1.Tab = 3

    End Sub

    Private Sub cmdLanTimes_Click() Handles cmdLanTimes.Click 'cmdLanTimes.Click
        If bfrmLUAddEdit Then
            frmLanTimes.Tag = "+"
        Else
            frmLanTimes.Tag = "-"
        End If
        _subFormOpen = True
        frmLanTimes.Show(vbModal)
        _subFormOpen = False
    End Sub

    Private Sub cmdMsgLock_Click() Handles cmdMsgLock.Click 'cmdMsgLock.Click

        If txtLockName.Text = "" Then
            ModalMsgError("You must select a lock to perform this action.")
            Exit Sub
        End If

        frmPersonalMessages.Caption = "Messages for lock " & lstLocks.Text

        frmPersonalMessages.Show(vbModal)

        ' The message count is refreshed after the modal dialog closes, so it reflects any
        ' messages changed there.
        UpdateLockMsgQty(txtLockSN.Text)

    End Sub

    Private Sub cmdMsgUser_Click() Handles cmdMsgUser.Click 'cmdMsgUser.Click

        If txtUserName.Text = "" Then
            ModalMsgInfo("You must select a user to perform this action.")
            Exit Sub
        End If

        frmPersonalMessages.Caption = "Messages for user " & lstUserEdit.Text

        frmPersonalMessages.Show(vbModal)

        UpdateUserMsgQty()

    End Sub

    Private Sub cmdNotSync_Click() Handles cmdNotSync.Click 'cmdNotSync.Click
        cmdNotSync.Enabled = False
        ShowNotSyncList(True)
        cmdNotSync.Enabled = True
    End Sub

    Private Sub cmdProxEntry_Click() Handles cmdProxEntry.Click 'cmdProxEntry.Click
        ' Opens the proximator wizard
        ' and sends back the result
        Try
            ' The 33-bit reset checkbox is cleared before either entry dialog opens.
            chk33B.Checked = False 'clear 33bit reset

            If My.Settings.aProxilatorForm Then

                ProxilatorForm.ShowDialog(frmMain)

                'Decision Note: Another option for this could have been to create a proximator function in 
                'the proximator wizard form to avoid the need to convert it for this form, but the 
                'current product in place seemed efficient enough.
            Else
                frmProxEntry.chkFCUser.Checked = chkFCUser.Checked
                frmProxEntry.Show(vbModal)
            End If

            'reset the form txtPIN field if the SQL global was updated
            If sProxilatorResult <> "X" Then
                txtPIN.Text = sProxilatorResult
                txtPIN.Tag = ""
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub cmdGroupCancel_Click() Handles cmdGroupCancel.Click 'cmdGroupCancel.Click
        EnableGroupTabForEdit(False)
        ' Leaving edit mode reloads the groups, which discards any unsaved changes shown on the
        ' tab.
        GroupsRefresh()
    End Sub

    ''' <summary>
    ''' Each failed rule throws, and the `Catch` below shows the message and the method returns
    ''' False. A name shorter than 4 characters fails. The duplicate-name check is skipped when
    ''' editing an existing group, so a group can keep its own name.
    ''' </summary>
    Private Function ValidateGroupTab() As Boolean
        Try
            If VB6Methods.Len6(txtGroupname.Text) < 4 Then
                SelectText(txtGroupname)
                Throw New Exception("The length of a group's name must be at least 4 characters.")
            End If

            If Not _isEditingGroup AndAlso GetSqlScalar($"SELECT COUNT(*) FROM GroupDef WHERE GroupName = '{txtGroupname.Text.Replace("'", "''")}'") > 0 Then
                SelectText(txtGroupname)
                Throw New Exception("Duplicate Name- Please enter a different group name.")
            End If

            If optRes.Value Then
                ' Indexes 0 to 6 are the seven weekdays. A day marked for restriction but not all
                ' day needs both times. "__:__ __" is the mask of an empty time box. For example,
                ' index 2 with an empty From time reports `WeekdayName(3)`.
                For i As Short = 0 To 6
                    If Me.chkSetTime(i).Checked And Not Me.chkAllDay(i).Checked Then
                        If Me.txtFromTime(i).Text = "__:__ __" Or Me.txtToTime(i).Text = "__:__ __" Then
                            Throw New Exception(WeekdayName(i + 1) & " is set for restriction, but times have not been selected." & vbCr & "Please fix this before saving.")
                        End If
                    End If
                Next
            End If

            Return True

        Catch ex As Exception
            ModalMsgError(ex)
        End Try

        Return False
    End Function

End Class
