' Drives a multi-panel wizard for users, locks and connections, with a recycle bin of soft-deleted
' users and trees showing who has access to what. Form_Load creates the two tree multi-select
' helpers. Form_Activate runs once: it reads the wizard type from Tag and calls StartNewWizard to
' show the first panel. Button handlers branch on the form-level sCurrPanelName and usually set
' Panels(iCurrPanelIdx).NextIdx before calling NextPanel. The working collections (jcWas/jcIs and
' jcLvDbWas/jcLvDbIs) are reset by InitializeUserObjects and zapped in Form_Unload.
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms

Partial Friend Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Rebuilds the four working collections and clears both prox flags. With no name it prepares a
    ''' new user: jcWas holds only a "TimeRest" restrict object and group names are cleared. With a
    ''' name it loads the existing user: jcLvDbIs gets name, company and PIN, jcWas comes from
    ''' GetUserParamsObject, and the group is read. Both paths end with jcIs as a clone of jcWas.
    ''' Under Resume Next a failing statement is skipped and execution continues.
    ''' </summary>
    Private Sub InitializeUserObjects(Optional name As String = "")
        On Error Resume Next
        Dim sSql As String
        Dim cls As ZenteBex.lvupdate.clsUpdate

        cls = New ZenteBex.lvupdate.clsUpdate
        jcLvDbIs.ZAP() ' zero out jcLvDbIs; it's been used
        jcLvDbWas.ZAP()
        jcIs.ZAP()
        jcWas.ZAP()
        bProxIsFC = False
        bProxIs33B = False
        If name = "" Then
            Dim rest As JColDLL.jCollection
            rest = cls.MakeRestrictsObject("") ' Init the restrict object
            jcWas.AddList("TimeRest", rest.clone)     ' Add the Restrict Object to jcWas
            rest.ZAP()
            rest = Nothing
            sGroupNameIs = "" ' Turn off group stuff
            sGroupNameWas = ""
        Else ' Lets flesh out jcWas and jcLvDbWas with data for the existing user being edited
            ' Single quotes are doubled so the name stays one SQL literal; e.g. O'Neil becomes
            ' 'O''Neil'.
            sSql = String.Concat("SELECT Company, FullName, PIN FROM UserDef WHERE Username='", Replace(name, "'", "''"), "'")
            Using rs = db.ExecuteQuery(sSql)
                jcLvDbIs.qi("FullName").st = CStr(rs.Fields("Fullname").Value)
                jcLvDbIs.qi("Company").st = CStr(rs.Fields("Company").Value)
                jcLvDbIs.qi("PIN").st = CStr(rs.Fields("PIN").Value)

                ' A PIN credential type of "FC" sets bProxIsFC and "FD" sets bProxIs33B. Any other
                ' type leaves both False, as they were reset above.
                Dim tempCT = modGlobal.GetCredTypeFromPin(CStr(rs.Fields("PIN").Value))
                If tempCT = "FC" Then
                    bProxIsFC = True
                ElseIf tempCT = "FD" Then
                    bProxIs33B = True
                End If
            End Using
            jcWas = cls.GetUserParamsObject(name)   ' Initialize access objects from the user-as-selected
            sGroupNameWas = GetUserGroupname(name)        ' Add in the group info for this user if needed
            sGroupNameIs = sGroupNameWas ' prime sGroupNameIs with what it was
            ' Taken only after the three fields are filled. In the new-user branch jcLvDbWas stays
            ' zapped.
            jcLvDbWas = jcLvDbIs.clone      ' ..and jcLvDbWas with data for the existing user; remains constant thruout editing session
        End If
        cls = Nothing
        jcIs = jcWas.clone    ' working access object is initialized
    End Sub

    ''' <summary>
    ''' Joins UserDef, UserGroup and GroupDef on their IDs. Returns "" when the user is in no group,
    ''' and the first row's Groupname when there are several.
    ''' </summary>
    Private Function GetUserGroupname(sUname As String) As String

        Dim sSql As String
        sSql = String.Format("SELECT Groupname FROM GroupDef as GD, UserDef as UD, UserGroup as UG WHERE Username = '{0}' AND UD.UserID = UG.UserID AND GD.GroupID = UG.GroupID",
                   Replace(sUname, "'", "''"))
        Using rs = db.ExecuteQuery(sSql)
            If rs.EOF Then
                Return ""
            End If
            Return CStr(rs.Fields("Groupname").Value)
        End Using

    End Function

    ''' <summary>
    ''' Deletes the user named in the recycle-bin text box, then rebuilds the list so the buttons
    ''' match what remains.
    ''' </summary>
    Private Sub cmdDeleteRB_Click() Handles cmdDeleteRB.Click
        modGlobal.HardDeleteUser(Utility.GetUserIdFromName(txtUserNameRB.Text), True, False)
        RefreshFraRbList()
    End Sub

    ''' <summary>
    ''' Clears the detail boxes and lists every user with Deleted = 1. The Delete, Empty and Restore
    ''' buttons are enabled only when the list is not empty, and then the first entry is selected.
    ''' An empty list shows lblNoRbUsers instead.
    ''' </summary>
    Private Sub RefreshFraRbList()
        Dim rs As New ADORecordset

        lstUserEditRB.Clear()       '    fraRecycleBin 
        txtUserNameRB.Text = ""
        txtFullNameRB.Text = ""
        txtCompanyRB.Text = ""
        txtCredType.Text = ""
        rs.Open("SELECT * FROM UserDef WHERE Deleted = 1", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        Do Until rs.EOF
            lstUserEditRB.AddItem(CStr(rs.Fields("Username").Value))
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        If lstUserEditRB.ListCount > 0 Then
            lstUserEditRB.ListIndex = 0
            cmdDeleteRB.Enabled = True
            cmdEmptyRB.Enabled = True
            cmdRestoreRB.Enabled = True
            lblNoRbUsers.Visible = False
        Else
            cmdDeleteRB.Enabled = False
            cmdEmptyRB.Enabled = False
            cmdRestoreRB.Enabled = False
            lblNoRbUsers.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Removes every user via HardDeleteAllUsers, then refreshes so the empty-bin state disables
    ''' the buttons.
    ''' </summary>
    Private Sub cmdEmptyRB_Click() Handles cmdEmptyRB.Click
        modGlobal.HardDeleteAllUsers()
        RefreshFraRbList()
    End Sub

    ''' <summary>
    ''' Dispatches on the current panel and, for AuditLock, on the button index. The three list
    ''' buttons are disabled while a click is handled. Every path, including each GoTo, reaches
    ''' L_ExitPoint, which re-enables them. The edit branches record the name, insert it into the
    ''' panels and load that lock's or user's objects before moving on.
    ''' </summary>
    Private Sub cmdFraLst_Click(ByRef Index As Short)            ' fraList
        Dim sSessionIDSaved As String

        sSessionIDSaved = ""
        EnableCmdFraLstButtons(False)
        Select Case sCurrPanelName  ' Panel name
            Case "AuditLock"
                Select Case Index    ' Button number
                    Case 0
                        If lst.SelCount = 0 Then
                            FormHelper.ModalMsgInfo("You must select a lock to view.")
                            GoTo L_ExitPoint
                        End If
                        If sSessionID = "" Then ' This is the SessionID for the selected lock
                            FormHelper.ModalMsgInfo("Lock " & lst.Text & " has no current audit trail entries.")
                            GoTo L_ExitPoint
                        End If
                        ' The setting chooses between the audit trail form, shown modelessly with
                        ' this form as owner and keyed by session, and frmEntryLog, shown modally.
                        ' frmEntryLog gets the session in its Tag with an "L" prefix, so session
                        ' 123 becomes "L123".
                        If My.Settings.aLockAuditTrailForm Then
                            LockAuditTrailForm.SessionId = sSessionID
                            LockAuditTrailForm.ShowMe = LockAuditTrailForm.KeyShowMe.Session
                            LockAuditTrailForm.Show(Me)
                        Else
                            frmEntryLog.Tag = "L" & sSessionID
                            frmEntryLog.Show(1)
                        End If
                    Case 1
                        ' sSessionID is saved before AuditArchiveForm is shown and restored
                        ' afterwards. This keeps the selected lock's session ID for this form.
                        sSessionIDSaved = sSessionID    ' for AuditArchive form
                        AuditArchiveForm.Show()
                        sSessionID = sSessionIDSaved
                End Select
            Case "EditLock"
                If lst.SelCount = 0 Then
                    MsgBox6("You must select a lock to edit.", MsgBoxStyle.OkOnly, "Please Select a Lock")
                    GoTo L_ExitPoint
                End If
                sThisLUname = lst.Text
                InsertNameToPanels()
                InitializeLockObjects(lst.Text)
                NextPanel()
            Case "DeleteLock"                                    ' Click this button, select a lock, then verify the deletion
                If lst.SelCount = 0 Then
                    MsgBox6("You must select a lock to delete.", MsgBoxStyle.OkOnly, "Please Select a Lock")
                Else
                    modGlobal.DeleteLock(modGlobal.GetLsnFromName(lst.Text))
                End If
            Case "EditUser"
                If lst.SelCount = 0 Then
                    MsgBox6("You must select a user to edit.", MsgBoxStyle.OkOnly, "Please Select a User")
                Else
                    sThisLUname = lst.Text
                    InsertNameToPanels()
                    InitializeUserObjects(lst.Text) ' call this so jcIs points to selected user's stuff
                    NextPanel()
                End If
            Case "DeleteUser"
                If lst.SelCount = 0 Then
                    MsgBox6("You must select a user to delete.", MsgBoxStyle.OkOnly, "Please Select a User")
                Else
                    ' The user is deleted and the panel refreshed only when DeleteUserOk accepts
                    ' the name.
                    If DeleteUserOk(lst.Text) Then
                        DoDeleteUser(lst.Text)
                        DoPostUserDeleteRefresh()
                    End If
                End If
        End Select
L_ExitPoint:
        EnableCmdFraLstButtons(True)
    End Sub

    Private Sub cmdRestoreRB_Click() Handles cmdRestoreRB.Click
        ' DefaultButton2 makes No the default answer. Only Yes clears the Deleted flag, but the
        ' list is refreshed either way.
        If MsgBox6("Are you sure you want to restore this user?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Restore Confirmation") = MsgBoxResult.Yes Then
            db.ExecuteSqlNonQuery("UPDATE UserDef SET Deleted=0 WHERE Username='" & Replace(txtUserNameRB.Text, "'", "''") & "'")
        End If
        RefreshFraRbList()

    End Sub

    Private Sub cmdSumEdit_Click(ByRef Index As Short)
        ' The edit button's Tag holds the target panel index; e.g. Tag "7" sends NextPanel to
        ' panel 7. A non-numeric Tag gives Val 0.
        Panels(iCurrPanelIdx).NextIdx = CShort(Val(cmdSumEdit(Index).Tag))
        NextPanel()
    End Sub

    ''' <summary>
    ''' Yes on the AnotherYN panel reloads the panels. Edit mode then jumps to panel 23. Other modes
    ''' first reset the user or lock objects and restart at panel 1. Any other Yes or No panel takes
    ''' its target from ControlDefinition(0) or (1) respectively. Every path ends in NextPanel.
    ''' </summary>
    Private Sub cmdYN_Click(ByRef Index As Short)
        If Index = 0 Then       ' Yes clicked
            bYesClicked = True  ' bYesClicked is everywhere for GetNextPanelIdx read it there!
            If sCurrPanelName = "AnotherYN" Then
                LoadPanels()    ' This resets the panels array, note that some but not all the deleted panels are reinstated
                If WizType = "User" Then
                    If WizMode = "Edit" Then
                        Panels(iCurrPanelIdx).NextIdx = 23 ' goes to the lst (first panel not deleted)
                    Else
                        InitializeUserObjects()     ' This resets all the user's objects;  jcWas & jcWasDb, and jcIs set to jcWas
                        Panels(iCurrPanelIdx).NextIdx = 1  ' LUname is the first panel, but LUname2 is the one that allows a duplicate lock name
                    End If
                Else
                    If WizMode = "Edit" Then
                        Panels(iCurrPanelIdx).NextIdx = 23 ' goes to the lst (first panel not deleted)
                    Else
                        InitializeLockObjects()     ' This resets all the lock's objects
                        Panels(iCurrPanelIdx).NextIdx = 1  ' LUname is the first panel, but LUname2 is the one that allows a duplicate lock name
                    End If
                End If
                ' 100 is also the code PreviousPanel passes to ShowPanel for the Prev command.
                Panels(iCurrPanelIdx).RedirectPrevIdx = 100 ' set globally for this panel
            Else ' GetNextPanelIdx sets .Nextidx; just put it in there
                Panels(iCurrPanelIdx).NextIdx = Panels(iCurrPanelIdx).ControlDefinition(0)
            End If
        Else
            bYesClicked = False
            Panels(iCurrPanelIdx).NextIdx = Panels(iCurrPanelIdx).ControlDefinition(1)
            ' When a No on one of the three auto-answered panels follows an automatic click, the
            ' flag is cleared and RedirectPrevIdx is reset to the panel's own PrevIdx.
            If (sCurrPanelName = "NoPinReqYN" Or sCurrPanelName = "PowerSaveYN" Or sCurrPanelName = "PassageYN") And bAutoClicked Then
                bAutoClicked = False
                Panels(iCurrPanelIdx).RedirectPrevIdx = Panels(iCurrPanelIdx).PrevIdx ' reset and keep 
            End If
        End If
        NextPanel()
    End Sub

    ''' <summary>
    ''' Only the CredEnterProx1 panel reacts. The prox flags are cleared before the modal entry form
    ''' opens. A result of "X" leaves txt(0) unchanged.
    ''' </summary>
    Private Sub cmdFraTxt_Click() Handles cmdFraTxt.Click
        If sCurrPanelName = "CredEnterProx1" Then
            bProxIsFC = False
            bProxIs33B = False
            frmProxEntry.Show(1)
            If sProxilatorResult = "X" Then ' esc pressed in frmProxEntry: bail out
                Exit Sub
            End If
            txt(0).Text = sProxilatorResult
        End If
    End Sub

    ''' <summary>
    ''' Covers list buttons 0 to 2; a change in their count needs this bound changed too.
    ''' </summary>
    Private Sub EnableCmdFraLstButtons(bEnable As Boolean)
        Dim iCtr As Short

        For iCtr = 0 To 2
            cmdFraLst(iCtr).Enabled = bEnable
        Next iCtr
    End Sub

    ''' <summary>
    ''' Covers command buttons 0 to 3.
    ''' </summary>
    Private Sub EnableCmdButtons(bEnable As Boolean)
        Dim iCtr As Short

        For iCtr = 0 To 3
            cmd(iCtr).Enabled = bEnable
        Next iCtr

    End Sub

    Private Sub EnableAccessControls(Optional bEnable As Boolean = True)
        cmdAdd.Enabled = bEnable
        cmdAddAll.Enabled = bEnable
        cmdRemove.Enabled = bEnable
        cmdRemoveAll.Enabled = bEnable
        EnableCmdEvent(bEnable)
        tvLeft.Enabled = bEnable
        tvAccess.Enabled = bEnable
        tvNoAccess.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Chooses a view by the first character of the selected key: L for lock, U for user, X for
    ''' latch, G for group. Controls stay disabled and both trees are in BeginUpdate while filling.
    ''' The error path ends both updates, re-enables the controls and logs before returning focus. A
    ''' missing selection exits before anything is disabled.
    ''' </summary>
    Private Sub ShowAccessToSelectedNode()
        Dim mNode As VB6Node
        Dim sTmp As String

        sTmp = ""

        On Error GoTo ErrHand

        mNode = tvLeft.SelectedItem
        If mNode Is Nothing Then
            LogThisIDE("NOTHING: mNode Is Nothing in Wiz:ShowAccessToSelectedNode")
            Exit Sub
        End If

        EnableAccessControls(False)
        tvNoAccess.BeginUpdate()
        tvAccess.BeginUpdate()
        ClearArTrees()

        sTmp = GetNameFromNode(mNode)

        Select Case Strings.Left(mNode.Key, 1) ' L or U or G(roup) or X(Latch) are the possibilities
            Case "L"
                ' A lock node with children is left with both trees cleared; only a childless lock
                ' node is shown here.
                If mNode.Children = 0 Then ' lock has no latches or we've selected a latch
                    ShowAccessToLock(sTmp, tvAccess, tvNoAccess)
                End If
            Case "U"
                ShowAccessToUser(sTmp, tvAccess, tvNoAccess)
            Case "X" ' latch
                ShowAccessToLatch(sTmp, GetLatchIdFromNode(mNode), tvAccess, tvNoAccess)
            Case "G"
                ShowAccessToGroup(sTmp, tvAccess, tvNoAccess)
        End Select

        tvNoAccess.EndUpdate()
        tvAccess.EndUpdate()
        EnableAccessControls()
L_ExitPoint:
        tvLeft.SetFocus()
        Exit Sub

ErrHand:
        tvNoAccess.EndUpdate()
        tvAccess.EndUpdate()
        EnableAccessControls()
        LogThisIDE("In Wiz:ShowAccessToSelectedNode: " & Err.Number & " " & Err.Description)
        GoTo L_ExitPoint
    End Sub

    ''' <summary>
    ''' A lock wizard roots the tree at "L" plus the lock name and adds latches when LatchConfig is
    ''' 3 or more. Each latch adds 270 to a base height of 330, capped at 3870: 3 latches give 1140,
    ''' 13 give 3840, and 14 or more are capped. A lock without latches and any user wizard keep the
    ''' tree hidden. On error, the selection and access display are skipped.
    ''' </summary>
    Private Sub FillTvLeft()
        Dim iHeight As Integer
        Dim bLatch As Boolean
        Dim iNumLatches As Short
        Dim sStartKey As String
        Dim sLock As String

        sStartKey = ""
        sLock = ""

        On Error GoTo ErrHand
        tvLeft.BeginUpdate()
        ClearTreeView(tvLeft)

        If WizType = "Lock" Then

            Using rs = db.ExecuteQuery($"SELECT LockSN, LatchConfig FROM Locks WHERE Lockname = '{Replace(sThisLUname, "'", "''")}'")
                sLock = CStr(rs.Fields("LockSN").Value)
                bLatch = rs.Fields("LatchConfig").Value >= 3
            End Using

            ' Replaces the LockSN just read from the query with the value from GetLsnFromName.
            sLock = GetLsnFromName(sThisLUname)
            tvLeft.LineStyle = MSComctlLib.TreeLineStyleConstants.tvwRootLines
            sStartKey = "L" & sThisLUname
            tvLeft.Nodes.Add(Nothing, 2, sStartKey, sThisLUname, 0, 0)
            If bLatch Then
                iNumLatches = AddLatchesToTvLeft(sStartKey, tvLeft, sLock)
                iHeight = 330 + 270 * iNumLatches
                If iHeight > 3870 Then iHeight = 3870
                tvLeft.Height = iHeight
                tvLeft.Visible = True
            Else
                tvLeft.Visible = False
            End If
        Else
            tvLeft.Visible = False
            sStartKey = "U" & sThisLUname
            tvLeft.Nodes.Add(Nothing, 2, sStartKey, sThisLUname, 0, 0)
        End If
        tvLeft.EndUpdate()
        ' Selecting the root node first lets ShowAccessToSelectedNode find it through
        ' SelectedItem.
        DoSelectInTvLeft(tvLeft, sStartKey)
        ShowAccessToSelectedNode()

L_ExitPoint:
        Exit Sub
ErrHand:
        tvLeft.EndUpdate()
        LogThisIDE("In Wiz:FillTvLeft: " & Err.Number & " " & Err.Description)
        GoTo L_ExitPoint

    End Sub

    ''' <summary>
    ''' FillTvLeft in turn calls ShowAccessToSelectedNode, which also toggles the access controls.
    ''' This outer pair keeps them disabled for the whole refill.
    ''' </summary>
    Private Sub DoShowAccess()
        EnableAccessControls(False)
        ClearArTrees()
        FillTvLeft()

        EnableAccessControls()
    End Sub

    Private Sub ClearArTrees()
        ClearTreeView(tvAccess)
        ClearTreeView(tvNoAccess)
        cTVMSAccess.Clear()
        cTVMSNoAccess.Clear()
    End Sub

    ''' <summary>
    ''' IncrKillUSBTimer is paired with DecrKillUSBTimer at L_ExitPoint. Every path reaches that
    ''' label, including errors via Resume. The cursor is restored and the count released even after
    ''' a failure. Success is reported only when asked, while failures always show a message.
    ''' </summary>
    Private Sub UpdateLockNow(Optional bReportSuccess As Boolean = False)
        Dim sConnLockSN As String
        Dim bSuccess As Boolean
        Dim lNum As Integer
        Dim sDes As String

        On Error GoTo ErrHand
        Call IncrKillUSBTimer()
        Cursor = Cursors.WaitCursor
        sConnLockSN = GetConnectedLsn("Multiple locks are connected.", True)
        If sConnLockSN = "" Then
            MsgBox6("Did not detect a connected lock", MsgBoxStyle.OkOnly, "Could Not Update")
            GoTo L_ExitPoint
        End If
        bSuccess = UpdateLockSn(sConnLockSN, 20)
        If Not bSuccess Then
            MsgBox6("The lock may be busy; please try again", MsgBoxStyle.OkOnly, "Could Not Update")
            GoTo L_ExitPoint
        End If
        If bReportSuccess Then
            MsgBox6("Update complete.", MsgBoxStyle.OkOnly, "Success!")
        End If
L_ExitPoint:
        On Error Resume Next
        Cursor = Cursors.Default
        Call DecrKillUSBTimer()

        Exit Sub
ErrHand:
        lNum = Err.Number
        sDes = Err.Description
        MsgBox6("UpdateLockNow: #" & lNum & " " & sDes, MsgBoxStyle.OkOnly, "Error Updating")
        ' Resume also clears the error state, so the cleanup under Resume Next starts fresh.
        Resume L_ExitPoint
    End Sub

    ''' <summary>
    ''' The command buttons are disabled during handling. Exit_Point unloads the form without
    ''' re-enabling them, and every other path goes through L_ExitPoint, which does re-enable them.
    ''' </summary>
    Private Sub cmd_Click(ByRef Index As Short)
        Dim sConnLockSN As String

        sConnLockSN = ""
        EnableCmdButtons(False)
        Select Case sCurrPanelName
            Case "ConnectWiz"
                Select Case Index
                    Case 0
                        sConnLockSN = GetRtbStatusName(frmMain.rtbStatus.Text)
                        ' The lock status footer ending in "Unknown" blocks the update before the
                        ' connected-name check is made.
                        If Strings.Right(rtbCmdFoot.Text, 7) = "Unknown" Then
                            MsgBox6("You cannot update a lock that has not been installed in the system database.", MsgBoxStyle.OkOnly, "Connected Lock Is Not Known")
                            GoTo L_ExitPoint
                        End If
                        If sConnLockSN = "" Then
                            MsgBox6("Please connect to a lock and try again.", MsgBoxStyle.OkOnly, "Require Connected Lock")
                            GoTo L_ExitPoint
                        End If
                        UpdateLockNow(True)
                    Case 1
                        ShowNotSyncList(True)
                    Case 2
                        Panels(iCurrPanelIdx).NextIdx = 1
                        NextPanel()
                    Case Else
                        GoTo Exit_Point
                End Select
            Case "WhatNext"
                If WizType = "Lock" Then
                    ' In a lock wizard, any choice other than Review Settings releases the
                    ' prohibit count that Form_Activate took. Review Settings keeps it for the
                    ' restarted lock wizard.
                    If Index <> 0 Then
                        DecrProhibitUsbUpdate()
                    End If
                End If
                Select Case Index
                    Case 0   ' Review Settings
                        StartNewWizard()
                    Case 1   ' New Connection Wizard
                        WizType = "Conn"
                        StartNewWizard() ' This resets to the stated wizard type
                    Case 2
                        GoTo Exit_Point
                End Select
        End Select
        GoTo L_ExitPoint
Exit_Point:
        Unload6(Me)
        Exit Sub

L_ExitPoint:
        EnableCmdButtons(True)
    End Sub

    ''' <summary>
    ''' Resets the name and caption, then reloads the panels. A lock wizard also resets its LAN
    ''' times, LAN controls and temp check boxes and turns on auto mode. The first panel is shown
    ''' with code 99 so no last-panel processing happens.
    ''' </summary>
    Private Sub StartNewWizard()
        'This intializes things before starting a new wizard of the stated mode and type
        sThisLUname = "" ' for code wizard
        If WizType = "User" Then
            lblFrmCaption.Caption = "User Wizard"
        ElseIf WizType = "Lock" Then
            bAutoMode = True ' code wizard default
            lblFrmCaption.Caption = "Lock Wizard"
        Else
            lblFrmCaption.Caption = "Connection Wizard"
        End If
        LoadPanels()

        ' reset props, in case we've come back at the end of wizard.
        If WizType = "Lock" Then
            SetDefaultLanTimesValues(1)
            MakeLanControls(Me)
            InitLanFields(Me)
            LoadTempCheckBoxes(Me)
            ShowPanel("LockWizMode", 99) ' so we don't process at the last panel
        ElseIf WizType = "User" Then
            ShowPanel("UserWizMode", 99) ' so we don't process at the last panel
        Else
            ShowPanel("ConnectWiz", 99) ' so we don't process at the last panel
        End If

        cmdEvent(2).Default = True
    End Sub

    ''' <summary>
    ''' The bActive guard, set False in Form_Load, lets this body run only on the first activation.
    ''' The prohibit count and the line shifts are therefore applied once.
    ''' </summary>
    Private Sub Form_Activate() Handles Me.Activate
        ' Should activate once.

        If bActive Then Exit Sub

        bActive = True

        WizType = CStr(Me.Tag)    ' only from User, Lock or Connect wizard

        If WizType = "User" Then
            cTVMSAccess.LVmode = ZenteBex.LockView.mstvMode.LocksInAccess
            cTVMSNoAccess.LVmode = ZenteBex.LockView.mstvMode.LocksInNoAccess
        Else
            cTVMSAccess.LVmode = ZenteBex.LockView.mstvMode.Normal
            cTVMSNoAccess.LVmode = ZenteBex.LockView.mstvMode.Normal
        End If
        If WizType = "Lock" Then ' Keep the access mode updating so we can see what's going on
            IncrProhibitUsbUpdate()
        End If
        StartNewWizard()
        ' Six lines are raised by 15 units each, once per form load.
        Line12.Y1_ -= 15
        Line12.Y2_ -= 15
        Line11.Y1_ -= 15
        Line11.Y2_ -= 15
        Line10.Y1_ -= 15
        Line10.Y2_ -= 15
        Line9.Y1_ -= 15
        Line9.Y2_ -= 15
        Line8.Y1_ -= 15
        Line8.Y2_ -= 15
        Line5.Y1_ -= 15
        Line5.Y2_ -= 15
    End Sub

    ''' <summary>
    ''' Both multi-select helpers are bound to their trees here, before any activation can clear or
    ''' fill them.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        bActive = False
        Me.Top = WIZARDTOP          ' wouldn't want this form obscuring frmMain menu options 
        Me.Left = WIZARDLEFT
        cTVMSAccess = New cTvMultiSel
        cTVMSNoAccess = New cTvMultiSel
        cTVMSAccess.Init(tvAccess)
        cTVMSNoAccess.Init(tvNoAccess)
        cTVMSAccess.AllowDifferentFolders = True
        cTVMSNoAccess.AllowDifferentFolders = True
        tvAccess.ImageList = frmMain.imgLstChecks
        tvNoAccess.ImageList = frmMain.imgLstChecks
        bProxIsFC = False
        bProxIs33B = False
    End Sub

    ''' <summary>
    ''' Resume Next lets the remaining collections be released even if one is already Nothing.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        On Error Resume Next
        jcWas.ZAP()
        jcWas = Nothing
        jcIs.ZAP()
        jcIs = Nothing
        jcLvDbIs.ZAP()
        jcLvDbIs = Nothing
        jcLvDbWas.ZAP()
        jcLvDbWas = Nothing
    End Sub

    ''' <summary>
    ''' Returning to LUname undoes the name insertion, because LUname2 behaves differently with the
    ''' name present.
    ''' </summary>
    Private Sub PreviousPanel()
        Dim sTmp As String

        sTmp = Panels(Panels(iCurrPanelIdx).PrevIdx).PanelName
        If sTmp = "LUname" Then
            UnInsertNamefromPanels() ' this must be done since LUname2 behaves differently
        End If
        ShowPanel(sTmp, 100) ' 100 is the Prev command so it doesn't do any processing
    End Sub

    Private Sub tmrGetExclusive_Timer() Handles tmrGetExclusive.Timer
        ' This is used in the Code Wizard for locks and users to get the USB port exclusive and send Admin codes for locks.
        Dim sConnLsn As String

        ' Each tick retries every 3100 ms. Once a connected lock enters exclusive mode 3, the
        ' timer stops with its interval left at 10.
        tmrGetExclusive.Interval = 3100
        sConnLsn = GetConnectedLsn("Multiple locks are connected.", True)
        If sConnLsn <> "" Then
            If GetExclusiveMode(sConnLsn, 3) Then
                tmrGetExclusive.Interval = 10       '   once locked (at LVmode 3) it stays there
                tmrGetExclusive.Enabled = False
            End If
        End If
    End Sub

End Class
