' Handles the wizard form's access-assignment trees, day and time restriction controls,
' temperature unit switch and key filtering for its text boxes, and loads one lock's working
' collections from the database. In the shown code, every move of nodes between the access and
' no-access trees goes through AddAccess or RemoveAccess. Those two bracket the move with
' PrepAddRemoveAccess, which disables the controls and saves the tree appearance before the move,
' then refreshes, restores, re-enables and updates the connected lock after it. The restriction
' area has three modes picked by optRes, optNoRes and optGroup: InitFraPRIRALIX sets the mode from
' jcIs and sGroupNameIs, and ValidatePRIRALIX reports the first invalid entry.
' InitializeLockObjects fills the Is/Was collection pairs that chkDualLatch_Click and
' InitFraPRIRALIX read.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports VB = Microsoft.VisualBasic

Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate

Partial Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    'Group Commands
    '--db format Gee... interesting our current member company happen to be using DB style jc style tags ;-)

#Disable Warning CA1711 ' Identifiers should not have incorrect suffix
#Enable Warning CA1711 ' Identifiers should not have incorrect suffix

#Disable Warning CA1711 ' Identifiers should not have incorrect suffix
#Enable Warning CA1711 ' Identifiers should not have incorrect suffix

#Disable Warning CA1711 ' Identifiers should not have incorrect suffix
#Enable Warning CA1711 ' Identifiers should not have incorrect suffix

#Disable Warning CA1711 ' Identifiers should not have incorrect suffix
#Enable Warning CA1711 ' Identifiers should not have incorrect suffix

