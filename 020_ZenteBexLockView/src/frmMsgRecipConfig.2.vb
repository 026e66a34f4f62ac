' Drives a responder configuration form whose Tag sets the mode. "Assign" opens on the second tab
' with the first hidden, "x" starts on a blank first tab, and any other Tag is read as a RecipID
' whose Recipients and RecipDevice rows are loaded into the controls. PopulateForm fills the
' controls and hands the NotifyOf string to ShowNotifyOf to decode into checkboxes. FormChanged
' re-reads the same two tables to compare them with the edited controls. RefreshLockRecipList
' fills the left list, and FillRightListsWithLocks fills the alert and no-alert lists from Locks,
' Recipients and LockRecip, always leaving out locks of type 'S'.
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Templates
Imports DorteTia.VBLibrary
Imports DorteTia.VBLibrary.Net
Imports DorteTia.VBLibrary.WinApi
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers.FormHelper

Partial Friend Class frmMsgRecipConfig
	Inherits VB6Form

#Region "Events"

	''' <summary>
	''' In Assign mode the form is used only for the second tab, so returning closes it; otherwise
	''' it goes back to the first tab.
	''' </summary>
	Private Sub cmdReturn_Click() Handles cmdReturn.Click
		If CStr(Me.Tag) = "Assign" Then
			Unload6(Me)
		Else
			SSTab1.Tab = 0
		End If
	End Sub

	Private Sub Form_Activate() Handles Me.Activate
		' Re-fits the tab control to the form's client height on every activation.
		SSTab1.Height = Me.ScaleHeight

		If CStr(Me.Tag) = "x" Then
			SSTab1.Tab = 0
			txtRecipName.SetFocus()
		ElseIf CStr(Me.Tag) = "Assign" Then
			SSTab1.Tab = 1
			SSTab1.TabVisible(0) = False
			cmdReturn.Visible = True
		Else
			SSTab1.Tab = 0
			' PopulateForm converts the Tag with CInt, so a non-numeric Tag ends in its error
			' handler.
			PopulateForm()
		End If
		' Resets the lock/responder choice to its first option on every activation, whatever the
		' mode.
		optLockRecip(0).Value = True
		' Uses the scale factor held by frmMain so these lines and shapes match the rest of the
		' scaled form.
		ScaleLineShapes(frmMain.currentScaleFactor)
	End Sub

	Private Sub FormLoad() Handles MyBase.Load
		Dim ctt As cTooltip

		Me.Caption = "Responder Configuration"
		fraAvail_ShapeContainer.Top = 16

		'tooltip config/adds
		ctt = Tt
		' The tooltip must be bound to this form before any tool is registered with AddTool.
		ctt.Create(Me)
		ctt.MaxTipWidth = 240
		ctt.DelayTime(ttDelayTimeConstants.ttDelayShow) = 10000

		'Add controls/text to TooltipX:

		ctt.AddTool(chkEmail, "")
		ctt.AddTool(chkGlobal, "")
		ctt.AddTool(chkSMS, "")
		ctt.AddTool(chkVoice1, "")
		ctt.AddTool(chkVoice2, "")
		ctt.AddTool(chkExpiredNarcs, "")
		ctt.AddTool(chkUnusualNarcUse, "")
		ctt.AddTool(chkUnaccountedFor, "")

		' Each control must already be registered with AddTool; these texts replace the empty
		' strings given there.
		ctt.ToolText(chkEmail) = "Requires SMTP configuration or an active Telemessage account." &
			"See Notifier Setup screen- Technical Setup."
		ctt.ToolText(chkGlobal) = "Global responders will receive alerts from all locks."
		ctt.ToolText(chkSMS) = "Requires an active Telemessage account." &
			"See Notifier Setup screen- Technical Setup."
		ctt.ToolText(chkVoice1) = "Requires an active Telemessage account." &
			"See Notifier Setup screen- Technical Setup."
		ctt.ToolText(chkVoice2) = "Requires an active Telemessage account." &
			"See Notifier Setup screen- Technical Setup."
		ctt.ToolText(chkExpiredNarcs) = "This Notification is sent only once, X Days before Narc Expires."
		ctt.ToolText(chkUnusualNarcUse) = "This Notification is sent only once, as soon as it is known a Narc" &
			" has been classified as Broken, Lost or Expired."
		ctt.ToolText(chkUnaccountedFor) = "This Notification is sent only once, as soon as a Narc is" &
			" known to be 'Unaccounted For'."

		'Hide unneeded checkboxes
		chkWantEFI.Visible = False
		' The EFI box is always hidden, but ShowNotifyOf can still check it from a stored string
		' while it stays invisible.
		chkWantEFI.Checked = False

		' The three narc boxes appear only when Constant.NarcIdEnabled is True; when hidden they
		' are also unchecked, so no hidden selection stays set.
		If Constant.NarcIdEnabled = True Then
			chkExpiredNarcs.Visible = True
			chkUnusualNarcUse.Visible = True
			chkUnaccountedFor.Visible = True
		Else
			chkExpiredNarcs.Visible = False
			chkExpiredNarcs.Checked = False
			chkUnusualNarcUse.Visible = False
			chkUnusualNarcUse.Checked = False
			chkUnaccountedFor.Visible = False
			chkUnaccountedFor.Checked = False
		End If

	End Sub

