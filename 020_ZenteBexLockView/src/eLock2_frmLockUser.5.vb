' Runs the user and lock editing form: saving a user, applying group and DTR changes, refreshing
' tabs, paging a group's member list, and handling load, activate, deactivate, close and resize. A
' user save runs in a fixed order. cmdUserEditOK_Click validates the entry, writes the UserDef row
' with SaveUserDef, then calls SaveUserRestrictions, then reassesses red-flagged duals. The form
' keeps two pairs of IDs, pending and current, for the group and the DTR. InitPendingIDs sets both
' pairs, ClearPendingIDs resets only the pending pair, and SaveUserRestrictions writes the
' difference and then copies pending into current. Adding a lock and editing a lock both end in
' DoSaveLockSetup, and RefreshLockTab shows or hides controls by testing bits of LockType.
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers

Partial Friend Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

#Region "Events"

    Public Sub cmdUserEditOK_Click() Handles cmdUserEditOK.Click
        Try
            Dim ms As String = ""
            Dim s As String = ""
            Dim i As Integer = 0
            ' Read before EnableUserEdit(False) runs, so this local keeps its value whatever that
            ' call does to the text box. When True, i stays 0 and the restriction snapshot ms
            ' stays empty.
            Dim isEdit As Boolean = txtUserName.Enabled
            Dim restStr As String = ""

            EnableUserEdit(False)
            txtUserName.Text = Trim$(txtUserName.Text)

            ' The first checked option supplies the two-letter type code. Under optPCuser,
            ' chkFCUser wins over chk33B, so with both checked s is "FC". With no option checked,
            ' s stays "" and goes to ValidateUser unchanged.
            If optPBuser.Checked = True Then
                s = "EA"
            ElseIf optBCuser.Checked = True Then
                s = "EB"
            ElseIf optMSuser.Checked = True Then
                s = "AB"
            ElseIf optPCuser.Checked Then
                If chkFCUser.Checked Then
                    s = "FC"
                ElseIf chk33B.Checked Then
                    s = "FD"
                Else
                    s = "AC"
                End If
            ElseIf optCACUser.Checked = True Then
                s = "BA"
            End If

            If ValidateUser(s, Not isEdit) Then
                If Not isEdit Then
                    i = Utility.GetUserIdFromName(txtUserName.Text)
                    ms = GetRestrictions(txtUserName.Text)
                End If

                ' Reset so the list holds only duals touched by this save; the user's current
                ' red-flagged dual is added before the user row is rewritten.
                sDualsToReassess = ""

                AddToDualsToReassess(GetDualIfRedFlagged(txtUserName.Text))

                ' The level comes from the raw txtSuper text in one mode; otherwise the checkbox
                ' maps to "9" (checked) or "1".
                If IsDortaTroSystem Then
                    restStr = txtSuper.Text
                Else
                    restStr = If(chkSuper.Checked = True, "9", "1")
                End If

                ' The dual value is taken from txtDual.Tag, not its text; if Tag is Nothing while
                ' the box is checked, ToString throws and the outer Catch logs it.
                Dim dual As String = If(chkDual.Checked = True, txtDual.Tag.ToString(), "")

                SaveUserDef(i, txtUserName.Text, txtFullName.Text, txtCompany.Text, txtPIN.Tag.ToString(), s, restStr, _
                            chkUserPassage.Checked, chkDual.Checked, dual, OperatorName, isEdit)

                ' Uses txtDual.Tag even when chkDual is unchecked. InStr is a substring search, so
                ' an existing entry that contains the tag counts as already present.
                If InStr(1, sDualsToReassess, txtDual.Tag) = 0 Then AddToDualsToReassess(txtDual.Tag)

                ' Runs after the UserDef row is written, so group and DTR changes apply to the
                ' saved user id i.
                SaveUserRestrictions(i)

                If Not isEdit AndAlso ms <> GetRestrictions(txtUserName.Text) Then
                    HandleUserPermissionChange(i)
                    RefreshFrmRwTab("1")
                End If
                If sDualsToReassess <> "" Then ReassessRedFlags(sDualsToReassess) 'Call after above rx added to database
                UpdateConnectedLock(False, 12)

                If isEdit Then RefreshLstUserEdit(True)
                lstUserEdit.SetFocus()
                ' Cleared only on the successful-validation path; a failed validation leaves the
                ' flag as it was.
                bKillAllTimers = False
            Else
                ' Validation failed: the editor is re-enabled, and in edit mode the name box is
                ' unlocked and focused so the user can correct it.
                EnableUserEdit(True)

                If isEdit Then
                    txtUserName.Enabled = True
                    If txtUserName.Enabled = True Then txtUserName.SetFocus()
                End If
            End If

            Refresh()
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Changes group membership only when PendingGroupID differs from CurrentGroupID. The database
    ''' lock is held across both removal and addition, and Finally drops it even if a step throws.
    ''' Current 3 and pending 0 removes the user from group 3 and adds nothing; current 0 and
    ''' pending 5 only adds to group 5.
    ''' </summary>
    Private Sub SaveUserRestrictions(uid As Integer)
        Try
            If PendingGroupID <> CurrentGroupID Then
                Dim ids(0) As Integer
                ids(0) = uid

                If Not SqlDb.GetDbLock("", True) Then Throw New ReadOnlyException("Unable to GetDbLock()")
                Try

                If CurrentGroupID <> 0 Then
                    LogThisIDE("BEGIN: RemoveUsersFromGroup UID: " & uid, "", True, "ERROR")
                    RemoveUsersFromGroup(ids)
                    ' The lock is refreshed after each database step, and RefreshARG runs for
                    ' every group whose membership changed.
                    SqlDb.RefreshDbLock()
                    RefreshARG(CurrentGroupID)
                    LogThisIDE("END: RemoveUsersFromGroup", "", True, "ERROR")
                End If

                SqlDb.RefreshDbLock()

                ' PendingGroupID is an Integer tested as a Boolean, so any nonzero ID adds the
                ' user to that group.
                If PendingGroupID Then
                    LogThisIDE("BEGIN: AddUsersToGroup UID: " & uid, "", True, "ERROR")
                    AddUsersToGroup(ids, PendingGroupID)
                    SqlDb.RefreshDbLock()
                    RefreshARG(PendingGroupID)
                    LogThisIDE("END: AddUsersToGroup", "", True, "ERROR")
                End If

                Finally
                    SqlDb.DropDbLock("")
                End Try
            End If

            'satisfy condition where Dtr is removed from user
            If PendingGroupID = 0 Then
                ' DTRID is written only when the user ends up in no group; with a group pending, a
                ' DTR change is not written here.
                If CurrentDTRID <> PendingDTRID Then
                    Dim strSql As String = String.Format("UPDATE UserDef SET DTRID = {0} WHERE UserID = {1}", PendingDTRID, uid)

                    db.ExecuteSqlNonQuery(strSql)
                End If
            End If

            ' After success, pending becomes current, so saving again with the same values skips
            ' both the group block and the DTR block.
            CurrentGroupID = PendingGroupID
            CurrentDTRID = PendingDTRID
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets only the pending pair; a nonzero current group or DTR then differs from pending, so
    ''' the next SaveUserRestrictions acts on it.
    ''' </summary>
    Public Sub ClearPendingIDs()
        PendingDTRID = 0
        PendingGroupID = 0
    End Sub

    ''' <summary>
    ''' Sets pending and current to the same values, so SaveUserRestrictions writes nothing until a
    ''' pending value is changed.
    ''' </summary>
    Public Sub InitPendingIDs(gId As Integer, dtrId As Integer)
        PendingDTRID = dtrId
        PendingGroupID = gId
        CurrentDTRID = dtrId
        CurrentGroupID = gId
    End Sub

    ''' <summary>
    ''' Dispatches on the tab index; any index outside 0-3 refreshes nothing.
    ''' </summary>
    Public Sub RefreshCurrentTab()
        Select Case SSTab1.Tab
            Case 0
                RefreshLstUserEdit(True)
            Case 1
                RefreshLstLocks("")
            Case 2
                AccessRefresh()
            Case 3
                GroupsRefresh()
        End Select
    End Sub

#End Region

#Region "Methods - Private"
    ''' <summary>
    ''' Remembers the key selected in tvLeft, refills it through FillTvLeft, and wraps the refill in
    ''' save and restore calls on tree appearance. Both calls pass the same set of trees, including
    ''' tvLeft only when optLocksLeft is set, so the saved and restored state match. With nothing
    ''' selected, the key passed is "".
    ''' </summary>
    Private Sub AccessRefresh()
        Dim sKey As [String] = ""

        EnableAccessControls(False)

        If optLocksLeft.Value Then
            SaveTvAppearance(tvAccess, tvNoAccess, tvLeft)
        Else
            SaveTvAppearance(tvAccess, tvNoAccess, Nothing)
        End If

        If Not (tvLeft.SelectedItem Is Nothing) Then
            sKey = tvLeft.SelectedItem.Key
        End If

        FillTvLeft(sKey)

        If optLocksLeft.Value Then
            RestoreTvAppearance(tvAccess, tvNoAccess, tvLeft)
        Else
            RestoreTvAppearance(tvAccess, tvNoAccess, Nothing)
        End If

        EnableAccessControls(True)
    End Sub

    ''' <summary>
    ''' Shows the selected group's user names in message boxes of up to 31 names. With 40 users,
    ''' page 1 lists 31 names with a Yes/No prompt to continue, and page 2 lists 9 names in an info
    ''' box. With 31 or fewer users, one info box is shown with no page header. Answering No stops
    ''' the paging.
    ''' </summary>
    Private Sub cmdShowGroupUsers_Click() Handles cmdShowGroupUsers.Click
        Dim ct As Short, pg As Short
        Dim more As Boolean
        Dim msg As [String] = ""
        Dim cancelPaging As Boolean = False

        If lstGroupEdit.Text <> "" Then
            Dim strSQL As [String] = "SELECT Username FROM UserDef as UD, UserGroup as UG WHERE UD.UserID = UG.UserID AND GroupID = " & _
                                     GetGroupIDFromName(lstGroupEdit.Text) & _
                                     " ORDER BY Username"

            Using rs As ADORecordset = db.ExecuteQuery(strSQL)
                If rs.EOF Then
                    FormHelper.ModalMsgInfo("There are no users assigned to restriction group '" & _
                                 lstGroupEdit.Text & "'")
                    ' Leaving inside Using still disposes the recordset.
                    Exit Sub
                End If

                pg = 1
                While Not rs.EOF And Not cancelPaging
                    msg = msg & rs.Fields("UserName").Value & vbNewLine
                    rs.MoveNext()

                    ct = CShort(ct + 1)
                    ' ct counts names since the last page and starts at 0, so the page closes
                    ' after the 31st name (ct = 31) or at the last record.
                    If ct > 30 Or rs.EOF Then
                        ' Records remain: mark more pages and add a page header. At the end, a
                        ' header is added only if earlier pages were shown, so a single-page list
                        ' has none.
                        If Not rs.EOF Then
                            more = True
                            msg = "  - Page " & CStr(pg) & " -" & vbNewLine & vbNewLine & msg
                        Else
                            If more Then
                                msg = "  - Page " & CStr(pg) & " -" & vbNewLine & vbNewLine & msg
                                more = False
                            Else
                                more = False
                            End If
                        End If
                        msg = "Users assigned to restriction group '" & _
                              lstGroupEdit.Text & "':" & vbNewLine & vbNewLine & msg

                        If more Then
                            msg = msg & vbNewLine & "   Continue to next page?"
                            If (FormHelper.ModalYesNo(msg) = System.Windows.Forms.DialogResult.No) Then cancelPaging = True
                        Else
                            FormHelper.ModalMsgInfo(msg)
                        End If

                        msg = ""
                        ct = 0
                        pg = pg + 1
                    End If
                End While
            End Using
        End If
    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Runs only when no add/edit is in progress: hides cmdLanTimes for Access databases, re-runs
    ''' the lock list click on the lock tab, and recolors the word "green" in rtbARCompleted.
    ''' </summary>
    Private Sub Form_Activate() Handles Me.Activate
        If bfrmLUAddEdit = False Then
            If IsAccessDb Then cmdLanTimes.Visible = False
            If Me.SSTab1.Tab = 1 Then lstLocks_Click()
            RtbSelectText(Me.rtbARCompleted, "green", 1)
            RtbColorSelected(Me.rtbARCompleted, 32768)
        End If
    End Sub

    Private Sub Form_Deactivate() Handles Me.Deactivate
        ' While a record is being edited, leaving the form warns and pulls focus back, unless a
        ' tooltip or sub-form caused the deactivation.
        If bfrmLUAddEdit AndAlso Not _isToolTip AndAlso Not _subFormOpen Then
            FormHelper.ModalMsgInfo("You must save or cancel editing of the current record.")
            Me.SetFocus()
        End If
    End Sub

    ''' <summary>
    ''' Setting cancel to 1 blocks closing while an edit is open or while the wait cursor shows that
    ''' work is in progress.
    ''' </summary>
    Private Sub Form_QueryUnload(ByRef cancel As Short, ByRef mode As Short) Handles Me.QueryUnload

        If bfrmLUAddEdit Then
            FormHelper.ModalMsgInfo("You must save or cancel editing of the current record.")
            cancel = 1
            Me.SetFocus()
            Return
        End If

        If Me.Cursor = Cursors.WaitCursor Then
            cancel = 1
            Return
        End If
    End Sub

    Private Sub Form_Unload(ByRef cancel As Short) Handles Me.Unload

        ' The timer is stopped first so it cannot fire during teardown; an exclusive LSN, if held,
        ' is sent mode "M0" before locks are released.
        tmrGetExclusive.Enabled = False

        If ExclusiveLsn <> "" Then
            SendModeRequest("M0", ExclusiveLsn, 2, False)
        End If

        IsLockUserOpen = False
        ReleaseAllLocks()

        _selAccess = Nothing
        _selNoAccess = Nothing

        ' Each of the four jc objects gets ZAP before its reference is dropped.
        jcLanIs.ZAP()
        jcLanIs = Nothing
        jcLanToBe.ZAP()
        jcLanToBe = Nothing
        jcBadCredIs.ZAP()
        jcBadCredIs = Nothing
        jcBadCredToBe.ZAP()
        jcBadCredToBe = Nothing
    End Sub

    Private Sub FormLoad() Handles MyBase.Load

        Me.Top = 25
        Me.Left = 25
        Me.Width = 10065
        Me.Height = 9750
        ' The minimum size converts the twip dimensions to pixels; at 15 twips per pixel this
        ' gives 671 by 650.
        Me.MinimumSize = New Size(CInt(10065 / VisualBasic6_Support.Screen6.TwipsPerPixelX), CInt(9750 / VisualBasic6_Support.Screen6.TwipsPerPixelY))

        ' Pending IDs start at 0 while current IDs keep their field values until InitPendingIDs
        ' sets them.
        ClearPendingIDs()

        _highlightIdx = -1
        IsLockUserOpen = True
        SSTab1.Tab = 0

        FillCmbTiltList()
        FillCmbAudioList()
        FillCmbTz()

        ' The lock editor is reset before RefreshViews, so RefreshLockTab reads the default lock
        ' type and states.
        ResetLockEditor()

        RefreshViews()

        lblAccessDescr.Text = ""
        _selAccess = New cTvMultiSel
        _selNoAccess = New cTvMultiSel
        _selAccess.Init(tvAccess)
        _selNoAccess.Init(tvNoAccess)
        _selAccess.AllowDifferentFolders = True
        _selNoAccess.AllowDifferentFolders = True
        tvAccess.ImageList = frmMain.imgLstChecks
        tvNoAccess.ImageList = frmMain.imgLstChecks

        'init tooltips
        Dim ctl As Object = Nothing
        Dim tt As cTooltip = _tooltip
        tt.Create(Me)
        tt.MaxTipWidth = 240
        tt(ttDelayTimeConstants.ttDelayShow) = 20000 ' 20 seconds

        ' Every control in Controls6 is registered with empty text; the assignments below give
        ' text to specific controls.
        For Each ctl In Controls6
            tt.AddTool(ctl, "")
        Next

        If IsDortaTroSystem Then
            tt.ToolText(chkDual) = "Checking this will make this user Dual Credential, meaning that after they show their primary credential, an additional PIN must be entered to gain access to the lock."
        Else
            tt.ToolText(chkDual) = "Checking this will make this user Dual Credential, meaning that after they show their primary credential, an additional PIN must be entered to gain access to the lock." & vbNewLine & _
                                   "NOTE: This feature is required for 'Dual Latch' locks with Latch 2 Mode set for 'Open with Dual Credential'"
        End If
        tt.ToolText(txtSuper) = "This setting controls the user's ability to perform certain tasks upon locks to which they are assigned." & vbNewLine & _
                                "Valid levels are from 1 to 9, where level 9 grants full rights."
        tt.ToolText(txtSuperLabel) = "This setting controls the user's ability to perform certain tasks upon locks to which they are assigned." & vbNewLine & _
                                     "Valid levels are from 1 to 9, where level 9 grants full rights."
        tt.ToolText(chkSuper) = "This setting controls the user's ability to perform certain tasks upon locks to which they are assigned." & vbNewLine & _
                                "Supervisors are granted additional rights through specific lock settings."
        tt.ToolText(chkUserPassage) = "This option will make the lock change it's state (lock/unlock) after this user's credential has been shown." & vbNewLine & _
                                      "To enable this, the user must push the 'enter' key after the lock opens."

        tt.ToolText(chkDrawerAlarm) = "If drawer alarm is chosen (and proper hardware is attached) the lock will alarm and log if a drawer is open when the lock is locked."

        tt.ToolText(optBCuser) = "Two Barcode types are implemented: 'i2of5' (numeric) and 'Code 39' (alphanumeric)."
        tt.ToolText(optPCuser) = "Applies to HID prox 125kHz cards and HID iCLASS 13.56MHz cards."
        tt.ToolText(optPClock) = "Applies to HID prox 125kHz cards and HID iCLASS 13.56MHz cards."
        tt.ToolText(chkNoLowBatUnlk) = "Lock will not unlock if the battery is low."
        If IsDortaTroSystem Then
            lblManuf.Caption = "Lock Type:"
            tt.ToolText(txtManuf) = "Enter 'Keypad' to properly display the features of the Keypad-style lock."
        Else
            lblManuf.Caption = "Manufacturer:"
            tt.ToolText(txtManuf) = "Provided this lock is a retrofit product, this field should remain blank." & vbNewLine & _
                                    "Certain manufacturers have features which can be displayed upon entry of the correct information."
        End If

        ' Clears only the local reference; the _tooltip field still holds the tooltip object.
        tt = Nothing

        MakeGroupControls()
        EnableMyFrame(Me, fraGroupRestrict, False, False)

        chkFCUser.Visible = MetroLocksExist

        RefreshLstUserEdit(True)
    End Sub

    ''' <summary>
    ''' Both state fields are set to 1. With 1, RefreshLockTab shows chkTempLock unchecked when
    ''' LockType bit 1 is set, and shows cmdLanTimes on the networked branch.
    ''' </summary>
    Private Sub ResetLockEditor()
        PresetLockEditorControls()

        SetMyLockTypeByte(DefaultLocktype)

        _stateNet = 1
        _stateTemp = 1

        InitMyLockObjects()
    End Sub

    ''' <summary>
    ''' Lays out only the access tab (index 2). The left edge of tvLeft, lX, is used as every margin
    ''' and gap, and the three tree views share the width equally. With a tab width of 900, padding
    ''' 6, lX 8 and a button width of 80: (900-6-(8+8+88+8))/3 = 260.67, which CInt rounds to 261.
    ''' tvAccess then sits at 900-261-8 = 631 and tvNoAccess at 277, with the buttons at 277+261+4 =
    ''' 542.
    ''' </summary>
    Private Sub SizeControls()
        Dim lX As Integer = tvLeft.Location.X
        Dim lTvSp As Integer = lX
        Dim lBtnwid As Integer = lX + cmdAdd.Size.Width
        Dim lBtnSp As Integer = lX

        If SSTab1.Tab = 2 Then
            'SSTab1
            Dim lTvHt As Integer = SSTab1.Size.Height - SSTab1.ItemSize.Height - SSTab1.Padding.Y - fraARbottom.Size.Height - (2 * lX) - tvLeft.Location.Y
            Dim lTvWid As Integer = CInt((SSTab1.Size.Width - SSTab1.Padding.X - (lX + lTvSp + lBtnwid + lBtnSp)) / 3)

            Dim s As Size = New Size(lTvWid, lTvHt)
            tvNoAccess.Size = s
            tvAccess.Size = s
            ' tvLeft is shortened so it ends lX above lblAccessDescr.
            tvLeft.Size = New Size(s.Width, lblAccessDescr.Location.Y - tvLeft.Location.Y - lX)

            Dim lTvY As Integer = tvLeft.Location.Y
            tvLeft.Location = New Point(lX, lTvY)
            tvNoAccess.Location = New Point(lX + lTvWid + lTvSp, lTvY)
            tvAccess.Location = New Point(SSTab1.Size.Width - lTvWid - lBtnSp, lTvY)

            lblAccessDescr.Location = New Point(tvLeft.Location.X, lblAccessDescr.Location.Y)
            lblAccessDescr.Size = New Size(s.Width, lblAccessDescr.Size.Height)
            lblLeft.Location = New Point(tvLeft.Location.X, lblLeft.Location.Y)
            lblNoAccess.Location = New Point(tvNoAccess.Location.X, lblNoAccess.Location.Y)
            lblAccess.Location = New Point(tvAccess.Location.X, lblAccess.Location.Y)

            'Buttons:
            Dim lBtnX As Integer = tvNoAccess.Location.X + lTvWid + CInt(lTvSp / 2)
            cmdAdd.Location = New Point(lBtnX, cmdAdd.Location.Y)
            cmdRemove.Location = New Point(lBtnX, cmdRemove.Location.Y)
            cmdAddAll.Location = New Point(lBtnX, cmdAddAll.Location.Y)
            cmdRemoveAll.Location = New Point(lBtnX, cmdRemoveAll.Location.Y)
            Shape1.Size = tvNoAccess.Size
            Shape2.Size = tvAccess.Size
            Shape1.Location = tvNoAccess.Location
            Shape2.Location = tvAccess.Location
        End If
    End Sub

    Private Sub Form_Resize() Handles Me.Resize
        'warning the narmal resize event for this form fires before
        'everything is loaded. As a result On Error Resume Next is necessary
        'that section of the error handler

        On Error Resume Next
        ' Layout is skipped while the form is minimized.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Return

        SizeControls()
    End Sub

    Public Sub cmdAddLock_Click() Handles cmdAddLock.Click
        SetupAddLock()
    End Sub

    Private Sub cmdAddVTC_Click() Handles cmdAddVTC.Click
        ' DefaultLocktype stays 16 after this runs, so later cmdAddLock clicks and ResetLockEditor
        ' also use 16.
        DefaultLocktype = 16
        SetupAddLock()
    End Sub

    ''' <summary>
    ''' Order matters: the type byte and the hardware state are set before RefreshLockTab reads
    ''' LockType and the state fields, and _isAddingLock tells DoSaveLockSetup to treat this as an
    ''' add.
    ''' </summary>
    Private Sub SetupAddLock()
        _isAddingLock = True
        EnableLockFields(False, False)
        PresetLockEditorControls()

        SetMyLockTypeByte(DefaultLocktype)
        lstLocks.Clear()

        InitHardwareStateVariables(LockType)
        InitMyLockObjects()
        RefreshLockTab()

        DoSaveLockSetup()

        txtLockName.SetFocus()
    End Sub

    Public Sub cmdEditLock_Click() Handles cmdEditLock.Click
        _isAddingLock = False

        ' Editing requires a loaded lock, shown by a non-empty lock name; the same DoSaveLockSetup
        ' then runs with _isAddingLock False.
        If txtLockName.Text = "" Then
            FormHelper.ModalMsgInfo("Please select a lock to edit.")
            Exit Sub
        End If

        DoSaveLockSetup()
    End Sub

    Private Sub RefreshUserTab()
        chkSuper.Visible = Not IsDortaTroSystem
        cmdMsgUser.Visible = IsDortaTroSystem
        lblUserMsgTotal.Visible = IsDortaTroSystem
        optBCuser.Visible = IsDortaTroSystem
        optCACUser.Visible = IsDortaTroSystem
        txtSuperLabel.Visible = IsDortaTroSystem
        txtSuper.Visible = IsDortaTroSystem
    End Sub

    Public Sub RefreshLockTab()
        Try
            Dim bIsSoLock As Boolean
            Dim isNarcToggle As Boolean = IsNarc(txtLockSN.Text)

            If IsDortaTroSystem Then
                cmdAddLock.Caption = "Add Dashboard Lock"
                cmdAddLock.Height = 700
                cmdAddVTC.Top = cmdAddLock.Top + cmdAddLock.Height + 165
                fraCmd.Top = cmdAddVTC.Top + cmdAddVTC.Height + 165
                cmdTemp.Visible = False
                chkTempLock.Visible = False
                chkTempLock.Checked = False
            Else
                cmdAddLock.Caption = "Add Lock"
                cmdAddLock.Height = 375
                fraCmd.Top = cmdAddLock.Top + cmdAddLock.Height + 165

                ' Temp controls are hidden unless LockType bit 1 is set and _stateTemp is nonzero;
                ' a value of 2 checks the box.
                If (LockType And 1) = 0 OrElse _stateTemp = 0 Then
                    cmdTemp.Visible = False
                    chkTempLock.Visible = False
                    chkTempLock.Checked = False
                Else
                    chkTempLock.Visible = True
                    If _stateTemp = 2 Then _
                        chkTempLock.Checked = True Else _
                        chkTempLock.Checked = False
                End If
            End If

            ' Bit 4 selects the SO-lock layout held in bIsSoLock, which drives the visibility
            ' block at the end.
            If (LockType And 4) Then
                bIsSoLock = True
                cmdLatchConfig.Text = "Lock and Slave Configuration"
                cmdLanTimes.Visible = Not IsAccessDb

                fraTimeSpecific.Visible = False
                cmdAlertSetup.Visible = False
                optMSlock.Visible = True
            Else
                bIsSoLock = False

                If isNarcToggle Then
                    cmdLatchConfig.Visible = False
                    cmdBadCred.Visible = False
                Else
                    cmdBadCred.Visible = True
                    cmdLatchConfig.Visible = True
                    cmdLatchConfig.Text = "Latch Configuration"
                End If

                ' And binds tighter than OrElse, so this reads IsAccessDb OrElse (LockType And
                ' 32), and any nonzero result is True.
                If IsAccessDb OrElse LockType And 32 Then
                    cmdAlertSetup.Visible = False
                    cmdLanTimes.Visible = False
                Else
                    cmdAlertSetup.Visible = True
                    If _stateNet = 0 Then
                        cmdLanTimes.Visible = False
                    Else
                        cmdLanTimes.Visible = True
                    End If
                End If

                ' With And binding first, power-save controls hide when bit 8 or bit 32 is set, or
                ' for narc locks, because True converts to -1. LockType 8 hides them; LockType 1
                ' on a non-narc lock shows them.
                If LockType And 8 Or _
                   (LockType And 32 Or isNarcToggle) Then lblPwrSave.Visible = False : cmbPwrSave.Visible = False _
                Else lblPwrSave.Visible = True : cmbPwrSave.Visible = True

                If LockType And 32 OrElse isNarcToggle Then
                    optMSlock.Visible = False
                Else
                    optMSlock.Visible = True
                End If
            End If

            ' Both frames are reset on every call, so only the branch below decides them; bit 2
            ' wins over the product's alarm warning.
            fraTimeSpecific.Visible = False
            fraNugentOrSRVSpecific.Visible = False

            If LockType And 2 Then
                fraTimeSpecific.Visible = True
            ElseIf _product IsNot Nothing AndAlso _product.HasAlarmWarning Then
                fraNugentOrSRVSpecific.Visible = True
            End If

            fraLockVolt.Visible = Not bIsSoLock 'show battery voltage for all except web

            cmdDoorSwitch.Visible = Not bIsSoLock 'show door switch status for all except web

            fraNoLowPwr.Visible = Not bIsSoLock AndAlso Not isNarcToggle
            fraCombo.Visible = Not bIsSoLock
            fraSnapCmb.Visible = bIsSoLock
            fraSOAlarmShake.Visible = bIsSoLock
            lblLockMsgTotal.Visible = bIsSoLock
            cmdMsgLock.Visible = bIsSoLock
            optBClock.Visible = bIsSoLock
            chkCACLock.Visible = bIsSoLock
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only tabs 0 and 1 have view refreshes here; the other tabs are refreshed through
    ''' RefreshCurrentTab.
    ''' </summary>
    Private Sub RefreshViews()

        Select Case SSTab1.Tab
            Case 0
                RefreshUserTab()
            Case 1
                RefreshLockTab()
        End Select
    End Sub

#End Region

End Class