#Disable Warning CA1711 ' Identifiers should not have incorrect suffix
#Enable Warning CA1711 ' Identifiers should not have incorrect suffix

    Private Sub tvAccess_Click() Handles tvAccess.Click
        PreventFalseHighlight(tvAccess, cTVMSAccess)
    End Sub
    ''' <summary>
    ''' Collapsing or clicking a node in the left tree rebuilds both access lists for whichever left
    ''' node is now selected.
    ''' </summary>
    Private Sub tvLeft_Collapse(Node As VB6Node) Handles tvLeft.Collapse
        ShowAccessToSelectedNode()
    End Sub
    Private Sub tvLeft_NodeClick(Node As VB6Node) Handles tvLeft.NodeClick
        ShowAccessToSelectedNode()
    End Sub
    Private Sub tvNoAccess_Click() Handles tvNoAccess.Click
        PreventFalseHighlight(tvNoAccess, cTVMSNoAccess)
    End Sub
    ''' <summary>
    ''' Node clicks are passed to each tree's multi-select helper, and the double-click handlers
    ''' below read its SelCount.
    ''' </summary>
    Private Sub tvAccess_NodeClick(Node As VB6Node) Handles tvAccess.NodeClick
        cTVMSAccess.NodeClick(Node)
    End Sub
    Private Sub tvNoAccess_NodeClick(Node As VB6Node) Handles tvNoAccess.NodeClick
        cTVMSNoAccess.NodeClick(Node)
    End Sub

    ''' <summary>
    ''' A double-click moves a node only when exactly one node is selected; with several selected it
    ''' does nothing, and bulk moves are left to the buttons.
    ''' </summary>
    Private Sub tvAccess_DblClick() Handles tvAccess.DblClick
        If cTVMSAccess.SelCount = 1 Then RemoveAccess()
    End Sub
    Private Sub tvNoAccess_DblClick() Handles tvNoAccess.DblClick
        If cTVMSNoAccess.SelCount = 1 Then AddAccess()
    End Sub

    ''' <summary>
    ''' Called once with True before a move and once with False after it, so IncrProhibitUsbUpdate
    ''' and DecrProhibitUsbUpdate stay paired and the controls are re-enabled.
    ''' </summary>
    Private Sub PrepAddRemoveAccess(Optional bPreProcess As Boolean = True)
        If bPreProcess Then
            IncrProhibitUsbUpdate()
            EnableAccessControls(False)
            SaveTvAppearance(tvAccess, tvNoAccess, Nothing)
        Else
            ' The post step undoes the pre step in reverse order and calls DecrProhibitUsbUpdate
            ' before UpdateConnectedLock, so the increment is balanced before the lock update
            ' runs.
            ShowAccessToSelectedNode()
            RestoreTvAppearance(tvAccess, tvNoAccess, Nothing)
            EnableAccessControls(True)
            DecrProhibitUsbUpdate()
            UpdateConnectedLock(False, 120)
        End If
    End Sub
    ''' <summary>
    ''' DoAddAccess takes the selection from the cTVMSNoAccess helper rather than from the tree, and
    ''' applies it to the left tree's selected node.
    ''' </summary>
    Private Sub AddAccess()
        PrepAddRemoveAccess()
        DoAddAccess(cTVMSNoAccess, tvLeft.SelectedItem)
        PrepAddRemoveAccess(False)
    End Sub
    Private Sub RemoveAccess()
        PrepAddRemoveAccess()
        DoRemoveAccess(cTVMSAccess, tvLeft.SelectedItem)
        PrepAddRemoveAccess(False)
    End Sub
    Private Sub cmdAdd_Click() Handles cmdAdd.Click
        AddAccess()
    End Sub
    Private Sub cmdRemove_Click() Handles cmdRemove.Click
        RemoveAccess()
    End Sub

    ''' <summary>
    ''' Exits when there is nothing left to grant or the left tree is empty. In the "Lock" wizard
    ''' the left node is a lock or latch given to everyone; otherwise the left node's name is
    ''' granted every lock.
    ''' </summary>
    Private Sub cmdAddAll_Click() Handles cmdAddAll.Click
        Dim sDescription As String = ""
        Dim sName As String = ""

        Try
            If tvNoAccess.Nodes.Count = 0 Then Exit Sub
            If tvLeft.Nodes.Count = 0 Then Exit Sub
            Dim nodeLeft As VB6Node = tvLeft.SelectedItem
            If WizType = "Lock" Then
                If NodeIsLock(nodeLeft) Then sName = "lock" Else sName = "latch"
                sDescription = "Do you want to give EVERYONE access to this " & sName & "?"
            Else
                sDescription = "Do you want to give " & GetNameFromNode(nodeLeft, False) & " access to EVERY lock?"
            End If
            ' On Yes, every root node is selected and the normal AddAccess path runs, so the same
            ' bracket and refresh apply.
            If ModalYesNo(sDescription) = Windows.Forms.DialogResult.Yes Then
                cTVMSNoAccess.SelectAllRootNodes()
                AddAccess()
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of cmdAddAll_Click: it exits when nothing has access, then confirms with wording
    ''' chosen by WizType and left node type.
    ''' </summary>
    Private Sub cmdRemoveAll_Click() Handles cmdRemoveAll.Click
        Dim sDescription As String = ""
        Dim sName As String = ""

        Try
            If tvAccess.Nodes.Count = 0 Then Exit Sub
            If tvLeft.Nodes.Count = 0 Then Exit Sub
            Dim nodeLeft As VB6Node = tvLeft.SelectedItem
            If WizType = "Lock" Then
                If NodeIsLock(nodeLeft) Then sName = "lock" Else sName = "latch"
                sDescription = "Do you want to remove EVERYONE's access to this " & sName & "?"
            Else
                sDescription = "Do you want to completely remove all access by " & GetNameFromNode(nodeLeft, False) & "?"
            End If
            If ModalYesNo(sDescription) = Windows.Forms.DialogResult.Yes Then
                cTVMSAccess.SelectAllRootNodes()
                RemoveAccess()
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub chkAllDay_Click(ByRef Index As Short)
        'using modDayTimeRestricts util code
        chkAllDay_Clicked(Index, Me)
    End Sub

    ''' <summary>
    ''' Checking shows cmb(1) and makes sure it has a selection, defaulting to the first entry.
    ''' </summary>
    Private Sub chkDualLatch_Click() Handles chkDualLatch.Click
        If chkDualLatch.Checked Then
            If cmb(1).ListIndex < 0 Then cmb(1).ListIndex = 0
            cmb(1).Visible = True
            lblCmb(1).Visible = True

            ' When the lock type read through sst("U") is "B", cmb(2) is pinned to its first entry
            ' and hidden.
            If jcLvDbIs.qi("LockType").sst("U") = "B" Then
                cmb(2).ListIndex = 0
                cmb(2).Visible = False
                lblCmb(2).Visible = False
            Else
                cmb(2).Visible = True
                lblCmb(2).Visible = True
            End If
        Else
            ' Unchecking resets cmb(1) to no selection and cmb(2) to its first entry before hiding
            ' both, so the hidden combos hold no leftover choice.
            cmb(1).ListIndex = -1
            cmb(2).ListIndex = 0
            cmb(1).Visible = False
            lblCmb(1).Visible = False
            cmb(2).Visible = False
            lblCmb(2).Visible = False
        End If
    End Sub

    Private Sub chkSetTime_Click(ByRef Index As Short)
        'using modDayTimeRestricts util code
        chkSetTime_Clicked(Index, Me)
    End Sub

    Private Sub cmdChkAllDay_Click() Handles cmdChkAllDay.Click
        cmdChkAllDay_Clicked(Me)
    End Sub

    Private Sub cmdChkAllTimes_Click() Handles cmdChkAllTimes.Click
        cmdChkAllTimes_Clicked(Me)
    End Sub

    ''' <summary>
    ''' Returns True only if both checks pass; otherwise it shows the message for the first failed
    ''' check and returns False.
    ''' </summary>
    Private Function ValidatePRIRALIX() As Boolean
        Dim si As Short
        Dim sBadSelection As String = ""
        Dim sNewGroupName As String = ""
        '---------
        If fraAvail.Visible = True Then
            For si = 0 To 6
                ' Only days restricted to specific hours need both times. For example, day index 2
                ' with set-time checked, all-day cleared and a To box still showing "__:__ __"
                ' fails.
                If chkSetTime(si).Checked = True And chkAllDay(si).Checked = False Then
                    If txtFromTime(si).Text = "__:__ __" Or txtToTime(si).Text = "__:__ __" Then
                        ' WeekdayName is 1-based, so the 0-based day index is shifted by one.
                        sBadSelection =
                            WeekdayName(si + 1) & " is set for restriction, but times have not been selected." &
                            vbCr & "Please fix this before saving."
                        GoTo InvalidDataEntry
                    End If
                End If
            Next
        End If

        If optGroup.Value = True Then
            ' The last checked node found wins, but lstGroups_NodeCheck keeps at most one node
            ' checked.
            For si = 1 To lstGroups.Nodes.Count
                If lstGroups.Nodes(si).Checked Then sNewGroupName = lstGroups.Nodes(si).Text
            Next si
            If sNewGroupName = "" Then
                sBadSelection = "You must check one group from the list!"
                GoTo InvalidDataEntry
            End If
        End If
        'All valid!
        ValidatePRIRALIX = True
        Exit Function

