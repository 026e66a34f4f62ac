' A form for moving users into and out of the group chosen in lstGroups. lvAccess lists the
' selected group's members, and lvNoAccess lists users whose UserGroup row has GroupID 0. Add and
' Remove turn the selected list rows into UserIDs and take the SqlDb lock. They then call
' AddUsersToGroup or RemoveUsersFromGroup and finish through FinishChangeGroupAR, which reloads
' both lists and releases the lock. A Catch handler releases the lock only when it was taken.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers

Friend Class frmGroupAssign

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Fills uid with the UserID of each selected row, looked up by username, and returns whether
    ''' any row was selected. For example, if rows 2 and 4 of five are selected, uid ends with two
    ''' elements. A username with no UserDef row is logged and kept as 0 so positions still match
    ''' selections. Any exception returns False, which callers report as nothing selected.
    ''' </summary>
    Private Function FillArrayWithListViewSelected(ByRef uid() As Integer, ByVal lv As VB6ListView) As Boolean
        Dim rs As ADORecordset

        Try
            Dim i As Short
            Dim j As Short
            j = 0
            ' ListItems is 1-based, so the loop covers every row.
            For i = 1 To lv.ListItems.Count
                If lv.ListItems(i).Selected = True Then
                    ReDim Preserve uid(j)
                    ' Single quotes in the username are doubled so the name stays inside the SQL
                    ' string literal.
                    rs = db.ExecuteQuery(String.Format("SELECT UserID FROM UserDef WHERE Username = '{0}'", Replace(lv.ListItems(i).Text, "'", "''")))
                    If rs.EOF Then
                        LogThisIDE(String.Format("Missing record for User '{0}' in FillArrayWithListViewSelected", _
                                                    lv.ListItems(i).Text), "", True, "ERROR")
                        uid(j) = 0
                    Else
                        uid(j) = CInt(rs.Fields("UserID").Value)
                    End If
                    rs.Close()
                    j += 1S
                End If
            Next i
            Return j > 0

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    Private Sub cmdAdd_Click() Handles cmdAdd.Click
        Dim uid() As Integer
        Dim gid As Integer
        Dim dbLockHeld As Boolean = False

        Try
            Cursor = Cursors.WaitCursor
            EnableControls(False)
            ' An empty array makes uid.Length 0 before filling. Each Exit Sub below still runs
            ' Finally, so the controls come back enabled.
            ReDim uid(-1)

            If lstGroups.Text = "" Then
                FormHelper.ModalMsgError("You must select a group to perform this action.")
                Exit Sub
            End If

            If FillArrayWithListViewSelected(uid, lvNoAccess) = False Then
                FormHelper.ModalMsgError("You have not selected any users to be added.")
                Exit Sub
            End If

            ' The database lock taken here is released by FinishChangeGroupAR, or by the Catch
            ' when an error comes first.
            If SqlDb.GetDbLock("", True) = False Then
                Exit Sub '^^^ Can't do it
            End If
            ' Set only after the lock is granted, so the Catch never drops a lock this click did
            ' not take.
            dbLockHeld = True
            gid = GetGroupIDFromName(lstGroups.Text)

            LogThisIDE(String.Format("Assigning {0} users to group {1}", uid.Length, lstGroups.Text), _
                        "", True, "ERROR")

            AddUsersToGroup(uid, gid)
            FinishChangeGroupAR(gid)

        Catch ex As Exception
            If dbLockHeld Then SqlDb.DropDbLock("")
            FormHelper.ModalMsgError(ex)

        Finally
            EnableControls(True)
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The lock is refreshed before and after the two list reloads and dropped only after
    ''' RefreshARG. All three therefore run under the lock, and the connected-lock and wizard
    ''' updates run after it is released. Callers must already hold the lock.
    ''' </summary>
    Private Sub FinishChangeGroupAR(ByVal gid As Integer)
        SqlDb.RefreshDbLock()
        RefreshInGroupList()
        RefreshNotInAnyGroupList()
        SqlDb.RefreshDbLock()
        RefreshARG(gid)
        SqlDb.DropDbLock("")

        'now refresh all the connected locks
        UpdateConnectedLock(False, 12)

        'and eventually refresh all the connected wizards
        RefreshFrmRwTab("1")
    End Sub

    ''' <summary>
    ''' Disables every interactive control during a change so a second click cannot start while the
    ''' first still holds the lock.
    ''' </summary>
    Private Sub EnableControls(Optional ByVal enable As Boolean = True)
        cmdAdd.Enabled = enable
        cmdRemove.Enabled = enable
        cmdClose.Enabled = enable
        lstGroups.Enabled = enable

        lvAccess.Enabled = enable
        lvNoAccess.Enabled = enable
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmdRemove_Click() Handles cmdRemove.Click
        Dim uid() As Integer
        Dim gid As Integer
        Dim dbLockHeld As Boolean = False

        Try
            Cursor = Cursors.WaitCursor
            EnableControls(False)
            ' Same empty-array start as in cmdAdd_Click. Here the log counts users with
            ' UBound(uid) + 1, so two selected users give UBound 1 and a count of 2.
            ReDim uid(-1)

            If lstGroups.Text = "" Then
                FormHelper.ModalMsgError("You must select a group to perform this action.")
                Exit Sub
            End If

            If FillArrayWithListViewSelected(uid, lvAccess) = False Then
                FormHelper.ModalMsgError("You have not selected any users to be removed.")
                Exit Sub
            End If

            If SqlDb.GetDbLock("", True) = False Then
                Exit Sub '^^^ Can't do it
            End If
            dbLockHeld = True
            LogThisIDE("Removing " & (UBound(uid) + 1) & " users from group " & lstGroups.Text, "", True, "ERROR")
            RemoveUsersFromGroup(uid)

            ' The group ID is needed only by FinishChangeGroupAR, because RemoveUsersFromGroup
            ' receives just the user IDs.
            gid = GetGroupIDFromName(lstGroups.Text)
            FinishChangeGroupAR(gid)

        Catch ex As Exception
            If dbLockHeld Then SqlDb.DropDbLock("")
            FormHelper.ModalMsgError(ex)

        Finally
            EnableControls(True)
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' When any group exists, selects the first group and reloads the list of users with no group.
    ''' </summary>
    Private Sub Form_Activate() Handles MyBase.Activate
        If lstGroups.ListCount > 0 Then
            lstGroups.Selected(0) = True
            RefreshNotInAnyGroupList()
        End If
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        FillGroupList()
        lvAccess.SmallIcons = frmWiz.jpImgList
        lvNoAccess.SmallIcons = frmWiz.jpImgList
    End Sub

    ''' <summary>
    ''' Reloads lstGroups with every GroupDef name in alphabetical order, replacing any existing
    ''' entries.
    ''' </summary>
    Private Sub FillGroupList()
        Dim rs As ADORecordset

        rs = New ADORecordset
        rs.Open("SELECT Groupname FROM GroupDef ORDER BY Groupname", db)

        lstGroups.Clear()
        Do While rs.EOF = False
            lstGroups.AddItem(CStr(rs.Fields("GroupName").Value))
            rs.MoveNext()
        Loop

        rs.Close()
        rs = Nothing
    End Sub

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
        ' Closing is cancelled for as long as the main form's progress bar is visible.
        If frmMain.ProgressBar1.Visible = True Then
            Cancel = 1
        End If
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub

    Private Sub lstGroups_Click() Handles lstGroups.Click
        RefreshInGroupList()
    End Sub

    ''' <summary>
    ''' Shows users whose UserGroup row has GroupID 0. Deleted users and those with PinType 'FC' are
    ''' left out, so they can never be picked for adding.
    ''' </summary>
    Private Sub RefreshNotInAnyGroupList()
        Dim sql As String

        sql = "SELECT UG.UserID, Username" & _
              " FROM UserDef as UD, UserGroup as UG" & _
              " WHERE UG.UserID = UD.UserID" & _
              " AND GroupID = 0" & _
              " AND Deleted=0" & _
              " AND PinType <> 'FC'" & _
              " ORDER BY Username"
        lvNoAccess.ListItems.Clear()
        Using rs As ADORecordset = db.ExecuteQuery(sql)
            Do While rs.EOF = False
                lvNoAccess.ListItems.Add(-1, Nothing, CStr(rs.Fields("UserName").Value), 0, 0)
                rs.MoveNext()
            Loop
        End Using
    End Sub

    Private Sub RefreshInGroupList()
        Dim gid As Integer

        ' Uses the group at the current ListIndex. If the ID lookup returns zero or less, lvAccess
        ' keeps its previous contents, because the clear happens only after this check.
        gid = GetGroupIDFromName(lstGroups.List(CShort(lstGroups.ListIndex)))
        If gid <= 0 Then
            Exit Sub '^^^ error
        End If
        Using rs As ADORecordset = GetUsersRSofGroup(gid)
            lvAccess.ListItems.Clear()

            Do While rs.EOF = False
                lvAccess.ListItems.Add(-1, Nothing, CStr(rs.Fields("UserName").Value), 0, 0)
                rs.MoveNext()
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' Returns an open recordset of the group's non-deleted users sorted by name. The caller must
    ''' close it, as the Using block in RefreshInGroupList does.
    ''' </summary>
    Private Function GetUsersRSofGroup(ByVal gid As Integer) As ADORecordset
        Dim sql As String

        sql = String.Format("SELECT UserDef.UserID, UserDef.UserName, UserDef.PIN, UserDef.PINType" & _
                            " FROM UserDef INNER JOIN UserGroup ON UserDef.UserID = UserGroup.UserID" & _
                            " WHERE UserGroup.GroupID = {0} AND Deleted = 0 ORDER BY Username", gid)
        Return db.ExecuteQuery(sql)
    End Function


End Class
