Imports DorteTia.VB6Library
Imports Microsoft.VisualBasic.PowerPacks

Partial Class eLock2_frmLockUser
	Inherits DorteTia.VB6Library.VB6Form

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponentPart4()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(eLock2_frmLockUser))
    Me.lbl11.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lbl11.Location = New System.Drawing.Point(26, 10)
    Me.lbl11.Name = "lbl11"
    Me.lbl11.Size = New System.Drawing.Size(91, 13)
    Me.lbl11.TabIndex = 74
    Me.lbl11.Text = "Total Users:"
    Me.lbl11.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.lblLeft.BackColor = System.Drawing.SystemColors.Control
    Me.lblLeft.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vb6BKTransparent
    Me.lblLeft.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLeft.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblLeft.Location = New System.Drawing.Point(18, 46)
    Me.lblLeft.Name = "lblLeft"
    Me.lblLeft.Size = New System.Drawing.Size(145, 17)
    Me.lblLeft.TabIndex = 37
    Me.lblLeft.Text = "User Name:"
    Me.lblLeft.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblNoAccess.BackColor = System.Drawing.SystemColors.Control
    Me.lblNoAccess.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vb6BKTransparent
    Me.lblNoAccess.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNoAccess.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblNoAccess.Location = New System.Drawing.Point(220, 30)
    Me.lblNoAccess.Name = "lblNoAccess"
    Me.lblNoAccess.Size = New System.Drawing.Size(203, 29)
    Me.lblNoAccess.TabIndex = 39
    Me.lblNoAccess.Text = "Users/Groups who DO NOT have access to the Selected Lock:"
    Me.lblNoAccess.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblAccess.BackColor = System.Drawing.SystemColors.Control
    Me.lblAccess.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vb6BKTransparent
    Me.lblAccess.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblAccess.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblAccess.Location = New System.Drawing.Point(456, 30)
    Me.lblAccess.Name = "lblAccess"
    Me.lblAccess.Size = New System.Drawing.Size(191, 29)
    Me.lblAccess.TabIndex = 38
    Me.lblAccess.Text = "Locks Selected User has Access to:"
    Me.lblAccess.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.SSTab1_TabPage2_ShapeContainer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.SSTab1_TabPage2_ShapeContainer.Location = New System.Drawing.Point(0, 0)
    Me.SSTab1_TabPage2_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
    Me.SSTab1_TabPage2_ShapeContainer.Name = "SSTab1_TabPage2_ShapeContainer"
    Me.SSTab1_TabPage2_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape2, Me.Shape1})
    Me.SSTab1_TabPage2_ShapeContainer.Size = New System.Drawing.Size(663, 579)
    Me.SSTab1_TabPage2_ShapeContainer.TabIndex = 189
    Me.SSTab1_TabPage2_ShapeContainer.TabStop = False
    Me.Shape2.BackColor = System.Drawing.SystemColors.Window
    Me.Shape2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.Shape2.BorderWidth = 6
    Me.Shape2.Location = New System.Drawing.Point(456, 62)
    Me.Shape2.Name = "Shape2"
    Me.Shape2.Size = New System.Drawing.Size(182, 352)
    Me.Shape1.BackColor = System.Drawing.SystemColors.Window
    Me.Shape1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.Shape1.BorderWidth = 6
    Me.Shape1.Location = New System.Drawing.Point(218, 62)
    Me.Shape1.Name = "Shape1"
    Me.Shape1.Size = New System.Drawing.Size(182, 352)
    Me.SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
    Me.SSTab1_TabPage3.Controls.Add(Me.optRes)
    Me.SSTab1_TabPage3.Controls.Add(Me.lblUsers)
    Me.SSTab1_TabPage3.Controls.Add(Me.Label24)
    Me.SSTab1_TabPage3.Controls.Add(Me.Label23)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdShowGroupUsers)
    Me.SSTab1_TabPage3.Controls.Add(Me.txtGroupname)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdGroupOK)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdGroupCancel)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdAddGroup)
    Me.SSTab1_TabPage3.Controls.Add(Me.lstGroupEdit)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdDeleteGroup)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdEditGroup)
    Me.SSTab1_TabPage3.Controls.Add(Me.optNoRes)
    Me.SSTab1_TabPage3.Controls.Add(Me.fraGroupRestrict)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdPrintGroupUsers)
    Me.SSTab1_TabPage3.Controls.Add(Me.cmdAssign)
    Me.SSTab1_TabPage3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.SSTab1_TabPage3.Location = New System.Drawing.Point(4, 26)
    Me.SSTab1_TabPage3.Name = "SSTab1_TabPage3"
    Me.SSTab1_TabPage3.Size = New System.Drawing.Size(663, 579)
    Me.SSTab1_TabPage3.TabIndex = 3
    Me.SSTab1_TabPage3.Text = "Group Editor"
    Me.optRes.BackColor = System.Drawing.SystemColors.Control
    Me.optRes.Enabled = False
    Me.optRes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optRes.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optRes.Location = New System.Drawing.Point(284, 40)
    Me.optRes.Name = "optRes"
    Me.optRes.Size = New System.Drawing.Size(163, 17)
    Me.optRes.TabIndex = 54
    Me.optRes.TabStop = True
    Me.optRes.Text = "Restrict by Day/Time"
    Me.optRes.UseVisualStyleBackColor = False
    Me.lblUsers.BackColor = System.Drawing.SystemColors.Control
    Me.lblUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblUsers.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblUsers.Location = New System.Drawing.Point(8, 4)
    Me.lblUsers.Name = "lblUsers"
    Me.lblUsers.Size = New System.Drawing.Size(225, 17)
    Me.lblUsers.TabIndex = 68
    Me.lblUsers.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.Label24.BackColor = System.Drawing.SystemColors.Control
    Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label24.Location = New System.Drawing.Point(114, 24)
    Me.Label24.Name = "Label24"
    Me.Label24.Size = New System.Drawing.Size(83, 15)
    Me.Label24.TabIndex = 115
    Me.Label24.Text = "Groups:"
    Me.Label23.BackColor = System.Drawing.SystemColors.Control
    Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label23.Location = New System.Drawing.Point(14, 336)
    Me.Label23.Name = "Label23"
    Me.Label23.Size = New System.Drawing.Size(83, 15)
    Me.Label23.TabIndex = 116
    Me.Label23.Text = "Group Name:"
    Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.cmdShowGroupUsers.BackColor = System.Drawing.SystemColors.Control
    Me.cmdShowGroupUsers.Enabled = False
    Me.cmdShowGroupUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdShowGroupUsers.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdShowGroupUsers.Location = New System.Drawing.Point(12, 244)
    Me.cmdShowGroupUsers.Name = "cmdShowGroupUsers"
    Me.cmdShowGroupUsers.Size = New System.Drawing.Size(80, 21)
    Me.cmdShowGroupUsers.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
    Me.cmdShowGroupUsers.TabIndex = 46
    Me.cmdShowGroupUsers.Text = "Show Users"
    Me.ToolTip1.SetToolTip(Me.cmdShowGroupUsers, "Click here to see which users are assigned to this group")
    Me.cmdShowGroupUsers.UseVisualStyleBackColor = False
    Me.cmdShowGroupUsers.Visible = False
    Me.txtGroupname.Enabled = False
    Me.txtGroupname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtGroupname.ForeColor = System.Drawing.SystemColors.ControlText
    Me.txtGroupname.Location = New System.Drawing.Point(102, 334)
    Me.txtGroupname.MaxLength = 16
    Me.txtGroupname.Name = "txtGroupname"
    Me.txtGroupname.Size = New System.Drawing.Size(139, 21)
    Me.txtGroupname.TabIndex = 47
    Me.cmdGroupOK.BackColor = System.Drawing.SystemColors.Control
    Me.cmdGroupOK.Enabled = False
    Me.cmdGroupOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdGroupOK.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdGroupOK.Location = New System.Drawing.Point(412, 380)
    Me.cmdGroupOK.Name = "cmdGroupOK"
    Me.cmdGroupOK.Size = New System.Drawing.Size(65, 25)
    Me.cmdGroupOK.TabIndex = 48
    Me.cmdGroupOK.Text = "Save"
    Me.cmdGroupOK.UseVisualStyleBackColor = False
    Me.cmdGroupCancel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdGroupCancel.Enabled = False
    Me.cmdGroupCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdGroupCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdGroupCancel.Location = New System.Drawing.Point(550, 380)
    Me.cmdGroupCancel.Name = "cmdGroupCancel"
    Me.cmdGroupCancel.Size = New System.Drawing.Size(65, 25)
    Me.cmdGroupCancel.TabIndex = 49
    Me.cmdGroupCancel.Text = "Cancel"
    Me.cmdGroupCancel.UseVisualStyleBackColor = False
    Me.cmdAddGroup.BackColor = System.Drawing.SystemColors.Control
    Me.cmdAddGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdAddGroup.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdAddGroup.Location = New System.Drawing.Point(8, 56)
    Me.cmdAddGroup.Name = "cmdAddGroup"
    Me.cmdAddGroup.Size = New System.Drawing.Size(89, 25)
    Me.cmdAddGroup.TabIndex = 50
    Me.cmdAddGroup.Text = "Add Group"
    Me.cmdAddGroup.UseVisualStyleBackColor = False
    Me.lstGroupEdit.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lstGroupEdit.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lstGroupEdit.ItemHeight = 16
    Me.lstGroupEdit.Location = New System.Drawing.Point(104, 44)
    Me.lstGroupEdit.Name = "lstGroupEdit"
    Me.lstGroupEdit.Size = New System.Drawing.Size(135, 276)
    Me.lstGroupEdit.Sorted = True
    Me.lstGroupEdit.TabIndex = 51
    Me.cmdDeleteGroup.BackColor = System.Drawing.SystemColors.Control
    Me.cmdDeleteGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdDeleteGroup.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdDeleteGroup.Location = New System.Drawing.Point(8, 136)
    Me.cmdDeleteGroup.Name = "cmdDeleteGroup"
    Me.cmdDeleteGroup.Size = New System.Drawing.Size(89, 25)
    Me.cmdDeleteGroup.TabIndex = 52
    Me.cmdDeleteGroup.Text = "Delete Group"
    Me.cmdDeleteGroup.UseVisualStyleBackColor = False
    Me.cmdEditGroup.BackColor = System.Drawing.SystemColors.Control
    Me.cmdEditGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdEditGroup.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdEditGroup.Location = New System.Drawing.Point(8, 96)
    Me.cmdEditGroup.Name = "cmdEditGroup"
    Me.cmdEditGroup.Size = New System.Drawing.Size(89, 25)
    Me.cmdEditGroup.TabIndex = 53
    Me.cmdEditGroup.Text = "Edit Group"
    Me.cmdEditGroup.UseVisualStyleBackColor = False
    Me.optNoRes.BackColor = System.Drawing.SystemColors.Control
    Me.optNoRes.Enabled = False
    Me.optNoRes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.optNoRes.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optNoRes.Location = New System.Drawing.Point(284, 16)
    Me.optNoRes.Name = "optNoRes"
    Me.optNoRes.Size = New System.Drawing.Size(113, 17)
    Me.optNoRes.TabIndex = 55
    Me.optNoRes.TabStop = True
    Me.optNoRes.Text = NoRestrictions
    Me.optNoRes.UseVisualStyleBackColor = False
    Me.fraGroupRestrict.BackColor = System.Drawing.SystemColors.Control
    Me.fraGroupRestrict.Controls.Add(Me.cmdChkAllDay)
    Me.fraGroupRestrict.Controls.Add(Me.cmdChkAllTimes)
    Me.fraGroupRestrict.Controls.Add(Me.txtToTime_000)
    Me.fraGroupRestrict.Controls.Add(Me.txtFromTime_000)
    Me.fraGroupRestrict.Controls.Add(Me.cmbFromTime_000)
    Me.fraGroupRestrict.Controls.Add(Me.chkSetTime_000)
    Me.fraGroupRestrict.Controls.Add(Me.cmbToTime_000)
    Me.fraGroupRestrict.Controls.Add(Me.chkAllDay_000)
    Me.fraGroupRestrict.Controls.Add(Me.lblDayAfter_000)
    Me.fraGroupRestrict.Controls.Add(Me.lbl26)
    Me.fraGroupRestrict.Controls.Add(Me.lbl25)
    Me.fraGroupRestrict.Controls.Add(Me.lbl23)
    Me.fraGroupRestrict.Controls.Add(Me.lbl24)
    Me.fraGroupRestrict.Controls.Add(Me.lblNotAvail_000)
    Me.fraGroupRestrict.Controls.Add(Me.fraGroupRestrict_ShapeContainer)
    Me.fraGroupRestrict.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraGroupRestrict.ForeColor = System.Drawing.SystemColors.ControlText
    Me.fraGroupRestrict.Location = New System.Drawing.Point(256, 40)
    Me.fraGroupRestrict.Name = "fraGroupRestrict"
    Me.fraGroupRestrict.Size = New System.Drawing.Size(373, 285)
    Me.fraGroupRestrict.TabIndex = 56
    Me.fraGroupRestrict.TabStop = False
    Me.cmdChkAllDay.BackColor = System.Drawing.SystemColors.Control
    Me.cmdChkAllDay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdChkAllDay.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdChkAllDay.Location = New System.Drawing.Point(256, 260)
    Me.cmdChkAllDay.Name = "cmdChkAllDay"
    Me.cmdChkAllDay.Size = New System.Drawing.Size(108, 20)
    Me.cmdChkAllDay.TabIndex = 114
    Me.cmdChkAllDay.Text = "Select / Clear All"
    Me.cmdChkAllDay.UseVisualStyleBackColor = False
    Me.cmdChkAllTimes.BackColor = System.Drawing.SystemColors.Control
    Me.cmdChkAllTimes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdChkAllTimes.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdChkAllTimes.Location = New System.Drawing.Point(10, 260)
    Me.cmdChkAllTimes.Name = "cmdChkAllTimes"
    Me.cmdChkAllTimes.Size = New System.Drawing.Size(108, 20)
    Me.cmdChkAllTimes.TabIndex = 113
    Me.cmdChkAllTimes.Text = "Select / Clear All"
    Me.cmdChkAllTimes.UseVisualStyleBackColor = False
    Me.txtToTime_000.AllowPromptAsInput = False
    Me.txtToTime_000.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vb6NoBorder
    Me.txtToTime_000.Enabled = False
    Me.txtToTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtToTime_000.Format = "hh:mm AM/PM"
    Me.txtToTime_000.HideSelection = False
    Me.txtToTime_000.Location = New System.Drawing.Point(204, 35)
    Me.txtToTime_000.Mask = "##:## ??"
    Me.txtToTime_000.Name = "txtToTime_000"
    Me.txtToTime_000.ResetOnPrompt = False
    Me.txtToTime_000.ResetOnSpace = False
    Me.txtToTime_000.Size = New System.Drawing.Size(59, 14)
    Me.txtToTime_000.TabIndex = 60
    Me.txtToTime_000.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
    Me.txtToTime_000.Visible = False
    Me.txtFromTime_000.AllowPromptAsInput = False
    Me.txtFromTime_000.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vb6NoBorder
    Me.txtFromTime_000.Enabled = False
    Me.txtFromTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFromTime_000.Format = "hh:mm AM/PM"
    Me.txtFromTime_000.HideSelection = False
    Me.txtFromTime_000.Location = New System.Drawing.Point(114, 35)
    Me.txtFromTime_000.Mask = "##:## ??"
    Me.txtFromTime_000.Name = "txtFromTime_000"
    Me.txtFromTime_000.ResetOnPrompt = False
    Me.txtFromTime_000.ResetOnSpace = False
    Me.txtFromTime_000.Size = New System.Drawing.Size(59, 14)
    Me.txtFromTime_000.TabIndex = 58
    Me.txtFromTime_000.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
    Me.txtFromTime_000.Visible = False
    Me.cmbFromTime_000.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbFromTime_000.Enabled = False
    Me.cmbFromTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbFromTime_000.ItemDataValues = resources.GetString("cmbFromTime_000.ItemDataValues")
    Me.cmbFromTime_000.Location = New System.Drawing.Point(110, 32)
    Me.cmbFromTime_000.Name = "cmbFromTime_000"
    Me.cmbFromTime_000.Size = New System.Drawing.Size(81, 21)
    Me.cmbFromTime_000.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
    Me.cmbFromTime_000.TabIndex = 59
    Me.cmbFromTime_000.TabStop = False
    Me.cmbFromTime_000.Visible = False
    Me.chkSetTime_000.BackColor = System.Drawing.SystemColors.Control
    Me.chkSetTime_000.Enabled = False
    Me.chkSetTime_000.Font = New System.Drawing.Font("Tahoma", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkSetTime_000.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkSetTime_000.Location = New System.Drawing.Point(8, 32)
    Me.chkSetTime_000.Name = "chkSetTime_000"
    Me.chkSetTime_000.Size = New System.Drawing.Size(98, 23)
    Me.chkSetTime_000.TabIndex = 57
    Me.chkSetTime_000.Text = "Sunday"
    Me.chkSetTime_000.UseVisualStyleBackColor = False
    Me.cmbToTime_000.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbToTime_000.Enabled = False
    Me.cmbToTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbToTime_000.ItemDataValues = resources.GetString("cmbToTime_000.ItemDataValues")
    Me.cmbToTime_000.Location = New System.Drawing.Point(200, 32)
    Me.cmbToTime_000.Name = "cmbToTime_000"
    Me.cmbToTime_000.Size = New System.Drawing.Size(81, 21)
    Me.cmbToTime_000.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
    Me.cmbToTime_000.TabIndex = 61
    Me.cmbToTime_000.TabStop = False
    Me.cmbToTime_000.Visible = False
    Me.chkAllDay_000.BackColor = System.Drawing.SystemColors.Control
    Me.chkAllDay_000.Enabled = False
    Me.chkAllDay_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkAllDay_000.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkAllDay_000.Location = New System.Drawing.Point(326, 32)
    Me.chkAllDay_000.Name = "chkAllDay_000"
    Me.chkAllDay_000.Size = New System.Drawing.Size(17, 25)
    Me.chkAllDay_000.TabIndex = 62
    Me.ToolTip1.SetToolTip(Me.chkAllDay_000, "No Restrictions - All Day Access")
    Me.chkAllDay_000.UseVisualStyleBackColor = False
    Me.lblDayAfter_000.BackColor = System.Drawing.SystemColors.Control
    Me.lblDayAfter_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblDayAfter_000.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblDayAfter_000.Location = New System.Drawing.Point(281, 35)
    Me.lblDayAfter_000.Name = "lblDayAfter_000"
    Me.lblDayAfter_000.Size = New System.Drawing.Size(41, 17)
    Me.lblDayAfter_000.TabIndex = 72
    Me.lblDayAfter_000.Text = "(MON)"
    Me.lblDayAfter_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblDayAfter_000.Visible = False
    Me.lbl26.BackColor = System.Drawing.SystemColors.Control
    Me.lbl26.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vb6BKTransparent
    Me.lbl26.Enabled = False
    Me.lbl26.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl26.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lbl26.Location = New System.Drawing.Point(200, 16)
    Me.lbl26.Name = "lbl26"
    Me.lbl26.Size = New System.Drawing.Size(81, 17)
    Me.lbl26.TabIndex = 67
    Me.lbl26.Text = "To"
    Me.lbl26.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lbl25.BackColor = System.Drawing.SystemColors.Control
    Me.lbl25.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vb6BKTransparent
    Me.lbl25.Enabled = False
    Me.lbl25.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl25.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lbl25.Location = New System.Drawing.Point(112, 16)
    Me.lbl25.Name = "lbl25"
    Me.lbl25.Size = New System.Drawing.Size(81, 17)
    Me.lbl25.TabIndex = 66
    Me.lbl25.Text = "From"
    Me.lbl25.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lbl23.BackColor = System.Drawing.SystemColors.Control
    Me.lbl23.Enabled = False
    Me.lbl23.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl23.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lbl23.Location = New System.Drawing.Point(8, 16)
    Me.lbl23.Name = "lbl23"
    Me.lbl23.Size = New System.Drawing.Size(109, 17)
    Me.lbl23.TabIndex = 65
    Me.lbl23.Text = "Allow These Days"
    Me.lbl24.AutoSize = True
    Me.lbl24.BackColor = System.Drawing.SystemColors.Control
    Me.lbl24.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vb6BKTransparent
    Me.lbl24.Enabled = False
    Me.lbl24.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl24.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lbl24.Location = New System.Drawing.Point(292, 16)
    Me.lbl24.Name = "lbl24"
    Me.lbl24.Size = New System.Drawing.Size(79, 13)
    Me.lbl24.TabIndex = 64
    Me.lbl24.Text = "Allow All Day"
    Me.lbl24.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblNotAvail_000.BackColor = System.Drawing.SystemColors.Control
    Me.lblNotAvail_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vb6BKTransparent
    Me.lblNotAvail_000.Enabled = False
    Me.lblNotAvail_000.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNotAvail_000.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblNotAvail_000.Location = New System.Drawing.Point(112, 35)
    Me.lblNotAvail_000.Name = "lblNotAvail_000"
    Me.lblNotAvail_000.Size = New System.Drawing.Size(169, 17)
    Me.lblNotAvail_000.TabIndex = 63
    Me.lblNotAvail_000.Text = NoAccess
    Me.lblNotAvail_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblNotAvail_000.Visible = False
    Me.fraGroupRestrict_ShapeContainer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraGroupRestrict_ShapeContainer.Location = New System.Drawing.Point(3, 16)
    Me.fraGroupRestrict_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
    Me.fraGroupRestrict_ShapeContainer.Name = "fraGroupRestrict_ShapeContainer"
    Me.fraGroupRestrict_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LinePRIRALIX_000})
    Me.fraGroupRestrict_ShapeContainer.Size = New System.Drawing.Size(367, 266)
    Me.fraGroupRestrict_ShapeContainer.TabIndex = 115
    Me.fraGroupRestrict_ShapeContainer.TabStop = False
    Me.LinePRIRALIX_000.BorderColor = System.Drawing.Color.Gray
    Me.LinePRIRALIX_000.Name = "LinePRIRALIX_000"
    Me.LinePRIRALIX_000.X1_ = 8
    Me.LinePRIRALIX_000.X2_ = 358
    Me.LinePRIRALIX_000.Y1_ = 44
    Me.LinePRIRALIX_000.Y2_ = 44
    Me.cmdPrintGroupUsers.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPrintGroupUsers.Enabled = False
    Me.cmdPrintGroupUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdPrintGroupUsers.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdPrintGroupUsers.Location = New System.Drawing.Point(12, 280)
    Me.cmdPrintGroupUsers.Name = "cmdPrintGroupUsers"
    Me.cmdPrintGroupUsers.Size = New System.Drawing.Size(80, 21)
    Me.cmdPrintGroupUsers.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
    Me.cmdPrintGroupUsers.TabIndex = 150
    Me.cmdPrintGroupUsers.Text = "Print Group"
    Me.ToolTip1.SetToolTip(Me.cmdPrintGroupUsers, "Click here to see which users are assigned to this group")
    Me.cmdPrintGroupUsers.UseVisualStyleBackColor = False
    Me.cmdPrintGroupUsers.Visible = False
    Me.cmdAssign.BackColor = System.Drawing.SystemColors.Control
    Me.cmdAssign.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdAssign.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdAssign.Location = New System.Drawing.Point(120, 372)
    Me.cmdAssign.Name = "cmdAssign"
    Me.cmdAssign.Size = New System.Drawing.Size(103, 39)
    Me.cmdAssign.TabIndex = 153
    Me.cmdAssign.Text = "User / Group Assignment"
    Me.cmdAssign.UseVisualStyleBackColor = False
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(673, 645)
    Me.Controls.Add(Me.cmdRefresh)
    Me.Controls.Add(Me.cmdReport)
    Me.Controls.Add(Me.cmdClose)
    Me.Controls.Add(Me.SSTab1)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(-3, 1)
    Me.MDIChild = True
    Me.Name = "eLock2_frmLockUser"
    Me.ScaleHeight = 19350.0!
    Me.ScaleMode = DorteTia.VB6Library.VBRUN.ScaleModeConstants.vbUser
    Me.ScaleWidth = 13799.97!
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Lock / User Editor"
    CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SSTab1.ResumeLayout(false)
    Me.SSTab1_TabPage0.ResumeLayout(false)
    Me.SSTab1_TabPage0.PerformLayout
    CType(Me.chkFCUser.Properties,System.ComponentModel.ISupportInitialize).EndInit
    Me.fraAccessTypeUser.ResumeLayout(false)
    CType(Me.chk33B.Properties,System.ComponentModel.ISupportInitialize).EndInit
    Me.fraDual.ResumeLayout(false)
    Me.fraDual.PerformLayout
    Me.SSTab1_TabPage1.ResumeLayout(false)
    Me.SSTab1_TabPage1.PerformLayout
    Me.fraLockVolt.ResumeLayout(false)
    Me.fraLockVolt.PerformLayout
    CType(Me.chkAutoDST.Properties,System.ComponentModel.ISupportInitialize).EndInit
    Me.fraNoLowPwr.ResumeLayout(false)
    Me.fraCmd.ResumeLayout(false)
    Me.fraInSync.ResumeLayout(false)
    Me.fraInSync.PerformLayout
    Me.fraSnapCmb.ResumeLayout(false)
    Me.fraSnapCmb.PerformLayout
    Me.fraLockName.ResumeLayout(false)
    Me.fraLockName.PerformLayout
    Me.fraTimeSpecific.ResumeLayout(false)
    Me.fraTimeSpecific.PerformLayout
    Me.fraNugentOrSRVSpecific.ResumeLayout(false)
    Me.fraNugentOrSRVSpecific.PerformLayout
    Me.fraCombo.ResumeLayout(false)
    Me.fraAccessTypeLock.ResumeLayout(false)
    Me.fraSOAlarmShake.ResumeLayout(false)
    Me.SSTab1_TabPage2.ResumeLayout(false)
    Me.SSTab1_TabPage2.PerformLayout
    Me.fraARbottom.ResumeLayout(false)
    Me.fraARbottom.PerformLayout
    CType(Me.rtbARCompleted,System.ComponentModel.ISupportInitialize).EndInit
    Me.SSTab1_TabPage3.ResumeLayout(false)
    Me.SSTab1_TabPage3.PerformLayout
    Me.fraGroupRestrict.ResumeLayout(false)
    Me.fraGroupRestrict.PerformLayout
    Me.ResumeLayout(false)

End Sub

End Class
