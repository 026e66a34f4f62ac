' Shows and edits locks, users, access rights and groups on one tabbed form. Clicking an entry in
' lstLocks or lstUserEdit reads one database row and copies its fields into the editor controls,
' and a double-click goes on to the matching edit command. The credential-type option buttons
' reshape the PIN field for the chosen credential. EnableUserEdit moves the form between browsing
' and editing by setting bfrmLUAddEdit, the user-tab buttons and the credential reader timer
' together. SSTab1_Click keeps the form on a tab while bfrmLUAddEdit is set, and otherwise
' refreshes the tab being shown. On the access tab, _codeClicked stops the sort-option handlers
' from acting when code sets those options.
Imports DorteTia.VB6Library
Imports IxlaLix.Helper
Imports ZenteBex.LockView.Helpers.FormHelper
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil

Partial Friend Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Loads the lock whose name is selected in lstLocks into the lock editor. Text shorter than 4
    ''' characters exits before any state changes. _inInLstLocks stays true while the load runs, so
    ''' lstLocks_DblClick ignores a double-click that arrives mid-load; it is cleared on success and
    ''' in the Catch.
    ''' </summary>
    Private Sub DoLockSelect()
        Try
            If lstLocks.Text.Length < 4 Then Exit Sub
            _inInLstLocks = True

            Dim sql As String
            Dim lsn As String = GetLsnFromName(lstLocks.Text)
            ' _product is set from the serial before the query runs, so it changes even when no
            ' Locks row is found.
            _product = ProductHelper.GetByLsn(lsn)
            ' Single quotes are doubled so that a serial containing a quote stays inside the SQL
            ' string literal.
            sql = String.Format("SELECT * FROM Locks WHERE LockSN = '{0}'", Replace(lsn, "'", "''"))

            Using rs = db.ExecuteQuery(sql)
                If Not rs.EOF Then
                    With rs

                        ' Runs only when a row exists, before any field is copied, so controls not
                        ' set below keep their preset values.
                        PresetLockEditorControls()

                        ' System identifiers:
                        txtLockSN.Text = lsn
                        ' The LockType bit tests below read the hardware state that this call
                        ' sets, so it must come before them.
                        SetHardwareStateVariables(lsn) ' LockType, MetroLock, MiniMx globals
                        txtLockName.Text = .Fields("LockName").Value
                        txtLockLocation.Text = .Fields("LockLocation").Value
                        ' Reader flags are tested in a fixed order: PRX, then MAG, then BAR. A row
                        ' with none of them set selects the pushbutton option. For example, a row
                        ' with both PRX and MAG true shows as optPClock.
                        If .Fields("Reader_PRX").Value Then
                            optPClock.Value = True
                        ElseIf .Fields("Reader_MAG").Value Then
                            optMSlock.Value = True
                        ElseIf .Fields("Reader_BAR").Value Then
                            optBClock.Value = True
                        Else
                            optPBlock.Value = True
                        End If

                        ' Security:
                        If .Fields("Reader_XBA").Value Then
                            ' Reader_XBA is tested apart from the reader chain above, so the CAC
                            ' box can be checked along with any of the four reader options.
                            chkCACLock.Checked = True
                        Else
                            chkCACLock.Checked = False
                        End If

                        LatchIs = _lvu.GetLatchFuncParams(lsn)

                        ' LatchToBe starts from LatchIs.clone, so the pending and stored latch
                        ' parameters begin equal.
                        LatchToBe = LatchIs.clone
                        FillFromJCO(.Fields("JCObject").Value)
                        ' Bit 4 of LockType picks which controls are filled. When it is set:
                        ' volume, tilt, drawer alarm and message count. When it is clear: voltage
                        ' options and beep volume. LockType 5 (4+1) takes the first branch;
                        ' LockType 32 takes the second.
                        If (LockType And 4) <> 0 Then
                            ' Val turns the stored value into a number used directly as a list
                            ' index, so a stored 2 selects the third entry.
                            cmbVolume.ListIndex = Val(.Fields("AudioVolume").Value)
                            cmbTilt.ListIndex = Val(.Fields("TiltSensitivity").Value)
                            If .Fields("DrawerAlarm").Value = True Then
                                chkDrawerAlarm.Checked = True
                            Else
                                chkDrawerAlarm.Checked = False
                            End If
                            Call UpdateLockMsgQty(lsn)
                        Else
                            ' Voltage follows a fixed precedence. IsNarc forces 12 V whatever the
                            ' Voltage column holds. A stored "6" gives 6 V only when bit 32 of
                            ' LockType is clear. "12" gives 12 V. Anything else falls to 9 V. For
                            ' example, Voltage "6" with LockType 36 gives 36 And 32 = 32, so 9 V
                            ' is selected.
                            If IsNarc(lsn) Then
                                opt6V.Value = False
                                opt9V.Value = False
                                opt12V.Value = True
                            ElseIf .Fields("Voltage").Value = "6" AndAlso (LockType And 32) = 0 Then
                                opt6V.Value = True
                                opt9V.Value = False
                                opt12V.Value = False
                            ElseIf .Fields("Voltage").Value = "12" Then
                                opt6V.Value = False
                                opt9V.Value = False
                                opt12V.Value = True
                            Else
                                opt6V.Value = False
                                opt9V.Value = True
                                opt12V.Value = False
                            End If
                            cmbBeepVolume.ListIndex = Val(.Fields("AudioVolume").Value)
                        End If
                        ' The FRC field is emptied and hidden on every lock selection.
                        txtLockFRC.Text = ""
                        txtLockFRC.Visible = False
                        lblLockFRC.Visible = False
                    End With
                    If Utility.LockIsCurrent(lsn) Then
                        lblSyncYN.Text = "Yes"
                    Else
                        lblSyncYN.Text = "No"
                    End If
                Else
                    ' A missing row is logged through the Catch, and the editor controls keep
                    ' whatever the previous selection put in them.
                    Throw New Exception("No data in Locks table for LockName/LockSN: " & lstLocks.Text & "/" & lsn)
                End If
            End Using
            _inInLstLocks = False
        Catch ex As Exception
            LogThisIDE(ex)
            _inInLstLocks = False
        End Try
    End Sub
    ''' <summary>
    ''' Every click reloads the lock, even when the same entry is clicked again.
    ''' </summary>
    Private Sub lstLocks_Click() Handles lstLocks.Click

        DoLockSelect()

    End Sub

    Private Sub lstLocks_DblClick() Handles lstLocks.DblClick

        ' Opens the lock for editing only when a name is shown and DoLockSelect is not in the
        ' middle of a load.
        If Not lstLocks.Text = "" And Not _inInLstLocks Then

            cmdEditLock_Click()

        End If

    End Sub
    ''' <summary>
    ''' Counts LockUserReminders rows for _currentUserId, so _currentUserId and txtUserName must be
    ''' set first, as lstUserEdit_Click does. A count of 0 reads "has no messages", 1 uses the
    ''' singular, and 3 gives "has 3 messages".
    ''' </summary>
    Private Sub UpdateUserMsgQty()

        ' Label it right
        Dim lblCount As Short = Utility.GetSqlScalar("SELECT Count(*) FROM LockUserReminders WHERE UserID = " & _currentUserId)
        If lblCount = 0 Then
            lblUserMsgTotal.Caption = txtUserName.Text & " has no messages"
        ElseIf lblCount = 1 Then
            lblUserMsgTotal.Caption = txtUserName.Text & " has 1 message"
        Else
            lblUserMsgTotal.Caption = txtUserName.Text & " has " & lblCount & " messages"
        End If

    End Sub
    Private Sub lstUserEdit_Click() Handles lstUserEdit.Click

        Try

            ' With more than one user selected, add, edit and search are disabled because they act
            ' on a single user.
            If lstUserEdit.SelCount > 1 Then
                cmdAddUser.Enabled = False
                cmdEditUser.Enabled = False
                cmdSearch.Enabled = False
            Else
                cmdAddUser.Enabled = True
                cmdEditUser.Enabled = True
                cmdSearch.Enabled = True
            End If

            ' Pending IDs are cleared before the query, so a name that returns no row leaves them
            ' empty.
            ClearPendingIDs()

            ' UserDef is joined to UserGroup on UserID. A user without a UserGroup row returns no
            ' rows, and only the first row is read when there are several.
            Dim sql As String = String.Format("Select UD.*, UG.GroupID FROM UserDef As UD, UserGroup As UG WHERE UG.UserID = UD.UserID And UD.Username = '{0}'", Replace(lstUserEdit.Text, "'", "''"))
            Using rs = db.ExecuteQuery(sql)
                With rs
                    If Not .EOF Then
                        ' _currentUserId is set before UpdateUserMsgQty runs, because that method
                        ' queries by it.
                        _currentUserId = .Fields("UserID").Value
                        InitPendingIDs(.Fields("GroupID").Value, .Fields("DTRID").Value)
                        txtUserName.Text = .Fields("UserName").Value
                        UpdateUserMsgQty()
                        If IsNull6(.Fields("Fullname").Value) Then
                            txtFullName.Text = ""
                        Else
                            txtFullName.Text = .Fields("Fullname").Value
                        End If
                        If IsNull6(.Fields("Company").Value) Then
                            txtCompany.Text = ""
                        Else
                            txtCompany.Text = .Fields("Company").Value
                        End If
                        ' All five credential options are cleared first, so an unrecognised
                        ' PINType leaves none selected.
                        optPBuser.Checked = False
                        optMSuser.Checked = False
                        optPCuser.Checked = False
                        optBCuser.Checked = False
                        optCACUser.Checked = False
                        ' PINType codes map as follows: EA to pushbutton, AB to magstripe, AC and
                        ' FD to proxcard, FC to proxcard with chkFCUser checked, EB to bar code,
                        ' and BA to CAC.
                        Select Case .Fields("PINType").Value.ToString()
                            Case "EA"
                                optPBuser.Checked = True
                            Case "AB"
                                optMSuser.Value = True
                            Case "AC", "FD"
                                optPCuser.Value = True
                            Case "FC"
                                optPCuser.Value = True
                                chkFCUser.Checked = True
                            Case "EB"
                                optBCuser.Value = True
                            Case "BA"
                                optCACUser.Value = True
                        End Select
                        ' The stored PIN is kept in Tag while Text shows a mask. txtPIN_KeyPress
                        ' empties Tag on the first accepted key.
                        txtPIN.Tag = .Fields("PIN").Value.ToString()
                        txtPIN.Text = "XXXXXXXXXX"
                        ' One system type shows the raw SuperLevel in a text box. Otherwise the
                        ' checkbox is checked only when the value exceeds 1: 2 checks it, 1 leaves
                        ' it clear.
                        If IsDortaTroSystem Then
                            txtSuper.Text = .Fields("SuperLevel").Value
                        Else
                            chkSuper.Checked = (Val(.Fields("SuperLevel").Value) > 1)
                        End If
                        chkUserPassage.Checked = (.Fields("PassageMode").Value = True)
                        ' DualPIN is masked the same way, but only when PINbased is true.
                        If .Fields("PINbased").Value = True Then
                            chkDual.Checked = True
                            txtDual.Tag = .Fields("DualPIN").Value
                            txtDual.Text = "XXXXXXXXXX"
                        Else
                            chkDual.Checked = False
                        End If
                        ' Physical Access section:
                        DayTime_Refresh() ' fills chkAllDay()

                    End If
                End With
            End Using

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    Private Sub lstUserEdit_DblClick() Handles lstUserEdit.DblClick

        ' Opens the selected user for editing only when a name is shown.
        If Not lstUserEdit.Text = "" Then

            cmdEditUser_Click()

        End If

    End Sub

    ''' <summary>
    ''' Each of the five credential options routes its click to DoOptXxUserClick.
    ''' </summary>
    Private Sub optCACUser_Click() Handles optCACUser.Click
        DoOptXxUserClick()
    End Sub

    Private Sub optMSuser_Click() Handles optMSuser.Click
        DoOptXxUserClick()
    End Sub

    Private Sub optBCuser_Click() Handles optBCuser.Click
        DoOptXxUserClick()
    End Sub

    Private Sub optPBuser_Click() Handles optPBuser.Click
        DoOptXxUserClick()
    End Sub

    Private Sub optPCuser_Click() Handles optPCuser.Click
        DoOptXxUserClick()
    End Sub
    ''' <summary>
    ''' First hides and resets every control tied to a credential type, including chkDual, then
    ''' shows those for the checked option. MaxLength is 14 for pushbutton and 16 for proxcard, bar
    ''' code and magstripe. CAC leaves MaxLength as it was.
    ''' </summary>
    Private Sub DoOptXxUserClick()

        chkFCUser.Visible = False
        chkFCUser.Checked = False
        chkDual.Checked = False
        lblReType.Visible = False
        txtPINRetype.Visible = False
        cmdGenerate.Visible = False
        cmdProxEntry.Visible = False

        If optPBuser.Checked Then
            txtPIN.MaxLength = 14
            lblCredDescription.Text = "Pushbutton PIN:"
            lblReType.Visible = True
            txtPINRetype.Visible = True
            cmdGenerate.Visible = True
        ElseIf optPCuser.Checked Then
            txtPIN.MaxLength = 16
            lblCredDescription.Text = "Proxcard Code:"
            cmdProxEntry.Visible = True
            ' The FC checkbox appears only when MetroLocksExist is true.
            chkFCUser.Visible = MetroLocksExist
        ElseIf optBCuser.Checked Then
            txtPIN.MaxLength = 16
            lblCredDescription.Text = "Bar Code:"
        ElseIf optMSuser.Checked Then
            txtPIN.MaxLength = 16
            lblCredDescription.Text = "Magstripe Code:"
        ElseIf optCACUser.Checked Then
            lblCredDescription.Text = "CAC:"
        End If

        ' ClearTxtPin is passed the field's current Enabled state.
        ClearTxtPin(txtPIN.Enabled)

    End Sub
    ''' <summary>
    ''' Setting KeyAscii to 0 discards the key. CAC rejects all typing and shows a message, bar code
    ''' accepts what AscIsBarCode allows, and every other type accepts digits only.
    ''' </summary>
    Private Sub txtPIN_KeyPress(ByRef KeyAscii As Short) Handles txtPIN.KeyPress

        If optCACUser.Value Then
            ' No enter allowed for CAC card creds
            KeyAscii = 0
            ModalMsgInfo("The only way to add a CAC card is through the TCMax system." & vbNewLine & _
                                "The CAC card is required to be in the card reader upon running" & vbNewLine & _
                                "Windows on the TCMax computer. Please press ALT-C on the TCMax" & vbNewLine & _
                                "computer’s keypad and the field value will be automatically" & vbNewLine & _
                                "populated with the card data.")
        ElseIf optBCuser.Value Then
            If Not AscIsBarCode(KeyAscii) Then
                KeyAscii = 0
            End If
        Else
            If Not AscIsNumeric(KeyAscii) Then
                KeyAscii = 0
            End If
        End If
        ' Any accepted key empties Tag, so the stored PIN loaded by lstUserEdit_Click is no longer
        ' held in the field.
        If Not KeyAscii = 0 Then
            txtPIN.Tag = ""
        End If

    End Sub

    ''' <summary>
    ''' Checks all seven day boxes (indexes 0 to 6) and disables the restriction frame, but the
    ''' frame is disabled only while editing.
    ''' </summary>
    Private Sub optNoRes_Click() Handles optNoRes.Click
        Dim i As Short
        For i = 0 To 6
            chkAllDay(i).Checked = True
        Next i
        If bfrmLUAddEdit Then EnableMyFrame(Me, fraGroupRestrict, False, False)
    End Sub

    Private Sub optRes_Click() Handles optRes.Click
        If bfrmLUAddEdit Then EnableMyFrame(Me, fraGroupRestrict, True, False)
    End Sub
    Private Sub optLocksLeft_Click() Handles optLocksLeft.Click

        ' The lock-sorted view shows plain lists without checkboxes.
        _selAccess.LVmode = mstvMode.Normal 'no checkboxes
        _selNoAccess.LVmode = mstvMode.Normal

        ' _codeClicked is true while SSTab1_Click sets this option in code. The registry write and
        ' refill are then skipped, because that path calls InitAccessTab itself.
        If Not _codeClicked Then 'this caused the Off button event for the LocksLeft
            ' The Value test keeps the handler from acting when the option is being switched off.
            If optLocksLeft.Value Then
                SetRegistry("Sort By", "Lock")
                FillTvLeft("")
            End If
        End If

    End Sub

    Private Sub optUsersLeft_Click() Handles optUsersLeft.Click

        ' The user-sorted view uses checkbox modes on both lists; otherwise it mirrors
        ' optLocksLeft_Click.
        _selAccess.LVmode = mstvMode.LocksInAccess 'include checkboxes
        _selNoAccess.LVmode = mstvMode.LocksInNoAccess  'include checkboxes

        If Not _codeClicked Then 'this caused the Off button event for the LocksLeft
            If optUsersLeft.Value Then
                SetRegistry("Sort By", "User")
                FillTvLeft("")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Order matters here. When disabling, txtUserName is disabled before EnableUserTabClickEvents
    ''' runs, because that method enables cmdMsgUser only when txtUserName is not enabled.
    ''' </summary>
    Private Sub EnableUserEdit(ByVal enable As Boolean)

        EnableUserTabClickEvents(Not enable)

        bfrmLUAddEdit = enable

        If enable Then

            ' NEW 8/18/05 to give users a freq-used feature (pull in handheld or proxcard)
            EnableCredentialReader()

            ' 3) Enable cancel, msg
            ' 4) enable some fields
            ' 5) cmdGenerate enabling done by hand in sub DoOptXxUserClick
            EnableUserControls(True)
        Else

            ' 5) disable some fields
            EnableUserControls(False)
            txtUserName.Enabled = False
            txtUserName.Locked = False

            DisableCredentialReader()

            ' 7) Enable all the below:
            EnableUserTabClickEvents()

        End If

        ' Lets pending UI messages process so the changed control states are drawn.
        DoEvents6()

    End Sub
    ''' <summary>
    ''' Works only for a connected lock when no exclusive serial is held yet, and only if that lock
    ''' has a reader flag set. It then starts tmrGetExclusive and polls up to 40 times at 100 ms
    ''' (about 4 seconds), pumping events so the timer can run. The loop ends early once
    ''' ExclusiveLsn is filled.
    ''' </summary>
    Public Sub EnableCredentialReader()

        ' when adding or editing a user, then lighting up the proximity sensor
        ' puts a pretty blue dot of loveliness on the form (to match the TCMax)
        ' ... plus it looks right for modem buddy to see that it is worth talking
        ' to in regards to credential reading
        Dim lsn As String = GetConnectedSnFirst()

        If Not (lsn = "") Then
            If ExclusiveLsn = "" Then

                ' Do lock type test for proximity capability
                Dim sql As String = String.Format("SELECT COUNT(*) FROM Locks WHERE LockSN = '{0}' AND (READER_PRX = 1 OR READER_MAG = 1 OR READER_BAR = 1 OR READER_XBA = 1)", _
                    Replace(lsn, "'", "''"))

                'valid locktypes exist if total is greater than zero
                If Utility.GetSqlScalar(sql) > 0 Then
                    InitPBar(40, "Activating credential reader...")
                    tmrGetExclusive.Enabled = True
                    Dim k As Short = 0
                    ' Each pass advances the 40-step progress bar by one, so a full wait fills it
                    ' exactly.
                    While ExclusiveLsn = "" And k < 40
                        DoEvents6()
                        Threading.Thread.Sleep(100)
                        k = k + 1
                        SetPBar(k)
                    End While 'ExclusiveLsn = "" And k < 40
                    ClosePBar()

                End If

            End If 'ExclusiveLsn = ""

        Else
            ' no lock available but we still want to try and
            ' simplify the add user process.
            tmrGetExclusive.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Stops the capture timer, then sends the shown mode request to the exclusive lock, but only
    ''' if one is held.
    ''' </summary>
    Public Sub DisableCredentialReader()

        ' stop trying to capture any credential card key codes
        tmrGetExclusive.Enabled = False
        If Not ExclusiveLsn = "" Then
            SendModeRequest("M0", ExclusiveLsn, 2, False)
        End If

    End Sub

    Private Sub EnableUserControls(ByVal enable As Boolean)

        ' leaving primary button (refresh) active in the event that
        ' user changes his/her mind about editing the current lock
        cmdRefresh.Enabled = Not enable
        cmdGenerate.Enabled = enable
        cmdProxEntry.Enabled = enable
        ' Messages:
        cmdUserEditOK.Enabled = enable
        cmdUserEditCancel.Enabled = enable
        ' Access:
        cmdDayTime.Enabled = enable
        ' Identifiers:
        txtSuper.Enabled = enable
        txtSuperLabel.Enabled = enable

        ' The access-type frame follows the same enable flag as the other user fields.
        EnableMyFrame(Me, fraAccessTypeUser, enable, False)

        ' Name section:
        txtFullName.Enabled = enable
        txtCompany.Enabled = enable
        txtPIN.Enabled = enable
        txtDual.Enabled = enable
        txtDualRetype.Enabled = enable
        txtPINRetype.Enabled = enable
        chkSuper.Enabled = enable
        chkUserPassage.Enabled = enable
        chkDual.Enabled = enable

    End Sub


    ''' <summary>
    ''' Defaults to enabling. cmdMsgUser stays disabled while txtUserName is enabled, whatever value
    ''' is passed.
    ''' </summary>
    Private Sub EnableUserTabClickEvents(Optional ByVal enable As Boolean = True)
        ' Disable/Enable event triggers for users tab selections

        lstUserEdit.Enabled = enable
        cmdReportNewUsers.Enabled = enable
        cmdAddUser.Enabled = enable
        cmdEditUser.Enabled = enable
        cmdDelUser.Enabled = enable
        cmdSearch.Enabled = enable
        cmdRecycleBinUser.Enabled = enable
        If txtUserName.Enabled Then
            ' Enable msg only if we are not editing a user
            cmdMsgUser.Enabled = False
        Else
            cmdMsgUser.Enabled = enable
        End If

    End Sub
    Private Sub SSTab1_Click(ByRef PreviousTab As Short) Handles SSTab1.Click

        ' (cancel edit and show requested tab?  or stay on this tab?)

        If _codedSwitchBack Or Not Me.Visible Then

            ' The switchback logic below is purged if the cancel click event does this.
            _codedSwitchBack = False

            Exit Sub

        End If

        ' While bfrmLUAddEdit is set, leaving tab 0, 1 or 3 forces the tab back with a message;
        ' tab 2 is never held. Leaving tab 1 when not editing locks its fields.
        Select Case PreviousTab

            Case 0
                If bfrmLUAddEdit Then

                    ' Users Tab, I want code to evaluate to introduce _codedSwitchBack = True so this "matched pair" can return to Cancel
                    _codedSwitchBack = True
                    SSTab1.Tab = 0
                    ModalMsgInfo("Please Save or Cancel editing of this user.")

                    Exit Sub

                End If

            Case 1
                If bfrmLUAddEdit Then

                    _codedSwitchBack = True
                    SSTab1.Tab = 1
                    ModalMsgInfo("Please Save or Cancel editing of this lock.")

                    Exit Sub

                Else
                    ' No changes are happening here...
                    EnableLockFields(False, False)
                End If

            Case 3
                If bfrmLUAddEdit Then

                    _codedSwitchBack = True
                    SSTab1.Tab = 3
                    ModalMsgInfo("Please Save Or Cancel editing Of this group.")

                    Exit Sub

                End If

        End Select

        ' Okay, Proceed to change tabs

        Try

            ' The tab is hidden and a wait cursor shown during the refresh. Finally restores both
            ' and enables cmdRefresh even after an exception.
            SSTab1.Visible = False
            cmdReport.Visible = False
            Me.Cursor = Cursors.WaitCursor

            SizeControls()

            Select Case SSTab1.Tab

                Case 0 'user edit
                    RefreshLstUserEdit(False)
                Case 1 ' Lock
                    ' The lock list is refreshed with the connected lock's name, so that lock is
                    ' preselected.
                    RefreshLstLocks(GetLockName(GetConnectedSnFirst(), False))
                Case 2 'access
                    cmdReport.Visible = True
                    ClearTreeView(tvLeft) ' TreeView and new arTree
                    Dim sortfield As String
                    ' Add L for a lock name here to do a search.
                    Dim targetname As String = GetLockName(GetConnectedSnFirst(), True) ' Not just the current lock
                    ' With a connected lock, the search target becomes its name prefixed with L
                    ' and the sort is by lock; for example, "Front" becomes "LFront". Without one,
                    ' the target stays empty and the sort comes from the registry, defaulting to
                    ' User.
                    If targetname <> "" Then
                        targetname = "L" + targetname
                        sortfield = "Lock" 'if a lock is selected...then sort by Lock
                    Else
                        sortfield = GetRegistryNoExists("Sort By", "User") ' sort by registry value or user if not exist
                    End If
                    ' _codeClicked wraps the option assignment so the option handlers do not write
                    ' the registry or refill the tree; InitAccessTab does the fill once.
                    _codeClicked = True
                    If sortfield = "User" Then
                        optUsersLeft.Value = True
                    Else
                        optLocksLeft.Value = True
                    End If
                    _codeClicked = False

                    InitAccessTab(targetname)

                Case 3
                    GroupsRefresh()

            End Select

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            SSTab1.Visible = True
            Me.Cursor = Cursors.Default
            cmdRefresh.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Empties both access trees and their selection lists without refilling them.
    ''' </summary>
    Private Sub ClearArTrees()

        ClearTreeView(tvAccess)
        ClearTreeView(tvNoAccess)
        _selAccess.Clear(False)
        _selNoAccess.Clear(False)

    End Sub
    ''' <summary>
    ''' Shows the number of undeleted users and of all locks, brings both shapes to the front, then
    ''' fills tvLeft.
    ''' </summary>
    Private Sub InitAccessTab(Optional ByVal name As String = "")

        Dim sql = "Select COUNT(Deleted) FROM UserDef WHERE Deleted = 0"
        lblTotalUsers.Text = Utility.GetSqlScalar(sql)
        sql = "Select COUNT(LockSN) FROM Locks"
        lblTotalLocks.Text = Utility.GetSqlScalar(sql)

        Shape1.ZOrder(0)
        Shape2.ZOrder(0)

        FillTvLeft(name)

    End Sub

    ''' <summary>
    ''' The access captions hold a $Xx placeholder, and the three access labels are emptied here.
    ''' With a name given, that node is selected and its access shown; with no name, the right-hand
    ''' trees are cleared.
    ''' </summary>
    Private Sub FillTvLeft(Optional ByVal name As String = "")

        If optLocksLeft.Value Then
            lblLeft.Caption = "Lock Name:"
            _txtAccess = "Users/Groups with access to $Xx:"
            _txtNoAccess = "Users/Groups with NO access to $Xx:"

            FillTvLeftWithLocks(tvLeft)

        Else
            lblLeft.Caption = "User/Group Name:"
            _txtAccess = "Locks to which $Xx has access:"
            _txtNoAccess = "Locks to which $Xx DOES NOT have access:"

            FillTvLeftWithUsers(tvLeft)

        End If

        lblNoAccess.Caption = ""
        lblAccess.Caption = ""
        lblAccessDescr.Caption = ""

        If name <> "" Then
            'gets access rights for selected lock,user or group.
            DoSelectInTvLeft(tvLeft, name)
            ShowAccessToSelectedNode()
        Else
            ClearArTrees()
        End If

    End Sub

End Class
