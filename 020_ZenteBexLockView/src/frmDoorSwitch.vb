' Edits the door alarm entry in the shared DoorAlarmToBe structure. Form_Load copies its
' AuxSwitch, Ajar, BreakIn and DoorVolume values into the controls, and cmdOK checks the Ajar
' period and writes the controls back. The form's Tag, read on first activation, chooses an
' editable or view-only layout and the break-in caption. Control events set isChange, so closing
' asks before discarding edits; cmdOK clears the flag first so saving closes without a prompt.
Imports ZenteBex.LockView.Helpers

Partial Friend Class frmDoorSwitch
    Inherits DorteTia.VB6Library.VB6Form
	
	Public frmTop As Single
	Public frmLeft As Single
	Private isChange As Boolean
	Private isActivated As Boolean
	
	Private Sub cmdExit_Click() Handles cmdExit.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click() Handles cmdOK.Click
		If chkAjar.Checked = True Then 
			' Val yields 0 for empty or non-numeric text, so both fail this check, and the period
			' is only checked when the Ajar alarm is on.
			If Val(txtAjar.Text) < 1 Then 
                FormHelper.ModalMsgError("You have activated the Door Ajar alarm but did not enter a valid Ajar period.")
				Exit Sub
			ElseIf Val(txtAjar.Text) > 59940 Then 
                FormHelper.ModalMsgError("The maximum allowable Door Ajar time is 59940 seconds." & vbCrLf & "Please correct the Door Ajar time.")
				Exit Sub
			End If 
		End If 
		
		If chkAuxSwitch.Checked = True Then 
            DoorAlarmToBe.qi("DoorAlarm").qi("AuxSwitch").i = 1
            If chkBreakin.Checked = True Then
                DoorAlarmToBe.qi("DoorAlarm").qi("BreakIn").i = 1
            Else
                DoorAlarmToBe.qi("DoorAlarm").qi("BreakIn").i = 0
            End If
            If chkAjar.Checked = True Then
                DoorAlarmToBe.qi("DoorAlarm").qi("Ajar").i = CInt(txtAjar.Text)
            Else
                DoorAlarmToBe.qi("DoorAlarm").qi("Ajar").i = 0
            End If
            ' The list position itself is stored; Form_Load caps it at 3 when reading it back.
            DoorAlarmToBe.qi("DoorAlarm").qi("DoorVolume").i = cmbDoorVolume.ListIndex
		Else
            ' With the auxiliary switch off, all four values are zeroed so no alarm setting stays
            ' behind.
            DoorAlarmToBe.qi("DoorAlarm").qi("AuxSwitch").i = 0
            DoorAlarmToBe.qi("DoorAlarm").qi("BreakIn").i = 0
            DoorAlarmToBe.qi("DoorAlarm").qi("Ajar").i = 0
            DoorAlarmToBe.qi("DoorAlarm").qi("DoorVolume").i = 0
        End If
        ' Cleared so the QueryUnload prompt does not appear for a save.
        isChange = False
		Me.Close()
	End Sub

	
	Private Sub chkAuxSwitch_Click() Handles chkAuxSwitch.Click
		If chkAuxSwitch.Checked = True Then 
            fraAlarm.Visible = True
        Else
			' The dependent options are unchecked because they are hidden along with fraAlarm.
			chkBreakin.Checked = False
			chkAjar.Checked = False
			fraAlarm.Visible = False
		End If 
		isChange = True
	End Sub
	
	Private Sub chkBreakin_Click() Handles chkBreakin.Click
		isChange = True
	End Sub
	
	Private Sub chkAjar_Click() Handles chkAjar.Click
		isChange = True
	End Sub
	
	Private Sub cmbDoorVolume_SelectedIndexChanged() Handles cmbDoorVolume.SelectedIndexChanged
		isChange = True
	End Sub
	
	Private Sub Form_Activate() Handles MyBase.Activate
		' Activate can fire more than once, and this guard runs the Tag setup once so later
		' activations keep the user's edits.
		If isActivated Then Exit Sub
		isActivated = True
		Select Case Me.Tag
		' "N" and "n" force the switch and break-in options on, and "n" and "-" hide cmdOK so
		' nothing can be saved.
		Case "N"
			EnableMyFrame(Me, fraDoorSwitch, True, False)
			EnableMyFrame(Me, fraAlarm, True, False)
			chkAuxSwitch.Checked = True
			chkAuxSwitch.Enabled = False
			chkBreakin.Checked = True
			chkBreakin.Enabled = False
			chkBreakin.Text = "Key Override"
		Case "n"
			EnableMyFrame(Me, fraDoorSwitch, False, False)
			EnableMyFrame(Me, fraAlarm, False, False)
			chkAuxSwitch.Checked = True
			cmdOK.Visible = False
			chkBreakin.Checked = True
			chkBreakin.Text = "Key Override"
		Case "+"
			EnableMyFrame(Me, fraDoorSwitch, True, False)
			EnableMyFrame(Me, fraAlarm, True, False)
			chkBreakin.Text = "Unauthorized Entry"
		Case "-"
			EnableMyFrame(Me, fraDoorSwitch, False, False)
			EnableMyFrame(Me, fraAlarm, False, False)
			chkBreakin.Text = "Unauthorized Entry"
			cmdOK.Visible = False
		End Select
		
		If chkAuxSwitch.Checked = False Then fraAlarm.Visible = False
		' Reset so the setup above does not count as a user change.
		isChange = False
	End Sub
	
    Private Sub Form_Load() Handles MyBase.Load
        chkAuxSwitch.Checked = False
        txtAjar.Text = ""
        ' Defaults apply when there is no stored DoorAlarm entry or its auxiliary switch is off.
        cmbDoorVolume.ListIndex = 2

        If DoorAlarmToBe.Contains("DoorAlarm") Then
            If DoorAlarmToBe.qi("DoorAlarm").qi("AuxSwitch").ii(0) = 1 Then
                chkAuxSwitch.Checked = True
                If DoorAlarmToBe.qi("DoorAlarm").qi("Ajar").ii(0) > 0 Then
                    chkAjar.Checked = True
                    txtAjar.Text = DoorAlarmToBe.qi("DoorAlarm").qi("Ajar").i
                Else
                    chkAjar.Checked = False
                End If
                If DoorAlarmToBe.qi("DoorAlarm").qi("BreakIn").ii(0) = 1 Then
                    chkBreakin.Checked = True
                Else
                    chkBreakin.Checked = False
                End If
                ' Stored volumes above 3 are shown as index 3, so a stored 5 displays as 3.
                If DoorAlarmToBe.qi("DoorAlarm").qi("DoorVolume").ii(2) > 3 Then
                    cmbDoorVolume.ListIndex = 3
                Else
                    cmbDoorVolume.ListIndex = DoorAlarmToBe.qi("DoorAlarm").qi("DoorVolume").ii(2)
                End If
            End If
        End If

        ' Only a positive frmTop moves the form to frmTop and frmLeft.
        If frmTop > 0 Then
            Top = frmTop
            Left = frmLeft
        End If
    End Sub
	
	Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
		If isChange = True Then 
            ' Answering No sets Cancel, which keeps the form open with the edits intact.
            If FormHelper.ModalYesNo("You have made changes; do you want to lose these changes?") = System.Windows.Forms.DialogResult.No Then Cancel = 1
		End If 
	End Sub
	
    Private Sub Form_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        DorteTia.VB6Library.VB6Methods.Unload6(Me)
    End Sub

    Private Sub txtAjar_KeyPress(ByRef KeyAscii As Short) Handles txtAjar.KeyPress
        ' Keys that AscIsNumeric rejects are cancelled by setting KeyAscii to 0, and accepted keys
        ' mark a change.
        If AscIsNumeric(KeyAscii) Then
            isChange = True
        Else
            KeyAscii = 0
        End If
    End Sub
End Class