' Both failure paths land here with the message of the check that failed.
InvalidDataEntry:
        MsgBox6(sBadSelection, vbOKOnly, "Invalid Data - Not Saved")
        ValidatePRIRALIX = False
    End Function

    Private Sub lst_DblClick() Handles lst.DblClick
        ' Outside the "Conn" wizard, a double-click on the list does the same as the first
        ' frame-list button.
        If WizType <> "Conn" Then Call cmdFraLst_Click(0)
    End Sub

    Private Sub chkSU_Click(ByRef Index As Short)
        chkSU_Clicked(Me, Index)
    End Sub

    Private Sub opt_DblClick(ByRef Index As Short)
        ' The double-click only acts when the third event button is visible, so hidden steps
        ' cannot be triggered this way.
        If cmdEvent(2).Visible Then Call cmdEvent_Click(2)
    End Sub

    Private Sub optC_Click() Handles optC.Click
        Dim gUpdate As New clsUpdate
        ' A blank minimum becomes 0 and a blank maximum 10. The values are converted from
        ' Fahrenheit, so 32 becomes 0.
        If txtMin.Text = "" Then
            txtMin.Text = "0"
        End If
        If txtMax.Text = "" Then txtMax.Text = "10"
        txtMin.Text = gUpdate.FormatToTenths(ConvertTempFromTo(CSng(txtMin.Text), "F", "C"))
        txtMax.Text = gUpdate.FormatToTenths(ConvertTempFromTo(CSng(txtMax.Text), "F", "C"))
        gUpdate = Nothing
    End Sub

    Private Sub optF_Click() Handles optF.Click
        Dim gUpdate As New clsUpdate
        ' Unlike optC_Click, no blank default is applied first, so both boxes must already hold
        ' text that CSng can read.
        txtMin.Text = gUpdate.FormatToTenths(ConvertTempFromTo(CSng(txtMin.Text), "C", "F"))
        txtMax.Text = gUpdate.FormatToTenths(ConvertTempFromTo(CSng(txtMax.Text), "C", "F"))
        gUpdate = Nothing
    End Sub

    Private Sub txtAjar_KeyPress(ByRef KeyAscii As Short) Handles txtAjar.KeyPress
        ' Setting KeyAscii to 0 discards the keystroke, so only what AscIsNumeric accepts reaches
        ' the box.
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtAlDelay_KeyPress(ByRef KeyAscii As Short) Handles txtAlDelay.KeyPress
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtAlTime_KeyPress(ByRef KeyAscii As Short) Handles txtAlTime.KeyPress
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtLanTimeMM_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtLanTimeHH_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtLanTimeMM_LostFocus(ByRef Index As Short)
        ' On leaving the minutes box, the hour and minute boxes with the same index are passed
        ' together to FixHhMm.
        FixHhMm(txtLanTimeHH(Index), txtLanTimeMM(Index))
    End Sub

    Private Sub txtLogfInHH_KeyPress(ByRef KeyAscii As Short) Handles txtLogfInHH.KeyPress
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtLogfOutHH_KeyPress(ByRef KeyAscii As Short) Handles txtLogfOutHH.KeyPress
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtLogfInMM_KeyPress(ByRef KeyAscii As Short) Handles txtLogfInMM.KeyPress
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtLogfOutMM_KeyPress(ByRef KeyAscii As Short) Handles txtLogfOutMM.KeyPress
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtMax_KeyPress(ByRef KeyAscii As Short) Handles txtMax.KeyPress
        ' Accepts what AscIsDecimal allows for the current text, plus a minus sign so temperatures
        ' below zero can be typed.
        If AscIsDecimal(KeyAscii, txtMax.Text) = False And
           Chr(KeyAscii) <> "-" Then
            KeyAscii = 0
        End If
    End Sub

    Private Sub txtMin_KeyPress(ByRef KeyAscii As Short) Handles txtMin.KeyPress
        If AscIsDecimal(KeyAscii, txtMin.Text) = False And
           Chr(KeyAscii) <> "-" Then
            KeyAscii = 0
        End If
    End Sub

    Private Sub txtFromTime_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        ' Every keystroke is discarded, so the time text changes only through code such as
        ' cmbFromTime_Clicked, and each change runs SetDayAfter.
        KeyAscii = 0
    End Sub

    Private Sub txtFromTime_Change(ByRef Index As Short)
        SetDayAfter(Index, Me)
    End Sub

    Private Sub txtFromTime_GotFocus(ByRef Index As Short)

        ' Selecting the whole text on focus highlights the current time.
        txtFromTime(Index).SelStart = 0
        txtFromTime(Index).SelLength = Len6(txtFromTime(Index).Text)
    End Sub

    Private Sub txtRelockWarn_KeyPress(ByRef KeyAscii As Short) Handles txtRelockWarn.KeyPress
        If AscIsNumeric(KeyAscii) = False Then KeyAscii = 0
    End Sub

    Private Sub txtToTime_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        KeyAscii = 0
    End Sub

    Private Sub txtToTime_Change(ByRef Index As Short)
        SetDayAfter(Index, Me)
    End Sub

    Private Sub txtToTime_GotFocus(ByRef Index As Short)

        txtToTime(Index).SelStart = 0
        txtToTime(Index).SelLength = Len6(txtToTime(Index).Text)
    End Sub

    Private Sub cmbFromTime_Click(ByRef Index As Short)
        cmbFromTime_Clicked(Index, Me)
    End Sub

    Private Sub cmbToTime_Click(ByRef Index As Short)
        cmbToTime_Clicked(Index, Me)
    End Sub

    Private Sub optRes_Click() Handles optRes.Click
        ' Timed restriction mode reloads the group list, which also disables the group controls,
        ' and enables the availability frame.
        Call ResetFraGroup()
        EnableMyFrame(Me, fraAvail, True, False)
    End Sub

    Private Sub optNoRes_Click() Handles optNoRes.Click
        ' No-restriction mode resets both frames and leaves the availability frame disabled.
        Call ResetFraAvail(Me)
        Call ResetFraGroup()
        EnableMyFrame(Me, fraAvail, False, False)
    End Sub

    Private Sub optGroup_Click() Handles optGroup.Click
        ' Group mode clears and disables the availability frame, then enables only the group
        ' controls.
        Call ResetFraAvail(Me)
        EnableMyFrame(Me, fraAvail, False, False)

        fraGroup.Enabled = True
        lstGroups.Enabled = True
        lblGroup.Enabled = True
    End Sub

    Private Sub InitFraPRIRALIX()
        Dim bAllDay As Boolean
        Dim si As Short, sj As Short
        Dim qi As JColDLL.jCollection 'temp jc for parsing json jc tags
        Dim sTimeCode As String = ""
        On Error GoTo ErrSub

        ' Starts from the no-restriction mode with both frames reset, so the code below only has
        ' to apply differences.
        optNoRes.Value = True
        Call ResetFraGroup()
        Call ResetFraAvail(Me)

        If sGroupNameIs = "" Then
            optRes.Value = True
            ' Each TimeRest leaf is one day, and the last character of its name gives the day
            ' index: a leaf whose name ends in 3 sets the controls at index 3.
            For Each qi In jcIs.qi("TimeRest").Leaves
                sTimeCode = qi.st
                si = Val(VB.Right$(qi.Name, 1))

                ' A code ending in "0000" clears that day's set-time box. Any ending other than
                ' "0000" or "1440" loads the from/to times and clears all-day. A code ending in
                ' "1440" leaves the day as ResetFraAvail left it.
                If VB.Right$(sTimeCode, 4) = "0000" Then
                    chkSetTime(si).Checked = False
                ElseIf VB.Right$(sTimeCode, 4) <> "1440" Then 'Not a blank time
                    chkAllDay(si).Checked = False
                    txtFromTime(si).Text = GetFTimeFromTimeCode(sTimeCode)
                    txtToTime(si).Text = GetTTimeFromTimeCode(sTimeCode)
                End If
            Next

            ' If no loaded day cleared its all-day box, the record has no real restriction, so the
            ' mode falls back to no restriction.
            bAllDay = True
            For si = 0 To 6
                If chkAllDay(si).Checked = False Then bAllDay = False
            Next
            If bAllDay = True Then optNoRes.Value = True
        Else
            optGroup.Value = True
            ' Checks and selects the node matching the stored group name, then runs the NodeCheck
            ' handler directly so that group's settings are loaded.
            For sj = 1 To lstGroups.Nodes.Count
                If lstGroups.Nodes(sj).Text = sGroupNameIs Then
                    lstGroups.Nodes(sj).Checked = True
                    lstGroups.Nodes(sj).Selected = True
                    Call lstGroups_NodeCheck(lstGroups.Nodes(sj))
                End If
            Next sj
        End If
        Exit Sub