#End Region

#Region "Procedures"

	Private Sub ScaleLineShapes(ByVal factor As SizeF)
		' The shapes are raised first so they draw above the other controls in their container,
		' and then all shapes and lines get the same factor.
		Shape1.BringToFront()
		Shape2.BringToFront()
		Shape1.Scale(factor)
		Shape2.Scale(factor)
		Line1.Scale(factor)
		Line5.Scale(factor)
		Line8.Scale(factor)
		Line9.Scale(factor)
		Line10.Scale(factor)
		Line11.Scale(factor)
		Line12.Scale(factor)
	End Sub

	Private Sub PopulateForm()
		Try
			Dim act As Integer

			' Reads the Recipients row for the RecipID in Tag; with no row the sub exits and the
			' controls keep whatever they held before.
			Using rsR As ADORecordset = db.ExecuteQuery("SELECT * FROM Recipients WHERE RecipID=" & CInt(Me.Tag))
				With rsR
					If .EOF Then Exit Sub
					' After the name is loaded, the device panel is hidden for one reserved
					' account name. NotifyLevel picks its option button 1-based, so level 1
					' selects optLevel(0). Availability and NotifyOf are decoded by ShowAvail and
					' ShowNotifyOf.
					txtRecipName.Text = Trim$(.Fields("RecipName").Value)
					'Hide Device Assignment panel if default LockView App Responder account
					fraDevices.Visible = txtRecipName.Text <> "LockView App"

					'Notification Level
					optLevel(CShort(.Fields("NotifyLevel").Value) - 1).Value = True

					'Global checkbox
					chkGlobal.Checked = .Fields("Global").Value
					'OK Notes
					rtbNotes.Text = Trim$(.Fields("Notes").Value)
					'OK Shift availability
					ShowAvail(.Fields("Availability").Value)

					'What to Notify of
					ShowNotifyOf(.Fields("NotifyOf").Value)
				End With
			End Using

			'Assign devices (email, sms, voice)
			Using rsD As ADORecordset = db.ExecuteQuery("SELECT * FROM RecipDevice WHERE RecipID=" & CInt(Me.Tag))
				' Device rows are matched by DeviceType without regard to case; unknown types are
				' ignored, and a later row of the same type overwrites an earlier one.
				Do While Not rsD.EOF
					' DeviceActive is mapped to 1 or 0 to match the checkbox Value it is assigned
					' to and later compared with.
					act = If(CBool(rsD.Fields("DeviceActive").Value), 1, 0)
					Select Case UCase(rsD.Fields("DeviceType").Value)

						Case "Email".ToUpper
							chkEmail.Value = act
							txtEmail.Text = rsD.Fields("DeviceNumber").Value

						Case "SMS".ToUpper
							chkSMS.Value = act
							' SMS and voice numbers drop their first stored character, e.g. "x123"
							' shows as "123"; FormChanged applies the same offset when comparing.
							txtSMSnum.Text = Mid$(rsD.Fields("DeviceNumber").Value, 2)

						Case "Vox1".ToUpper
							chkVoice1.Value = act
							txtVoiceNum1.Text = Mid$(rsD.Fields("DeviceNumber").Value, 2)

						Case "Vox2".ToUpper
							chkVoice2.Value = act
							txtVoiceNum2.Text = Mid$(rsD.Fields("DeviceNumber").Value, 2)
					End Select
					rsD.MoveNext()
				Loop
			End Using

		Catch ex As Exception
			' Any error is shown modally, and the form is left with whatever was filled before the
			' failure.
			ModalMsgError(ex)
		End Try
	End Sub

	''' <summary>
	''' Each flag letter found anywhere in the string checks its box and its absence clears it, so
	''' order does not matter. For example, "OTX14" checks network, temperature and expired narcs
	''' with 14 days notice, and clears the rest.
	''' </summary>
	Private Sub ShowNotifyOf(ByVal [char] As String)

		If InStr(1, [char], "O") > 0 Then
			chkWantNetwork.Checked = True
		Else
			chkWantNetwork.Checked = False
		End If

		If InStr(1, [char], "Y") > 0 Then
			chkWantBattery.Checked = True
		Else
			chkWantBattery.Checked = False
		End If

		If InStr(1, [char], "T") > 0 Then
			chkWantTemp.Checked = True
		Else
			chkWantTemp.Checked = False
		End If

		If InStr(1, [char], "A") > 0 Then
			chkWantDoor.Checked = True
		Else
			chkWantDoor.Checked = False
		End If

		If InStr(1, [char], "F") > 0 Then
			chkWantEFI.Checked = True
		Else
			chkWantEFI.Checked = False
		End If

		If InStr(1, [char], "X") > 0 Then
			chkExpiredNarcs.Checked = True
			' Days notice is taken from the first run of two digits in the whole string. A single
			' digit such as "X7" gives no match, and the parse then throws to the caller.
			spinDaysNotice.Value = Decimal.Parse(System.Text.RegularExpressions.Regex.Match([char], "([0-9]{2})").ToString)
		Else
			chkExpiredNarcs.Checked = False
		End If

		If InStr(1, [char], "U") > 0 Then
			chkUnusualNarcUse.Checked = True
		Else
			chkUnusualNarcUse.Checked = False
		End If

		If InStr(1, [char], "M") > 0 Then
			chkUnaccountedFor.Checked = True
		Else
			chkUnaccountedFor.Checked = False
		End If

	End Sub

	''' <summary>
	''' Exit Function hands back the Boolean default False. Any difference from the stored rows
	''' returns True, as does a caught error.
	''' </summary>
	Private Function FormChanged() As Boolean
		Dim rs1 As New ADORecordset
		Dim rs2 As New ADORecordset
		Dim chk As Byte

		Try
			' Tag "x" has no stored row to compare, and Assign mode edits nothing held in these
			' tables, so both report no change.
			If CStr(Me.Tag) = "x" Then Exit Function
			If CStr(Me.Tag) = "Assign" Then Return False

			' Recipients fields are compared one at a time, and the first mismatch closes the
			' recordset and returns True.
			rs1.Open("SELECT * FROM Recipients WHERE RecipID=" & CInt(Me.Tag), db,
					 ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)

			With rs1
				If .EOF Then .Close() : Exit Function

				If Trim$(txtRecipName.Text) <> .Fields("RecipName").Value Then .Close() : Return True
				' Only checks that the option matching the stored level is still the selected one.
				If optLevel(CShort(.Fields("NotifyLevel").Value) - 1).Value = False Then .Close() : Return True
				If (chkGlobal.Value = VBRUN.CheckBoxConstants.vbChecked) <> .Fields("Global").Value Then .Close() : Return True
				If Trim$(rtbNotes.Text) <> .Fields("Notes").Value Then .Close() : Return True
				' Compares the stored availability with the string MakeAvailableString builds from
				' the current controls.
				If .Fields("Availability").Value <> MakeAvailableString() Then .Close() : Return True
				.Close()
			End With
			rs1 = Nothing

			rs2.Open("SELECT * FROM RecipDevice WHERE RecipID=" & CInt(Me.Tag), db,
					 ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)

			' Each device row compares its checkbox state and its number, with the same
			' first-character drop as PopulateForm. It also sets one bit in chk: Email 1, SMS 2,
			' Vox1 4, Vox2 8.
			Do While Not rs2.EOF
				Dim act As Integer = If(CBool(rs2.Fields("DeviceActive").Value), 1, 0)
				Select Case UCase(rs2.Fields("DeviceType").Value)
					Case "Email".ToUpper
						If chkEmail.Value <> act Or
							txtEmail.Text <> rs2.Fields("DeviceNumber").Value Then rs2.Close() : Return True
						chk = CByte(chk Or 1)

					Case "SMS".ToUpper
						If chkSMS.Value <> act Or
							txtSMSnum.Text <> Mid$(rs2.Fields("DeviceNumber").Value, 2) Then rs2.Close() : Return True
						chk = CByte(chk Or 2)

					Case "Vox1".ToUpper
						If chkVoice1.Value <> act Or
							txtVoiceNum1.Text <> Mid$(rs2.Fields("DeviceNumber").Value, 2) Then rs2.Close() : Return True
						chk = CByte(chk Or 4)

					Case "Vox2".ToUpper
						If chkVoice2.Value <> act Or
							txtVoiceNum2.Text <> Mid$(rs2.Fields("DeviceNumber").Value, 2) Then rs2.Close() : Return True
						chk = CByte(chk Or 8)
				End Select
				rs2.MoveNext()
			Loop
			' After the loop, chk records which device types had rows. A type with no row counts
			' as changed only if its box now holds non-blank text. For example, chk = 5 means
			' Email and Vox1 rows existed, so only the SMS and Vox2 boxes are tested.
			rs2.Close()
			rs2 = Nothing

			' make sure all 4 were handled-otherwise, something's changed
			If (chk And 1) = 0 Then If Trim$(txtEmail.Text) <> "" Then Return True
			If (chk And 2) = 0 Then If Trim$(txtSMSnum.Text) <> "" Then Return True
			If (chk And 4) = 0 Then If Trim$(txtVoiceNum1.Text) <> "" Then Return True
			If (chk And 8) = 0 Then If Trim$(txtVoiceNum2.Text) <> "" Then Return True

			Return False
		Catch ex As Exception
			' After the error is shown, control falls through to return True, so the form is
			' treated as changed.
			ModalMsgError(ex)
		End Try
		Return True
	End Function

	''' <summary>
	''' Clears all three lists but refills only the left one: lock names under the first option,
	''' otherwise non-deleted responders, with a globe icon for global ones.
	''' </summary>
	Private Sub RefreshLockRecipList()
		Dim sCriteria As String
		Dim ico As String
		Dim rs As ADORecordset

		sCriteria = ""
		ico = ""
		rs = New ADORecordset

		' empty lists
		lvLeft.ListItems.Clear()
		lvNoAlert.ListItems.Clear()
		lvAlert.ListItems.Clear()

		If optLockRecip(0).Value Then	 ' Locks
			sCriteria = "SELECT LockName FROM Locks WHERE LockType <> 'S' ORDER BY Lockname"
			rs.Open(sCriteria, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
			Do While Not rs.EOF
				lvLeft.ListItems.Add(, , rs.Fields("LockName").Value, , IconBlank)
				rs.MoveNext()
			Loop

		Else	 ' Responders
			sCriteria = "SELECT RecipID, RecipName, Global, NotifyLevel FROM Recipients" &
						" WHERE Deleted=0 ORDER BY Global, RecipName"
			rs.Open(sCriteria, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
			Do While Not rs.EOF
				If rs.Fields("Global").Value = True Then
					ico = IconGlobe
				Else
					ico = IconBlank
				End If

				' Responder items are keyed by RecipID plus "ID", so 12 gives "12ID". Their text
				' is the name followed by the level in brackets, e.g. "Name  (2)".
				lvLeft.ListItems.Add(, CStr(rs.Fields("RecipID").Value & "ID"),
					$"{rs.Fields("RecipName").Value}  ({rs.Fields("NotifyLevel").Value})", , ico)
				rs.MoveNext()
			Loop
		End If
		rs.Close()

		' Clears the default selection so no left-list item starts selected.
		If lvLeft.Visible AndAlso lvLeft.ListItems.Count > 0 Then lvLeft.SelectedItem.Selected = False

	End Sub

	''' <summary>
	''' Splits locks for one responder ID: lvAlert gets the locks the responder is alerted for, and
	''' lvNoAlert gets the rest.
	''' </summary>
	Private Sub FillRightListsWithLocks(ByVal rid As Integer)
		Dim sCriteria As String
		Dim rs1 As ADORecordset
		Dim rs2 As ADORecordset
		Dim isGlobal As Boolean

		rs1 = New ADORecordset
		rs2 = New ADORecordset

		lvAlert.ListItems.Clear()
		lvNoAlert.ListItems.Clear()

		' first check for global
		sCriteria = $"SELECT Count(RecipID) FROM Recipients WHERE RecipID = {rid} AND Global = 1"

		' A global responder is alerted for every non-'S' lock, so lvAlert gets all of them and
		' lvNoAlert stays empty.
		If Utility.GetSqlScalar(sCriteria) > 0 Then
			isGlobal = True
			' this is a global responder
			sCriteria = "Select LockSN, Lockname FROM Locks WHERE LockType <> 'S'"
		Else
			isGlobal = False
			' Otherwise lvAlert holds the locks linked through LockRecip to this responder,
			' counted only while the responder is not deleted.
			sCriteria = $"Select LockSN, Lockname FROM Locks WHERE LockSN IN(" &
			$"Select LockSN FROM LockRecip AS LR, Recipients AS R " &
			$"WHERE LR.RecipID = {rid} AND LR.RecipID = R.RecipID AND R.Deleted = 0)" &
			$" AND LockType <> 'S' ORDER BY Lockname"
		End If

		rs1.Open(sCriteria, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
		Do While Not rs1.EOF
			lvAlert.ListItems.Add(, , rs1.Fields("Lockname").Value, , IconBlank)
			rs1.MoveNext()
		Loop
		rs1.Close()

		If Not isGlobal Then
			' Uses the same subquery as the lvAlert query with NOT IN, so the two lists split the
			' non-'S' locks between them.
			sCriteria = $"Select Lockname FROM Locks WHERE LockSN NOT IN (" &
			$"Select LockSN FROM LockRecip AS LR, Recipients AS R " &
			$"WHERE LR.RecipID = {rid} AND LR.RecipID = R.RecipID AND R.Deleted = 0)" &
			$" AND LockType <> 'S' ORDER BY Lockname"

			rs2.Open(sCriteria, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
			Do While Not rs2.EOF
				lvNoAlert.ListItems.Add(, , rs2.Fields("lockname").Value, , IconBlank)
				rs2.MoveNext()
			Loop
			rs2.Close()
		End If

		' Clears the default first-item selection in each filled list.
		If lvAlert.ListItems.Count > 0 Then lvAlert.SelectedItem.Selected = False
		If lvNoAlert.ListItems.Count > 0 Then lvNoAlert.SelectedItem.Selected = False

	End Sub

#End Region

End Class
