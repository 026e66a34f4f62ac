' Compares a lock's stored settings and user slots against the database copy on the read/write
' form, and handles the form's log, audit-trail, report, print and update buttons.
' FillArrayLockSlots loads the lock's users into _slots through WriteLockUserToSlotsArray.
' FillSlotsDisplayFromSlotsArray copies the window of _slots chosen by vsbSlots into the indexed
' label arrays. ColorizeFinalizeSlotsDisplay then reads those labels back to colour the
' differences, so it must run after the labels are filled. Each button handler disables the
' clickable controls first and re-enables them in Finally, so a failure never leaves the form or
' the app locked.
#Region "Imports"

Imports ZenteBex.lvupdate.modUpdate
Imports ZenteBex.lvCred.clsCrypt
Imports ZenteBex.lvSysParamUtil.GetRegistrySysParam
Imports ZenteBex.JColDLL
Imports ZenteBex.TALBarCd.LibbarcdObjectTypes
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Model
Imports ZenteBex.LockView.Utility
Imports LVR5
#End Region

Partial Friend Class eLock2_frmReadWrite
    Inherits VB6Form


#Region "Private Methods"

    ''' <summary>
    ''' Resets every parameter label through SetToBlack, then gives both labels of any pair whose
    ''' captions differ the colour 12582912. Matching pairs keep the reset colour, so only
    ''' differences stand out.
    ''' </summary>
    Private Sub ColorizeParameters()

        SetToBlack()

        If Not lblLTiltAlarmTime.Caption = lblDTiltAlarmTime.Caption Then
            lblLTiltAlarmTime.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDTiltAlarmTime.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLLockOnShake.Caption = lblDLockOnShake.Caption Then
            lblLLockOnShake.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDLockOnShake.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLAlarm.Caption = lblDAlarm.Caption Then
            lblLAlarm.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDAlarm.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLLANTimes.Caption = lblDLANTimes.Caption Then
            lblLLANTimes.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDLANTimes.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLTilt.Caption = lblDTilt.Caption Then
            lblLTilt.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDTilt.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLCAC.Caption = lblDCAC.Caption Then
            lblLCAC.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDCAC.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLVolume.Caption = lblDVolume.Caption Then
            lblLVolume.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDVolume.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblCT.Caption = lblDCT.Caption Then
            lblCT.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDCT.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLT.Caption = lblDLT.Caption Then
            lblLT.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDLT.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblOT.Caption = lblDOT.Caption Then
            lblOT.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDOT.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblPM.Caption = lblDPM.Caption Then
            lblPM.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDPM.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblNP.Caption = lblDNP.Caption Then
            lblNP.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDNP.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        ' Only the first two characters are compared, so "12a" and "12b" count as equal and both
        ' labels go black. When they differ, a trailing "*" on the lock-side caption picks colour
        ' 192 instead of 12582912.
        If Not (Strings.Left(lblLV.Caption, 2) = Strings.Left(lblDLV.Caption, 2)) Then
            If Strings.Right(lblLV.Caption, 1) = "*" Then
                lblLV.ForeColor = System.Drawing.Color.FromArgb(192)
                lblDLV.ForeColor = System.Drawing.Color.FromArgb(192)
            Else
                lblLV.ForeColor = System.Drawing.Color.FromArgb(12582912)
                lblDLV.ForeColor = System.Drawing.Color.FromArgb(12582912)
            End If
        Else
            lblLV.ForeColor = System.Drawing.Color.Black
            lblDLV.ForeColor = System.Drawing.Color.Black
        End If

        If Not lblLK.Caption = lblDLK.Caption Then
            lblLK.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDLK.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLatch.Caption = lblDLatch.Caption Then
            lblLatch.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDLatch.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblLowBatt.Caption = lblDLowBatt.Caption Then
            lblLowBatt.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDLowBatt.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblPwrSave.Caption = lblDPwrSave.Caption Then
            lblPwrSave.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDPwrSave.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblSwitchYN.Caption = lblDSwitchYN.Caption Then
            lblSwitchYN.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDSwitchYN.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

        If Not lblSwAlarm.Caption = lblDSwAlarm.Caption Then
            lblSwAlarm.ForeColor = System.Drawing.Color.FromArgb(12582912)
            lblDSwAlarm.ForeColor = System.Drawing.Color.FromArgb(12582912)
        End If

    End Sub

    ''' <summary>
    ''' Deletes the EntryLog and EntryLogHistory rows for each selected list entry after the user
    ''' confirms. The list is refreshed afterwards whether or not the user confirmed.
    ''' </summary>
    Private Sub cmdDeleteLockLog_Click() Handles cmdDeleteLockLog.Click
        Try
            EnableClickableControls(False)

            ' Returns early with nothing selected; the Finally block still re-enables the
            ' controls.
            If lstEntryLog.SelCount = 0 Then
                FormHelper.ModalMsgInfo("You must select a log before using this feature.")
                Return
            End If

            If FormHelper.ModalYesNo("Are you sure you want to permanently delete the selected history log(s)?") = DialogResult.Yes Then
                ' Setting ListIndex selects each checked row in turn. Both deletes key on
                ' _currentSessionId as it stands at that moment.
                For i As Short = 0 To lstEntryLog.ListCount - 1
                    If lstEntryLog.Selected(i) Then
                        lstEntryLog.ListIndex = i
                        ' Single quotes are doubled so the session id stays inside the SQL string
                        ' literal.
                        db.ExecuteSqlNonQuery("DELETE FROM EntryLog WHERE SessionID = '" & Replace(_currentSessionId, "'", "''") & "'")
                        db.ExecuteSqlNonQuery("DELETE FROM EntryLogHistory WHERE SessionID = '" & Replace(_currentSessionId, "'", "''") & "'")
                    End If
                Next
                'RF: 887 - Clear session id to avoid unnecessary creation of the session id pattern
                _currentSessionId = ""
            End If

            RefreshLockAuditList()
            lstEntryLog.SetFocus()
        Catch exThis As Exception
            LogThisIDE(exThis)
        Finally
            EnableClickableControls()
        End Try
    End Sub

    ''' <summary>
    ''' Brings the message service configuration form forward. A minimized window is restored, an
    ''' open one is raised with ZOrder(0), and a closed one is shown modeless and focused.
    ''' </summary>
    Private Sub cmdEReport_Click() Handles cmdEReport.Click
        Try
            EnableClickableControls(False)
            If IsFrmMsgSvcConfigOpen Then
                If frmMsgServiceConfig.WindowState = FormWindowState.Minimized Then
                    frmMsgServiceConfig.WindowState = FormWindowState.Normal
                Else
                    frmMsgServiceConfig.ZOrder(0)
                End If
            Else
                frmMsgServiceConfig.Show(0)
                frmMsgServiceConfig.SetFocus()
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            EnableClickableControls()
        End Try
    End Sub

    Private Sub cmdViewAuditTrail_Click() Handles cmdViewAuditTrail.Click
        DoViewAuditTrail()
    End Sub

    ''' <summary>
    ''' Opens the audit trail for exactly one selected log; zero or several selections only show a
    ''' message. A session id takes priority and is tagged "L". Without one, user mode tags "U" plus
    ''' the trimmed first 16 characters of the list text, which hold the username.
    ''' </summary>
    Private Sub DoViewAuditTrail()
        Try
            EnableClickableControls(False)
            If lstEntryLog.SelCount = 0 Then
                FormHelper.ModalMsgInfo("You must select a log before using this feature.")
            ElseIf lstEntryLog.SelCount > 1 Then
                FormHelper.ModalMsgInfo("You can view only one log at a time.")
            Else
                If _currentSessionId <> "" Then
                    frmEntryLog.Tag = ("L" & _currentSessionId)

                    ' The setting chooses between the newer LockAuditTrailForm, shown owned by
                    ' this form, and the modal frmEntryLog. frmEntryLog reads its target from the
                    ' Tag set just above.
                    If My.Settings.aLockAuditTrailForm Then
                        View.Forms.LockAuditTrailForm.SessionId = _currentSessionId
                        View.Forms.LockAuditTrailForm.ShowMe = View.Forms.LockAuditTrailForm.KeyShowMe.Session
                        My.Forms.LockAuditTrailForm.Show(Me)
                    Else
                        frmEntryLog.Show(1)
                    End If

                    RefreshForm()
                Else
                    If optUser.Value Then
                        frmEntryLog.Tag = ("U" & Trim(Strings.Left(lstEntryLog.Text, 16)))

                        If My.Settings.aLockAuditTrailForm Then
                            View.Forms.LockAuditTrailForm.Username = Trim(Strings.Left(lstEntryLog.Text, 16))
                            View.Forms.LockAuditTrailForm.ShowMe = View.Forms.LockAuditTrailForm.KeyShowMe.User
                            My.Forms.LockAuditTrailForm.Show(Me)
                        Else
                            frmEntryLog.Show(1)
                        End If

                        RefreshForm()
                    Else
                        FormHelper.ModalMsgInfo("There are no entries in this log.")
                    End If
                End If
            End If

        Catch exThis As Exception
            LogThisIDE(exThis)
        Finally
            EnableClickableControls()
        End Try

    End Sub

    Private Sub cmdPrint_Click() Handles cmdPrint.Click
        Try
            EnableClickableControls(False)
            PrintClient(Me)
        Catch exThis As Exception
            LogThisIDE(exThis)
        Finally
            EnableClickableControls()
        End Try
    End Sub

    ''' <summary>
    ''' Turns the form's interactive controls on or off. With bEntireApp left True it also toggles
    ''' the lock-user form's click events when that form is open, otherwise the main form.
    ''' </summary>
    Public Sub EnableClickableControls(Optional enable As Boolean = True, Optional bEntireApp As Boolean = True)
        cmdViewTempLogs.Enabled = enable
        cmdEReport.Enabled = enable
        fraAutoArchive.Enabled = enable
        fraATType.Enabled = enable
        fraLogList.Enabled = enable
        cmdUpdateNow.Enabled = enable
        lvLocks.Enabled = enable
        cmdClose.Enabled = enable
        cmdPrint.Enabled = enable


        If (bEntireApp = True) Then
            If (IsLockUserOpen) Then
                eLock2_frmLockUser.EnableFormClickEvents(enable)
            Else
                EnableFrmMain(enable)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Forces an update of the connected lock. The Finally block refreshes the lock-user tab and
    ''' this form even after an error, so the display always reflects the lock's state after the
    ''' attempt.
    ''' </summary>
    Private Sub cmdUpdateNow_Click() Handles cmdUpdateNow.Click
        Try
            EnableClickableControls(False)
            modLockServ.UpdateConnectedLock(True, 12)
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            modLockServ.RefreshFrmLuTab("")
            RefreshForm()
            EnableClickableControls(True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds _slots from the lock object returned for _selectedLsn with "WAS". The array is
    ''' reset first, so a lock without a "Users" node leaves only the reset array.
    ''' </summary>
    Private Sub FillArrayLockSlots()

        Dim jcDblock As New jCollection
        Dim iUserCount As Integer

        Try
            ReDimSlotsArray(0, False)
            jcDblock = GetLockObject(_selectedLsn, "WAS")

            If jcDblock.Contains("Users") Then
                iUserCount = jcDblock.qi("Users").Count

                If iUserCount > 0 Then
                    ' The argument is an upper bound, so N users need N-1. A single user already
                    ' fits the array left by the reset.
                    If iUserCount > 1 Then
                        ReDimSlotsArray(iUserCount - 1, False)
                    End If
                    For Each jcUser As jCollection In jcDblock.qi("Users").Nodes
                        WriteLockUserToSlotsArray(jcUser)
                    Next
                End If
            End If

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            ' The lock collection is ZAPped in Finally so it is released even when loading throws.
            jcDblock.ZAP()
            jcDblock = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Stores one lock user in _slots at its slot number minus one. A bad slot number is logged and
    ''' swallowed, so the remaining users still load.
    ''' </summary>
    Private Sub WriteLockUserToSlotsArray(jc As jCollection)

        'The SlotNum from the Lock is read as starting at 1 - used intact when reading/writing sqce to DB rows
        'Next line does a switch to 0-based indexing - used when reading/writing sqce to/from the lock
        Dim slotnum As Integer = jc.qi("Slot").ii(99999)

        ' A missing "Slot" value yields 99999, and a slot of 0 gives index -1, which fails on
        ' access and is logged.
        Dim i As Integer = slotnum - 1
        Dim clsCrypt As New lvCred.clsCrypt

        Try

            ' Slots beyond _lockUserLimit are rejected by the exception below rather than growing
            ' the array.
            If slotnum <= _lockUserLimit Then

                ' Grows the array with preserve when the slot lies past the current entries. For
                ' example, 3 entries and slot 5 give index 4, so the upper bound becomes 4.
                If slotnum > _slots.Count Then

                    ReDimSlotsArray(i, True)
                End If

                _slots(i).LockSlotDetail.PIN = jc.name 'Stored as Chg-Hash, but we can make getting PIN from slots() flexible
                ' The user's name is the credential, and its credential type becomes the display
                ' text for the access type.
                _slots(i).LockSlotDetail.AccessType = GetCredDescrFromCredType(clsCrypt.GetCredType(jc.name), True)
                _slots(i).LockSlotDetail.Supervisor = jc.qi("AccessLevel").ii(1)
                _slots(i).LockSlotDetail.Username = jc.qi("NameText").sst("") ' RF: 140 - Proper username handling

            Else
                Throw New Exception(String.Format("Invalid slotnum {0} for pin {1} in LockSN {2}", slotnum, jc.name, _selectedLsn))
            End If

        Catch ex As Exception

            LogThisIDE(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the last box index to fill, from the scroll position, capped at 24 so at most 25
    ''' boxes show. An upper bound of 40 with scroll value 10 gives 30, capped to 24; upper bound 15
    ''' at scroll 0 gives 15.
    ''' </summary>
    Private Function GetBoxStopIdx() As Short

        Dim cnt = _slots.GetUpperBound(0) - vsbSlots.Value
        GetBoxStopIdx = If(cnt > 24, 24, CShort(cnt))


    End Function

    ''' <summary>
    ''' Fills the slot boxes from _slots, starting at the scroll position. Box si shows slot index
    ''' vsbSlots.Value + si, so scroll 10 puts index 13 in box 3.
    ''' </summary>
    Private Sub FillSlotsDisplayFromSlotsArray()

        Try

            'There is no slot 0, but to make redimming the array easier, slotnum from lock is read as starting at 1 (not 0)

            If _slots.Count = 0 Then
                ' With no slots, only the first box is blanked before returning.
                lblU(0).Caption = Blank 'lock user
                lblRU(0).Caption = Blank 'db user
                lblAT(0).Caption = Blank 'lock access type
                lblRAT(0).Caption = Blank 'db access type
                Return
            End If

            'boxStopIdx is the highest index into slots to display using a box on the form
            Dim boxStopIdx As Short = GetBoxStopIdx()

            Dim i As Integer
            Dim stext As String
            Dim si As Short

            For si = 0 To boxStopIdx
                '.Value is 0-based, lbox/rbox 0-based
                i = vsbSlots.Value + si
                stext = GetSlotText(_slots(i).SlotNum)
                lblLockSlot(si).Caption = "Slot " & stext & " Lock:"
                lblDBslot(si).Caption = "Slot " & stext & " Db:"
                lblU(si).Caption = _slots(i).LockSlotDetail.Username
                lblRU(si).Caption = _slots(i).DbSlotDetail.Username

                ' Bit 4 of _lockType makes both names uppercase and shows the raw supervisor
                ' values. Other lock types map the value to "---", Yes or No below.
                If CBool(_lockType And 4) Then
                    lblU(si).Caption = UCase(lblU(si).Caption)
                    lblRU(si).Caption = UCase(lblRU(si).Caption)
                End If

                ' The tags keep Rest and PIN so ColorizeFinalizeSlotsDisplay can compare hidden
                ' values the captions do not show.
                lblU(si).Tag = _slots(i).LockSlotDetail.Rest
                lblRU(si).Tag = _slots(i).DbSlotDetail.Rest
                lblAT(si).Caption = _slots(i).LockSlotDetail.AccessType
                lblRAT(si).Caption = _slots(i).DbSlotDetail.AccessType
                lblAT(si).Tag = _slots(i).LockSlotDetail.PIN
                lblRAT(si).Tag = _slots(i).DbSlotDetail.PIN

                If CBool(_lockType And 4) Then
                    lblSuper(si).Caption = _slots(i).LockSlotDetail.Supervisor
                    lblRSuper(si).Caption = _slots(i).DbSlotDetail.Supervisor
                Else
                    ' Val gives 0 for empty or non-numeric text, so those show "---". Values above
                    ' 1 show Yes, and 1 or negatives show No.
                    Select Case Val(_slots(i).LockSlotDetail.Supervisor)
                        Case 0
                            lblSuper(si).Caption = "---"
                        Case Is > 1
                            lblSuper(si).Caption = Yes
                        Case Else
                            lblSuper(si).Caption = No
                    End Select

                    Select Case Val(_slots(i).DbSlotDetail.Supervisor)
                        Case 0 : lblRSuper(si).Caption = "---"
                        Case Is > 1 : lblRSuper(si).Caption = Yes
                        Case Else : lblRSuper(si).Caption = No
                    End Select

                End If

                ShowSlotBox(si)
            Next
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Colours the filled slot boxes by comparing lock against database labels. Later rules
    ''' overwrite earlier colours, so the order of the checks decides the final colour.
    ''' </summary>
    Private Sub ColorizeFinalizeSlotsDisplay()
        Try

            Dim sql As String
            Dim lastIdx As Short
            Dim si As Short

            ' A single slot with no PIN on either side means there are no users, so the row and
            ' its headers are hidden instead.
            If _slots.Count = 1 AndAlso _slots(0).DbSlotDetail.PIN = "" AndAlso _slots(0).LockSlotDetail.PIN = "" Then
                lblLockSlot(0).Visible = False
                lblDBslot(0).Visible = False
                lblU(0).Visible = False
                lblRU(0).Visible = False
                lblAT(0).Visible = False
                lblRAT(0).Visible = False
                lblSuper(0).Visible = False
                lblRSuper(0).Visible = False
                lblGp(0).Visible = False
                lblSlotGroupHdr.Visible = False
                Label6.Visible = False
                Label3.Visible = False
                Label18.Visible = False
                Return
            End If

            'Modify display to show errors - if supported

            'At this point the hard-coded arrays hold data to display from only one lock
            lastIdx = GetBoxStopIdx()
            For si = 0 To lastIdx
                ' Looks up the group of each displayed database user. The first returned row is
                ' shown, or "- - -" when there is none.
                sql = String.Format("SELECT GroupName FROM GroupDef as GD, UserGroup as UG WHERE GD.GroupID = UG.GroupID AND UG.UserID = {0}", GetUserIdFromName(lblRU(si).Caption))
                Using rs = db.ExecuteQuery(sql)
                    If rs.EOF Then
                        lblGp(si).Caption = "- - -"
                    Else
                        lblGp(si).Caption = CStr(rs.Fields("Groupname").Value)
                    End If
                End Using
            Next 'si

            For si = 0 To lastIdx
                ' A differing Rest tag marks the database side with colour 33023, and the lock
                ' side too when the slot has no database user.
                If lblRU(si).Tag <> lblU(si).Tag Then
                    lblRU(si).ForeColor = System.Drawing.Color.FromArgb(33023)
                    lblRAT(si).ForeColor = System.Drawing.Color.FromArgb(33023)
                    If lblRU(si).Caption = Blank Then
                        lblU(si).ForeColor = System.Drawing.Color.FromArgb(33023)
                        lblAT(si).ForeColor = System.Drawing.Color.FromArgb(33023)
                    End If
                End If

                ' get the errant used slots
                If lblRU(si).Caption.ToUpper <> lblU(si).Caption.ToUpper Then
                    ' Names are compared case-insensitively, because bit-4 lock types were
                    ' uppercased when filled. This can replace the 33023 set above.
                    lblU(si).ForeColor = System.Drawing.Color.FromArgb(12582912)
                End If

                If lblRAT(si).Caption <> lblAT(si).Caption Then
                    lblRAT(si).ForeColor = System.Drawing.Color.FromArgb(12582912)
                End If

                If lblRAT(si).Tag <> lblAT(si).Tag Then
                    lblRAT(si).ForeColor = System.Drawing.Color.FromArgb(12582912)
                End If

                'We will show the lock supervisor column in red if it differs from the db
                If lblRSuper(si).Caption <> lblSuper(si).Caption Then
                    lblRSuper(si).ForeColor = System.Drawing.Color.FromArgb(12582912)
                End If

                ' highlight errant user/lock
                If lblU(si).Caption = "USER NOT FOUND" Then
                    ' "USER NOT FOUND" takes colour 192, overriding the name colour set earlier in
                    ' this pass.
                    lblU(si).ForeColor = System.Drawing.Color.FromArgb(192)
                End If
            Next 'si

            ' Lock users whose names differ from the database and match a deleted user are greyed
            ' last, which overrides any earlier colour.
            sql = "SELECT Username FROM UserDef WHERE Deleted = 1"
            Using Deletedrs = db.ExecuteQuery(sql)
                If Not Deletedrs.EOF Then
                    For i As Short = 0 To lastIdx
                        If lblU(i).Caption <> lblRU(i).Caption And Not (lblU(i).Caption = "USER NOT FOUND") Then

                            ' Find searches forward, so the cursor is rewound for each box. EOF
                            ' after Find means no deleted user has that name.
                            Deletedrs.MoveFirst()
                            Deletedrs.Find("Username='" & Replace(lblU(i).Caption, "'", "''") & "'")

                            If Not Deletedrs.EOF Then
                                lblU(i).ForeColor = Color.Gray
                                lblAT(i).ForeColor = Color.Gray
                            End If
                        End If
                    Next
                End If
            End Using

        Catch exThis As Exception
            LogThisIDE(exThis)
        End Try

    End Sub

    ''' <summary>
    ''' Counts occupied slots on each side, treating a slot as occupied when its PIN is non-empty.
    ''' For example, Supervisor "5" counts as a supervisor and "2" as a regular user.
    ''' </summary>
    Private Sub ShowUserCounts()

        Dim i As Integer

        'now get count of supervisors versus regular users on both arrays
        Dim lastDbSlot As Integer = 0
        Dim lastLockSlot As Integer = 0
        Dim lastLockSlotSup As Integer = 0
        Dim lastDbSlotSup As Integer = 0

        ' Walks the whole array, not just the visible boxes, so the totals cover every slot.
        For i = 0 To _slots.GetUpperBound(0)
            If Not _slots(i).LockSlotDetail.PIN = "" Then
                If Val(_slots(i).LockSlotDetail.Supervisor) > 4 Then
                    lastLockSlotSup = lastLockSlotSup + 1
                Else
                    lastLockSlot = lastLockSlot + 1
                End If
            End If

            If Not _slots(i).DbSlotDetail.PIN = "" Then
                If Val(_slots(i).DbSlotDetail.Supervisor) > 4 Then
                    lastDbSlotSup = lastDbSlotSup + 1
                Else
                    lastDbSlot = lastDbSlot + 1
                End If
            End If
        Next

        ' Totals are the supervisor count plus the regular count, with the lock's name on the
        ' lock-side caption.
        lblTotalUsers.Caption = " (" & lastLockSlotSup & " Supervisors, " & lastLockSlot & " Regular Users - " & lastLockSlotSup + lastLockSlot & " Total Users in " & _lockname & ")"
        lblTotalUsersDB.Caption = " (" & lastDbSlotSup & " Supervisors, " & lastDbSlot & " Regular Users - " & lastDbSlotSup + lastDbSlot & " Total Users in Database)"
    End Sub

#End Region

End Class
