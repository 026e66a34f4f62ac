' Lets the user link locks to responders and edit a responder's availability, alert types and
' contact devices. optLockRecip(0) sets the direction of the linking. When it is set, lvLeft lists
' locks, and lvNoAlert and lvAlert list responders keyed by RecipID. Otherwise the roles swap, and
' each lock's serial comes from GetLsnFromName. Each week's availability is stored as seven
' segments of the form "D" + day digit + 4-digit HHMM start + 4-digit duration in minutes.
' ShowAvail turns these into the day controls, and MakeAvailableString reads them back. cmdOK runs
' ValidateForm, which can repoint Tag, before SaveRecip.
Option Explicit On

Imports DorteTia.LightODBC
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Text
Imports DorteTia.VB6Library
Imports IxlaLix.Helper
Imports DevExpress.XtraCharts
Imports ZenteBex.LockView.Helpers

Partial Friend Class frmMsgRecipConfig
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Ticking all-day clears the set-time tick so a day is never in both states. The label caption
    ''' is what MakeAvailableString later reads to choose between all-day and not-available.
    ''' </summary>
    Private Sub chkAllDay_Click(ByRef Index As Short)

        ' The label is left visible in both branches, so this day is saved as a fixed all-day or
        ' not-available segment rather than a time range.
        If chkAllDay(Index).Checked Then
            chkSetTime(Index).Checked = False
            lblNotAvail(Index).Caption = "Available All Day"
        Else
            lblNotAvail(Index).Caption = NotAvailable
        End If
        lblNotAvail(Index).Visible = True
    End Sub

    ''' <summary>
    ''' The visibility of lblNotAvail is the switch MakeAvailableString uses: hidden means a timed
    ''' range is built from the text boxes.
    ''' </summary>
    Private Sub chkSetTime_Click(ByRef Index As Short)
        Dim boolSetTime As Boolean
        ' A set-time day drops its all-day tick and shows the time inputs. Unticking falls back to
        ' the not-available caption and hides the day-after label.
        If chkSetTime(Index).Checked Then
            chkAllDay(Index).Checked = False
            SetDayAfter(Index, Me)
            boolSetTime = True
        Else
            lblNotAvail(Index).Caption = NotAvailable
            boolSetTime = False
            lblDayAfter(Index).Visible = False
        End If
        txtFromTime(Index).Visible = boolSetTime
        txtToTime(Index).Visible = boolSetTime
        cmbFromTime(Index).Visible = boolSetTime
        cmbToTime(Index).Visible = boolSetTime
        lblNotAvail(Index).Visible = Not boolSetTime
    End Sub

    ''' <summary>
    ''' Links every item in lvNoAlert to the single item selected in lvLeft, one LockRecip row per
    ''' item. It expects lvLeft to have a selection.
    ''' </summary>
    Private Sub cmdAddAll_Click() Handles cmdAddAll.Click
        Dim li As VB6ListItem, strLsn As String = ""
        Dim recipID As Integer
        ' In lock mode the serial stays fixed and RecipID changes per row. In responder mode
        ' RecipID stays fixed and the serial changes.
        If optLockRecip(0).Value Then
            strLsn = GetLsnFromName(lvLeft.SelectedItem.Text)
        Else
            recipID = Val(lvLeft.SelectedItem.Key)
        End If
        For Each li In lvNoAlert.ListItems
            If optLockRecip(0).Value Then
                recipID = Val(li.Key)
            Else
                strLsn = GetLsnFromName(li.Text)
            End If
            ' Apostrophes in the serial are doubled so the value stays inside its SQL string
            ' literal.
            db.ExecuteSqlNonQuery($"INSERT INTO LockRecip (LockSN, RecipID) VALUES('{Replace(strLsn, "'", "''")}', {recipID})")
        Next

        ' Reloads the right-hand lists for the same left item, so the added entries move from
        ' lvNoAlert to lvAlert.
        If optLockRecip(0).Value Then
            FillRightListsWithRecips(strLsn)
        Else
            FillRightListsWithLocks(recipID)
        End If

    End Sub

    ''' <summary>
    ''' Same pairing as cmdAddAll, but only for the selected items in lvNoAlert. With nothing
    ''' selected, no rows are written and the user is told to pick someone.
    ''' </summary>
    Private Sub cmdAddLockRecip_Click() Handles cmdAddLockRecip.Click
        Dim lvl As VB6ListItem, anySelected As Boolean, strLsn As String = ""
        Dim recipID As Integer
        If optLockRecip(0).Value Then
            strLsn = GetLsnFromName(lvLeft.SelectedItem.Text)
        Else
            recipID = Val(lvLeft.SelectedItem.Key)
        End If
        For Each lvl In lvNoAlert.ListItems
            If lvl.Selected Then
                anySelected = True
                If optLockRecip(0).Value Then
                    recipID = Val(lvl.Key)
                Else
                    strLsn = GetLsnFromName(lvl.Text)
                End If
                db.ExecuteSqlNonQuery("INSERT INTO LockRecip (LockSN, RecipID) VALUES('" & Replace(strLsn, "'", "''") & "', " & recipID & ")")
            End If
        Next
        If anySelected Then
            If optLockRecip(0).Value Then
                FillRightListsWithRecips(strLsn)
            Else
                FillRightListsWithLocks(recipID)
            End If
        Else
            FormHelper.ModalMsgInfo("You must select someone to add.")
        End If

    End Sub

    ''' <summary>
    ''' Deletes every LockRecip row for the selected left item: all responders of a lock, or all
    ''' locks of a responder.
    ''' </summary>
    Private Sub cmdRemoveAll_Click() Handles cmdRemoveAll.Click
        Dim li As VB6ListItem, recipID As Integer, strLsn As String
        li = lvLeft.SelectedItem
        If li Is Nothing Then Return
        ' Items showing the globe icon are global responders, and their links are never removed
        ' here.
        If li.SmallIcon = IconGlobe Then
            FormHelper.ModalMsgError("You cannot remove alerts from a global responder.")
            Return
        End If
        If optLockRecip(0).Value Then
            strLsn = GetLsnFromName(li.Text)
            db.ExecuteSqlNonQuery($"DELETE FROM LockRecip WHERE LockSN = '{Replace(strLsn, "'", "''")}'")
            FillRightListsWithRecips(strLsn)
        Else
            recipID = Val(li.Key)
            db.ExecuteSqlNonQuery("DELETE FROM LockRecip WHERE RecipID=" & recipID)
            FillRightListsWithLocks(recipID)
        End If

    End Sub

    ''' <summary>
    ''' Deletes only the selected lvAlert pairs. Selected global entries are skipped and only noted
    ''' in [global], which picks the message when nothing removable was selected.
    ''' </summary>
    Private Sub cmdRemoveLockRecip_Click() Handles cmdRemoveLockRecip.Click
        Dim li As VB6ListItem, anySelected As Boolean = False, [global] As Boolean = False,
            recipID As Integer, lvl As VB6ListItem, strLsn As String = ""

        li = lvLeft.SelectedItem
        If li Is Nothing Then Return
        If li.SmallIcon = IconGlobe Then
            FormHelper.ModalMsgError("You cannot remove alerts from a global responder.")
            Return
        End If
        anySelected = False
        [global] = False
        If optLockRecip(0).Value Then
            strLsn = GetLsnFromName(lvLeft.SelectedItem.Text)
        Else
            recipID = Val(lvLeft.SelectedItem.Key)
        End If
        For Each lvl In lvAlert.ListItems
            If lvl.Selected Then
                If lvl.SmallIcon <> IconGlobe Then  'can't remove global recip
                    anySelected = True
                    If optLockRecip(0).Value Then
                        recipID = Val(lvl.Key)
                    Else
                        strLsn = GetLsnFromName(lvl.Text)
                    End If
                    ' Both keys are matched, so only this one lock-responder link is deleted.
                    db.ExecuteSqlNonQuery($"DELETE FROM LockRecip WHERE LockSN = '{Replace(strLsn, "'", "''")}' AND RecipID={recipID}")
                Else
                    [global] = True
                End If
            End If

        Next
        If anySelected Then
            If optLockRecip(0).Value Then
                FillRightListsWithRecips(strLsn)
            Else
                FillRightListsWithLocks(recipID)
            End If
        Else
            If [global] Then
                FormHelper.ModalMsgInfo("You must select a non-global responder to remove.")
            Else
                FormHelper.ModalMsgInfo("You must select someone to remove.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the availability frame and places its shape container at a fixed Top of 16 inside it.
    ''' </summary>
    Private Sub cmdAvail_Click() Handles cmdAvail.Click
        fraAvail.Visible = True
        fraAvail_ShapeContainer.Top = 16
    End Sub

    ''' <summary>
    ''' Sets all seven all-day boxes to the opposite of day 0's current state. For example, if day 0
    ''' is ticked, all seven are cleared. Only boxes that differ are written.
    ''' </summary>
    Private Sub cmdChkAllDay_Click() Handles cmdChkAllDay.Click
        Dim xx As Short, newVal As Short
        If chkAllDay(0).Checked Then
            newVal = 0
        Else
            newVal = 1
        End If
        For xx = 0 To 6
            If chkAllDay(xx).Value <> newVal Then
                chkAllDay(xx).Value = newVal
            End If
        Next xx
    End Sub

    ''' <summary>
    ''' Same toggle as cmdChkAllDay, applied to the seven set-time boxes and driven by day 0.
    ''' </summary>
    Private Sub cmdChkAllTimes_Click() Handles cmdChkAllTimes.Click
        Dim xx As Short, newVal As Short

        If chkSetTime(0).Checked Then
            newVal = 0
        Else
            newVal = 1
        End If

        For xx = 0 To 6
            If chkSetTime(xx).Value <> newVal Then
                chkSetTime(xx).Value = newVal
            End If
        Next xx
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Unload6(Me)
    End Sub

    ''' <summary>
    ''' Fills the seven day controls from an availability string. An empty string, or one with every
    ''' day at start 0000 and duration 1440, returns early and leaves fraAvail hidden.
    ''' </summary>
    Private Sub ShowAvail(ByVal times As String)
        Const AM As String = "AM"
        Dim strAmPm As String = ""
        Dim intPlace As Short, intOffset As Short, intAccessVal As Short, tempIHour As Short, remMin As Short,
            tempSHour As Short
        If times = "" Or times = "D000001440D100001440D200001440D300001440D400001440D500001440D600001440" Then Return
        fraAvail.Visible = True

        For intOffset = 0 To 6
            ' Finds this day's segment by its "D<n>" marker. The eight characters after the marker
            ' hold the start (HHMM) and the duration in minutes.
            intPlace = InStr(1, times, "D" & CStr(intOffset), CompareMethod.Binary)
            If intPlace <> 0 Then 'value is in the available day string?
                ' "00001440" (start 0, 1440 minutes) means all day and changes nothing. "00000000"
                ' means not available.
                If Mid(times, intPlace + 2, 8) <> "00001440" Then 'not all day?
                    If Mid(times, intPlace + 2, 8) = "00000000" Then 'not All day, not avail
                        chkAllDay(intOffset).Checked = False
                    Else 'set times

                        chkSetTime(intOffset).Checked = True
                        tempIHour = CShort(Mid(times, intPlace + 2, 2))
                        remMin = CShort(Mid(times, intPlace + 4, 2))
                        ' Start in minutes since midnight. For example, "0930" gives 9*60+30 =
                        ' 570.
                        intAccessVal = (tempIHour * 60) + remMin
                        ' 24-hour to 12-hour conversion: hour 0 becomes 12 AM, 12 stays 12 PM, and
                        ' 13-23 become 1-11 PM.
                        If tempIHour > 11 Then
                            If tempIHour > 12 Then tempIHour = tempIHour - 12
                            strAmPm = "PM"
                        Else
                            If tempIHour = 0 Then tempIHour = 12
                            strAmPm = AM
                        End If
                        txtFromTime(intOffset).Text = PadString(tempIHour, 2, "0", 0) & ":" & PadString(remMin, 2, "0", 0) & " " & strAmPm
                        ' End = start + duration, wrapped past midnight. For example, 570 + 480 =
                        ' 1050, which is 17:30 and shows as "05:30 PM". A start of 1320 plus 180
                        ' gives 1500, which wraps to 60, "01:00 AM".
                        tempSHour = CShort(Mid(times, intPlace + 6, 4)) + intAccessVal
                        If tempSHour >= 1440 Then tempSHour = tempSHour - 1440
                        tempIHour = CShort(tempSHour \ 60)
                        remMin = CShort(tempSHour Mod 60)
                        If tempIHour > 11 Then
                            If tempIHour > 12 Then tempIHour = tempIHour - 12
                            strAmPm = "PM"
                        Else
                            If tempIHour = 0 Then tempIHour = 12
                            strAmPm = AM
                        End If
                        txtToTime(intOffset).Text = PadString(tempIHour, 2, "0", 0) & ":" & PadString(remMin, 2, "0", 0) & " " & strAmPm
                    End If
                End If
            End If
        Next intOffset

    End Sub

    ''' <summary>
    ''' Rebuilds the availability string in day order 0-6, the inverse of ShowAvail. Each fixed
    ''' segment is 10 characters, so seven of them fit the capacity of 72.
    ''' </summary>
    Private Function MakeAvailableString() As String
        Dim udtAvail As New StringBuilder("", 72)
        Dim intAvail As Short
        For intAvail = 0 To 6
            ' A visible label means the day is not timed. A caption containing "Not" saves
            ' "00000000". Any other caption, such as "Available All Day", saves "00001440".
            If lblNotAvail(intAvail).Visible Then
                If InStr(1, lblNotAvail(intAvail).Caption, "Not", CompareMethod.Binary) > 0 Then
                    udtAvail.Append("D" & CStr(intAvail) & "00000000")
                Else
                    udtAvail.Append("D" & CStr(intAvail) & "00001440")
                End If
            Else
                udtAvail.Append("D" & CStr(intAvail) & MakeAccessString(txtFromTime(intAvail).Text, txtToTime(intAvail).Text))
            End If
        Next intAvail

        Return udtAvail.ToString()
    End Function

    ''' <summary>
    ''' Runs the checks in order and stops at the first one that fails. Each failure throws, and the
    ''' Catch shows the message and returns False. On success, names, notes and email are left
    ''' trimmed in the controls.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        Dim rs As New ADORecordset
        Try
            txtRecipName.Text = Trim(txtRecipName.Text)

            rtbNotes.Text = Trim(rtbNotes.Text)
            txtEmail.Text = Trim(txtEmail.Text)
            If fraAvail.Visible Then
                For x As Short = 0 To 6
                    ' "__:__ __" is the empty time mask. A set-time day needs both ends filled in.
                    If chkSetTime(x).Checked And (txtFromTime(x).Text = "__:__ __" Or
                                                  txtToTime(x).Text = "__:__ __") Then
                        Throw New Exception(WeekdayName(x + 1) & " is set for limited availability, but times have not been selected." & vbCr & "Please fix this before saving.")
                    End If
                Next
            End If
            ' Each phone field must be empty or exactly 10 characters. SaveRecip later prefixes
            ' "1".
            If Len6(txtSMSnum.Text) <> 10 And txtSMSnum.Text <> "" Then
                SelectText(txtSMSnum)
                Throw New Exception("The SMS texting number is invalid; please correct or delete before saving.")
            End If
            If Len6(txtVoiceNum1.Text) <> 10 And txtVoiceNum1.Text <> "" Then
                SelectText(txtVoiceNum1)
                Throw New Exception("The Voice1 number is invalid; please correct or delete before saving.")
            End If
            If Len6(txtVoiceNum2.Text) <> 10 And txtVoiceNum2.Text <> "" Then
                SelectText(txtVoiceNum2)
                Throw New Exception("The Voice2 number is invalid; please correct or delete before saving.")
            End If
            If txtEmail.Text <> "" Then
                If ValidationHelper.IsValidEmail(txtEmail.Text) = False Then
                    SelectText(txtEmail)
                    Throw New Exception("The Email address is not valid; please correct or delete before saving.")
                End If
            Else
                ' With no email address, email alerts are switched off so no active device is
                ' saved without a number.
                chkEmail.Checked = False
            End If
            ' A Tag of "x" marks a new responder, so the name must be at least four characters and
            ' not already in use.
            If CStr(Tag) = "x" Then 'new recip
                If Len6(txtRecipName.Text) < 4 Then
                    SelectText(txtRecipName)
                    Throw New Exception("Responder names must be at least four characters in length." & vbCrLf & "Please enter another name to save.")
                End If
                rs.Open("SELECT * FROM Recipients WHERE RecipName='" & Replace(txtRecipName.Text, "'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
                If Not rs.EOF Then
                    ' If a soft-deleted responder has the same name, Tag takes its RecipID, so
                    ' SaveRecip updates that record instead of adding a second one.
                    If rs.Fields("Deleted").Value Then
                        Tag = rs.Fields("RecipID").Value
                    Else
                        rs.Close()
                        SelectText(txtRecipName)
                        Throw New Exception("This responder name already exists; please enter another name to save")
                    End If
                End If
                rs.Close()
            End If

            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Builds the alert-type code by adding letters in a fixed order. For example, network + door +
    ''' expired with 7 days gives "OABX(07)".
    ''' </summary>
    Private Function MakeNotifyOfString() As String
        Dim ret As String = ""

        If chkWantNetwork.Checked Then
            ret = "O"
        End If
        If chkWantBattery.Checked Then
            ret += "Y"
        End If
        If chkWantTemp.Checked Then
            ret += "T"
        End If
        If chkWantDoor.Checked Then
            ret += "AB"
        End If
        If chkWantEFI.Checked Then
            ret += "F"
        End If
        If chkExpiredNarcs.Checked Then
            Dim numDays As String
            Try
                ' The day count is padded to two digits. If the spin value cannot be read, it
                ' falls back to "05".
                numDays = CStr(spinDaysNotice.Value)
                If numDays.Length = 1 Then numDays = "0" & numDays
            Catch ex As Exception
                numDays = "05"
            End Try
            ret += String.Format("X({0})", numDays)
        End If
        If chkUnusualNarcUse.Checked Then
            ret += "U"
        End If
        If chkUnaccountedFor.Checked Then
            ret += "M"
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Creates one device record and passes it to the upsert helper.
    ''' </summary>
    Private Sub InsertDevice(recipId As Integer, deviceType As String, deviceActive As Boolean, deviceNumber As String)
        Dim device As New lvupdate.Models.ContextSQL.RecipDevice With {
            .RecipID = recipId,
            .DeviceType = deviceType,
            .DeviceActive = deviceActive,
            .DeviceNumber = deviceNumber
            }
        lvupdate.Controllers.NotifierController.RecipDeviceUpsert(device)
    End Sub
    ''' <summary>
    ''' Saves the responder, then replaces all of its devices: it deletes them all and re-adds one
    ''' per channel that is enabled or has a number.
    ''' </summary>
    Private Sub SaveRecip()
        Try
            Dim recip As New lvupdate.Models.ContextSQL.Recipient With {
                .RecipName = txtRecipName.Text,
                ._Global = chkGlobal.Checked,
                .Notes = rtbNotes.Text,
                .Availability = MakeAvailableString(),
                .NotifyOf = MakeNotifyOfString(),
                .Deleted = False
                }
            ' Option buttons 0, 1 and 2 map to notify levels 1, 2 and 3. Any case not matching 0
            ' or 1 becomes 3.
            If optLevel(0).Value Then
                recip.NotifyLevel = 1
            ElseIf optLevel(1).Value Then
                recip.NotifyLevel = 2
            Else
                recip.NotifyLevel = 3
            End If
            ' Only an Integer Tag, from an earlier save or a reused deleted record, sets RecipID.
            ' A new "x" leaves it at its default for the upsert.
            If TypeOf Tag Is Integer Then
                recip.RecipID = CInt(Tag)
            End If
            lvupdate.Controllers.NotifierController.ServiceRecipientUpsert(recip)
            ' Devices are keyed by recip.RecipID as it stands after the upsert.
            lvupdate.Controllers.NotifierController.RecipDeviceDeleteByRecipId(recip.RecipID)
            If chkEmail.Checked Or txtEmail.Text <> "" Then
                InsertDevice(recip.RecipID, "Email", chkEmail.Checked, txtEmail.Text)
            End If

            If (chkSMS.Checked Or txtSMSnum.Text <> "") Then
                ' Phone numbers are stored with a leading "1". For example, "5551234567" is saved
                ' as "15551234567".
                InsertDevice(recip.RecipID, "SMS", chkSMS.Checked, "1" & txtSMSnum.Text)
            End If
            If chkVoice1.Checked Or txtVoiceNum1.Text <> "" Then
                InsertDevice(recip.RecipID, "Vox1", chkVoice1.Checked, "1" & txtVoiceNum1.Text)
            End If
            If chkVoice2.Checked Or txtVoiceNum2.Text <> "" Then
                InsertDevice(recip.RecipID, "Vox2", chkVoice2.Checked, "1" & txtVoiceNum2.Text)
            End If
            ' Storing the ID in Tag makes later OK clicks on this form update the same responder.
            Tag = recip.RecipID
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ValidateForm must run first: it trims inputs and may set Tag to a reused RecipID that
    ''' SaveRecip relies on.
    ''' </summary>
    Private Sub cmdOK_Click() Handles cmdOK.Click
        If ValidateForm() Then SaveRecip()
    End Sub

End Class