ErrSub:
        ' Resume Next reports the error and carries on with the following statement, so one bad
        ' leaf does not stop the rest loading.
        MsgBox6("InitFraPRIRALIX " & Err().Number & " " & Err().Description, vbOKOnly, "Error")
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the group list from GroupDef in name order, then disables the group frame, list and
    ''' label; optGroup_Click re-enables them.
    ''' </summary>
    Private Sub ResetFraGroup()
        Dim rs As ADORecordset
        On Error GoTo ErrSub

        rs = New ADORecordset
        ' ADO cursor type 3 and lock type 1 open a static, read-only recordset.
        Call rs.Open("SELECT Groupname FROM GroupDef ORDER BY Groupname", db, 3, 1)
        lstGroups.Nodes.Clear()
        Do Until rs.EOF
            lstGroups.Nodes.Add(Nothing, 2, Nothing, CStr(rs.Fields!Groupname.Value), 0, 0)
            Call rs.MoveNext()
        Loop

        Call rs.Close()
        rs = Nothing
        fraGroup.Enabled = False
        lstGroups.Enabled = False
        lblGroup.Enabled = False
' Normal completion also falls through this label. After an error the sub ends here without
' disabling the controls, and the list keeps whatever was added so far.
ErrSub:
    End Sub

    ''' <summary>
    ''' Keeps the list single-choice by unchecking every other checked node. The node's Checked
    ''' state is not tested, so the group's settings load whether the node was checked or unchecked.
    ''' </summary>
    Private Sub lstGroups_NodeCheck(Node As VB6Node) Handles lstGroups.NodeCheck
        Dim sql As String
        Dim sj As Short
        For sj = 1 To lstGroups.Nodes.Count
            If lstGroups.Nodes(sj).Checked And lstGroups.Nodes(sj).Index <> Node.Index Then
                lstGroups.Nodes(sj).Checked = False
            End If
        Next sj

        lstGroups.Nodes(Node.Index).Selected = True
        ' Joins GroupDef to DayTimeRestrictions on DTRID, keyed by the group ID looked up from the
        ' node text.
        sql = "SELECT DTR.*, G.Groupname FROM DayTimeRestrictions AS DTR, GroupDef AS G WHERE G.DTRID = DTR.DTRID " &
            "AND GroupID = " & GetGroupIDFromName(lstGroups.Nodes(Node.Index).Text)

        Using rs = db.ExecuteQuery(sql)
            ShowDbRestrictSettings(rs, Me)
        End Using
        Refresh()
    End Sub

    ''' <summary>
    ''' ZAPs all four collections first, so with an empty name they stay empty apart from the
    ''' default Time list added below.
    ''' </summary>
    Private Sub InitializeLockObjects(Optional name As String = "")
        Dim rs As ADORecordset
        Dim jcTimezone As JColDLL.jCollection

        rs = New ADORecordset
        jcTimezone = New JColDLL.jCollection
        jcWas.ZAP()
        jcIs.ZAP()
        jcLvDbIs.ZAP()
        jcLvDbWas.ZAP()

        Try
            sGroupNameIs = ""
            sGroupNameWas = ""

            If name <> "" Then
                ' Single quotes in the name are doubled for the SQL literal, so O'Hare is sent as
                ' O''Hare.
                Call rs.Open("SELECT LockName, LockSN, LockLocation, LockType, jcObject, Reader_KBD, Reader_PRX, " & "Reader_MAG, Reader_BAR, Reader_XBA FROM Locks WHERE LockName='" & Replace(name, "'", "''") & "'", db, 3, 1)
                jcLvDbIs.qi("lockname").st = rs.Fields!LockName.Value
                jcLvDbIs.qi("LSN").st = rs.Fields!LockSN.Value
                jcLvDbIs.qi("Location").st = rs.Fields!LockLocation.Value
                jcLvDbIs.qi("LockType").st = rs.Fields!LockType.Value
                ' jcTimezone first receives the stored jcObject here and is only reused for the
                ' default Time list further down.
                Call jcTimezone.importString(rs.Fields!JCObject.Value)

                ' Alerts are copied from the stored object when present; otherwise
                ' SetObjectAlertStatus gives jcLvDbIs a default entry.
                If jcTimezone.Contains("Alerts") Then
                    jcLvDbIs.AddList("Alerts", jcTimezone.qi("Alerts").clone)
                Else
                    Call SetObjectAlertStatus(jcLvDbIs, "", 0)
                End If

                ' jcLvDbWas is cloned from jcLvDbIs after all fields are filled, so the pair
                ' starts identical.
                jcLvDbWas = jcLvDbIs.clone
                ' The lock object comes from modUpdate by serial number, and jcIs is cloned from
                ' it.
                jcWas = lvupdate.modUpdate.GetLockObject(rs.Fields!LockSN.Value, "Is")
                jcIs = jcWas.clone()

                Call rs.Close()
            End If

            ' When there is no Time entry, a default built from the default timezone name is added
            ' to both jcIs and jcWas, so the pair still matches.
            If Not jcIs.Contains("Time") Then
                jcTimezone.ZAP()
                jcTimezone.AddInt("Timezone", GetTZbiasFromName(GetDefaultTzName))
                jcTimezone.AddString("TimezoneName", GetDefaultTzName)
                jcTimezone.AddInt("UseDST", 1)
                jcTimezone.AddInt("FirstSpring", 7)
                jcTimezone.AddInt("LastFall", 124)

                jcIs.AddList("Time", jcTimezone.clone)
                jcWas.AddList("Time", jcTimezone.clone)
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

End Class
