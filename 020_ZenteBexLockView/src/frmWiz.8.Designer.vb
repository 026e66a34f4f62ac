Partial Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWiz))
        Me.fraLAN.TabIndex = 60
        Me.fraLAN.TabStop = False
        Me.fraLAN.Text = "Networked eLock Scheduler"
        Me.txtLanTimeMM_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLanTimeMM_000.Location = New System.Drawing.Point(138, 16)
        Me.txtLanTimeMM_000.MaxLength = 2
        Me.txtLanTimeMM_000.Name = "txtLanTimeMM_000"
        Me.txtLanTimeMM_000.Size = New System.Drawing.Size(21, 20)
        Me.txtLanTimeMM_000.TabIndex = 62
        Me.txtLanTimeMM_000.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtLanTimeHH_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLanTimeHH_000.Location = New System.Drawing.Point(108, 16)
        Me.txtLanTimeHH_000.MaxLength = 2
        Me.txtLanTimeHH_000.Name = "txtLanTimeHH_000"
        Me.txtLanTimeHH_000.Size = New System.Drawing.Size(21, 20)
        Me.txtLanTimeHH_000.TabIndex = 61
        Me.txtLanTimeHH_000.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lblLanTimes_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanTimes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanTimes_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanTimes_000.Location = New System.Drawing.Point(7, 20)
        Me.lblLanTimes_000.Name = "lblLanTimes_000"
        Me.lblLanTimes_000.Size = New System.Drawing.Size(100, 13)
        Me.lblLanTimes_000.TabIndex = 65
        Me.lblLanTimes_000.Text = "Update Interval:"
        Me.lblLanMins_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanMins_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanMins_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanMins_000.Location = New System.Drawing.Point(168, 20)
        Me.lblLanMins_000.Name = "lblLanMins_000"
        Me.lblLanMins_000.Size = New System.Drawing.Size(59, 13)
        Me.lblLanMins_000.TabIndex = 64
        Me.lblLanMins_000.Text = "hh:mm"
        Me.lblC_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblC_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblC_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblC_000.Location = New System.Drawing.Point(132, 18)
        Me.lblC_000.Name = "lblC_000"
        Me.lblC_000.Size = New System.Drawing.Size(2, 17)
        Me.lblC_000.TabIndex = 63
        Me.lblC_000.Text = ":"
        Me.lblLanHead.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanHead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanHead.Location = New System.Drawing.Point(66, 36)
        Me.lblLanHead.Name = "lblLanHead"
        Me.lblLanHead.Size = New System.Drawing.Size(463, 35)
        Me.lblLanHead.TabIndex = 59
        Me.lblLanHead.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLanFoot.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanFoot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanFoot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanFoot.Location = New System.Drawing.Point(96, 266)
        Me.lblLanFoot.Name = "lblLanFoot"
        Me.lblLanFoot.Size = New System.Drawing.Size(405, 47)
        Me.lblLanFoot.TabIndex = 58
        Me.lblLanFoot.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.fraPRIRALIX.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraPRIRALIX.BackColor = System.Drawing.SystemColors.Control
        Me.fraPRIRALIX.Controls.Add(Me.optGroup)
        Me.fraPRIRALIX.Controls.Add(Me.rtbTBRhead)
        Me.fraPRIRALIX.Controls.Add(Me.optRes)
        Me.fraPRIRALIX.Controls.Add(Me.fraAvail)
        Me.fraPRIRALIX.Controls.Add(Me.optNoRes)
        Me.fraPRIRALIX.Controls.Add(Me.fraGroup)
        Me.fraPRIRALIX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPRIRALIX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPRIRALIX.Location = New System.Drawing.Point(4, 32)
        Me.fraPRIRALIX.Name = "fraPRIRALIX"
        Me.fraPRIRALIX.Size = New System.Drawing.Size(613, 361)
        Me.fraPRIRALIX.TabIndex = 37
        Me.optGroup.BackColor = System.Drawing.SystemColors.Control
        Me.optGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optGroup.Location = New System.Drawing.Point(22, 76)
        Me.optGroup.Name = "optGroup"
        Me.optGroup.Size = New System.Drawing.Size(134, 17)
        Me.optGroup.TabIndex = 88
        Me.optGroup.TabStop = True
        Me.optGroup.Text = "Member of a Group"
        Me.optGroup.UseVisualStyleBackColor = False
        Me.rtbTBRhead.Appearance = CType(0, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.rtbTBRhead.BackColor = System.Drawing.SystemColors.Control
        Me.rtbTBRhead.BulletIndent = 0.0!
        Me.rtbTBRhead.EnableAutoDragDrop = True
        Me.rtbTBRhead.Enabled = False
        Me.rtbTBRhead.FileName = Nothing
        Me.rtbTBRhead.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbTBRhead.Location = New System.Drawing.Point(84, 10)
        Me.rtbTBRhead.Name = "rtbTBRhead"
        Me.rtbTBRhead.OLEDragMode = CType(1, DorteTia.VB6Library.VBRUN.OLEDragConstants)
        Me.rtbTBRhead.OLEDropMode = CType(2, DorteTia.VB6Library.VBRUN.OLEDropConstants)
        Me.rtbTBRhead.ReadOnly = True
        Me.rtbTBRhead.RightMargin = 0.0!
        Me.rtbTBRhead.ScrollBars = CType(3, DorteTia.VB6Library.RichTextLib.ScrollBarsConstants)
        Me.rtbTBRhead.Size = New System.Drawing.Size(421, 21)
        Me.rtbTBRhead.TabIndex = 157
        Me.rtbTBRhead.TabStop = False
        Me.rtbTBRhead.Text = ""
        Me.optRes.BackColor = System.Drawing.SystemColors.Control
        Me.optRes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optRes.Location = New System.Drawing.Point(202, 46)
        Me.optRes.Name = "optRes"
        Me.optRes.Size = New System.Drawing.Size(153, 17)
        Me.optRes.TabIndex = 89
        Me.optRes.TabStop = True
        Me.optRes.Text = "Individual Restrictions"
        Me.optRes.UseVisualStyleBackColor = False
        Me.fraAvail.BackColor = System.Drawing.SystemColors.Control
        Me.fraAvail.Controls.Add(Me.txtFromTime_002)
        Me.fraAvail.Controls.Add(Me.txtToTime_004)
        Me.fraAvail.Controls.Add(Me.txtToTime_006)
        Me.fraAvail.Controls.Add(Me.txtFromTime_006)
        Me.fraAvail.Controls.Add(Me.txtToTime_005)
        Me.fraAvail.Controls.Add(Me.txtFromTime_005)
        Me.fraAvail.Controls.Add(Me.txtFromTime_004)
        Me.fraAvail.Controls.Add(Me.txtToTime_003)
        Me.fraAvail.Controls.Add(Me.txtFromTime_003)
        Me.fraAvail.Controls.Add(Me.txtToTime_002)
        Me.fraAvail.Controls.Add(Me.txtToTime_001)
        Me.fraAvail.Controls.Add(Me.txtFromTime_001)
        Me.fraAvail.Controls.Add(Me.txtToTime_000)
        Me.fraAvail.Controls.Add(Me.txtFromTime_000)
        Me.fraAvail.Controls.Add(Me.cmdChkAllTimes)
        Me.fraAvail.Controls.Add(Me.cmdChkAllDay)
        Me.fraAvail.Controls.Add(Me.chkAllDay_006)
        Me.fraAvail.Controls.Add(Me.chkAllDay_005)
        Me.fraAvail.Controls.Add(Me.chkAllDay_004)
        Me.fraAvail.Controls.Add(Me.chkAllDay_003)
        Me.fraAvail.Controls.Add(Me.chkAllDay_002)
        Me.fraAvail.Controls.Add(Me.chkAllDay_001)
        Me.fraAvail.Controls.Add(Me.chkAllDay_000)
        Me.fraAvail.Controls.Add(Me.chkSetTime_000)
        Me.fraAvail.Controls.Add(Me.chkSetTime_001)
        Me.fraAvail.Controls.Add(Me.chkSetTime_002)
        Me.fraAvail.Controls.Add(Me.chkSetTime_003)
        Me.fraAvail.Controls.Add(Me.chkSetTime_004)
        Me.fraAvail.Controls.Add(Me.chkSetTime_005)
        Me.fraAvail.Controls.Add(Me.chkSetTime_006)
        Me.fraAvail.Controls.Add(Me.cmbToTime_000)
        Me.fraAvail.Controls.Add(Me.cmbFromTime_000)
        Me.fraAvail.Controls.Add(Me.cmbToTime_006)
        Me.fraAvail.Controls.Add(Me.cmbFromTime_006)
        Me.fraAvail.Controls.Add(Me.cmbToTime_005)
        Me.fraAvail.Controls.Add(Me.cmbFromTime_005)
        Me.fraAvail.Controls.Add(Me.cmbFromTime_004)
        Me.fraAvail.Controls.Add(Me.cmbToTime_003)
        Me.fraAvail.Controls.Add(Me.cmbFromTime_003)
        Me.fraAvail.Controls.Add(Me.cmbToTime_002)
        Me.fraAvail.Controls.Add(Me.cmbFromTime_002)
        Me.fraAvail.Controls.Add(Me.cmbToTime_001)
        Me.fraAvail.Controls.Add(Me.cmbFromTime_001)
        Me.fraAvail.Controls.Add(Me.cmbToTime_004)
        Me.fraAvail.Controls.Add(Me.lblNoRest)
        Me.fraAvail.Controls.Add(Me.lbl15)
        Me.fraAvail.Controls.Add(Me.lblDayAfter_006)
        Me.fraAvail.Controls.Add(Me.lblDayAfter_005)
        Me.fraAvail.Controls.Add(Me.lblDayAfter_004)
        Me.fraAvail.Controls.Add(Me.lblDayAfter_003)
        Me.fraAvail.Controls.Add(Me.lblDayAfter_002)
        Me.fraAvail.Controls.Add(Me.lblDayAfter_001)
        Me.fraAvail.Controls.Add(Me.lblDayAfter_000)
        Me.fraAvail.Controls.Add(Me.lblNotAvail_000)
        Me.fraAvail.Controls.Add(Me.lblNotAvail_005)
        Me.fraAvail.Controls.Add(Me.lblNotAvail_004)
        Me.fraAvail.Controls.Add(Me.lblNotAvail_003)
        Me.fraAvail.Controls.Add(Me.lblNotAvail_002)
        Me.fraAvail.Controls.Add(Me.lblNotAvail_001)
        Me.fraAvail.Controls.Add(Me.lblNotAvail_006)
        Me.fraAvail.Controls.Add(Me.lbl17)
        Me.fraAvail.Controls.Add(Me.lbl16)
        Me.fraAvail.Controls.Add(Me.fraAvail_ShapeContainer)
        Me.fraAvail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAvail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAvail.Location = New System.Drawing.Point(196, 48)
        Me.fraAvail.Name = "fraAvail"
        Me.fraAvail.Size = New System.Drawing.Size(413, 299)
        Me.fraAvail.TabIndex = 94
        Me.fraAvail.TabStop = False
        Me.txtFromTime_002.AllowPromptAsInput = False
        Me.txtFromTime_002.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtFromTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromTime_002.Format = "hh:mm AM/PM"
        Me.txtFromTime_002.HideSelection = False
        Me.txtFromTime_002.Location = New System.Drawing.Point(139, 115)
        Me.txtFromTime_002.Mask = "##:## ??"
        Me.txtFromTime_002.Name = "txtFromTime_002"
        Me.txtFromTime_002.ResetOnPrompt = False
        Me.txtFromTime_002.ResetOnSpace = False
        Me.txtFromTime_002.Size = New System.Drawing.Size(59, 14)
        Me.txtFromTime_002.TabIndex = 134
        Me.txtFromTime_002.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFromTime_002.Visible = False
        Me.cmdChkAllTimes.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChkAllTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChkAllTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChkAllTimes.Location = New System.Drawing.Point(8, 268)
        Me.cmdChkAllTimes.Name = "cmdChkAllTimes"
        Me.cmdChkAllTimes.Size = New System.Drawing.Size(101, 22)
        Me.cmdChkAllTimes.TabIndex = 124
        Me.cmdChkAllTimes.Text = "Select / Clear All"
        Me.cmdChkAllTimes.UseVisualStyleBackColor = False
        Me.cmdChkAllDay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChkAllDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChkAllDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChkAllDay.Location = New System.Drawing.Point(308, 268)
        Me.cmdChkAllDay.Name = "cmdChkAllDay"
        Me.cmdChkAllDay.Size = New System.Drawing.Size(101, 22)
        Me.cmdChkAllDay.TabIndex = 123
        Me.cmdChkAllDay.Text = "Select / Clear All"
        Me.cmdChkAllDay.UseVisualStyleBackColor = False
        Me.chkAllDay_006.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllDay_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllDay_006.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllDay_006.Location = New System.Drawing.Point(366, 244)
        Me.chkAllDay_006.Name = "chkAllDay_006"
        Me.chkAllDay_006.Size = New System.Drawing.Size(15, 15)
        Me.chkAllDay_006.TabIndex = 122
        Me.chkAllDay_006.UseVisualStyleBackColor = False
        Me.chkAllDay_005.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllDay_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllDay_005.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllDay_005.Location = New System.Drawing.Point(366, 212)
        Me.chkAllDay_005.Name = "chkAllDay_005"
        Me.chkAllDay_005.Size = New System.Drawing.Size(15, 15)
        Me.chkAllDay_005.TabIndex = 121
        Me.chkAllDay_005.UseVisualStyleBackColor = False
        Me.chkAllDay_004.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllDay_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllDay_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllDay_004.Location = New System.Drawing.Point(366, 180)
        Me.chkAllDay_004.Name = "chkAllDay_004"
        Me.chkAllDay_004.Size = New System.Drawing.Size(15, 15)
        Me.chkAllDay_004.TabIndex = 120
        Me.chkAllDay_004.UseVisualStyleBackColor = False
        Me.chkAllDay_003.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllDay_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllDay_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllDay_003.Location = New System.Drawing.Point(366, 148)
        Me.chkAllDay_003.Name = "chkAllDay_003"
        Me.chkAllDay_003.Size = New System.Drawing.Size(15, 15)
        Me.chkAllDay_003.TabIndex = 119
        Me.chkAllDay_003.UseVisualStyleBackColor = False
        Me.chkAllDay_002.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllDay_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllDay_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllDay_002.Location = New System.Drawing.Point(366, 116)
        Me.chkAllDay_002.Name = "chkAllDay_002"
        Me.chkAllDay_002.Size = New System.Drawing.Size(15, 15)
        Me.chkAllDay_002.TabIndex = 118
        Me.chkAllDay_002.UseVisualStyleBackColor = False
        Me.chkAllDay_001.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllDay_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllDay_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllDay_001.Location = New System.Drawing.Point(366, 84)
        Me.chkAllDay_001.Name = "chkAllDay_001"
        Me.chkAllDay_001.Size = New System.Drawing.Size(15, 15)
        Me.chkAllDay_001.TabIndex = 117
        Me.chkAllDay_001.UseVisualStyleBackColor = False
        Me.chkAllDay_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllDay_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllDay_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllDay_000.Location = New System.Drawing.Point(366, 52)
        Me.chkAllDay_000.Name = "chkAllDay_000"
        Me.chkAllDay_000.Size = New System.Drawing.Size(15, 15)
        Me.chkAllDay_000.TabIndex = 116
        Me.chkAllDay_000.UseVisualStyleBackColor = False
        Me.chkSetTime_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetTime_000.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetTime_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetTime_000.Location = New System.Drawing.Point(16, 48)
        Me.chkSetTime_000.Name = "chkSetTime_000"
        Me.chkSetTime_000.Size = New System.Drawing.Size(114, 23)
        Me.chkSetTime_000.TabIndex = 114
        Me.chkSetTime_000.Text = "Sunday"
        Me.chkSetTime_000.UseVisualStyleBackColor = False
        Me.chkSetTime_001.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetTime_001.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetTime_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetTime_001.Location = New System.Drawing.Point(16, 80)
        Me.chkSetTime_001.Name = "chkSetTime_001"
        Me.chkSetTime_001.Size = New System.Drawing.Size(114, 23)
        Me.chkSetTime_001.TabIndex = 111
        Me.chkSetTime_001.Text = "Monday"
        Me.chkSetTime_001.UseVisualStyleBackColor = False
        Me.chkSetTime_002.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetTime_002.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetTime_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetTime_002.Location = New System.Drawing.Point(16, 112)
        Me.chkSetTime_002.Name = "chkSetTime_002"
        Me.chkSetTime_002.Size = New System.Drawing.Size(114, 23)
        Me.chkSetTime_002.TabIndex = 108
        Me.chkSetTime_002.Text = "Tuesday"
        Me.chkSetTime_002.UseVisualStyleBackColor = False
        Me.chkSetTime_003.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetTime_003.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetTime_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetTime_003.Location = New System.Drawing.Point(16, 144)
        Me.chkSetTime_003.Name = "chkSetTime_003"
        Me.chkSetTime_003.Size = New System.Drawing.Size(114, 23)
        Me.chkSetTime_003.TabIndex = 105
        Me.chkSetTime_003.Text = "Wednesday"
        Me.chkSetTime_003.UseVisualStyleBackColor = False
        Me.chkSetTime_004.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetTime_004.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetTime_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetTime_004.Location = New System.Drawing.Point(16, 176)
        Me.chkSetTime_004.Name = "chkSetTime_004"
        Me.chkSetTime_004.Size = New System.Drawing.Size(114, 23)
        Me.chkSetTime_004.TabIndex = 102
        Me.chkSetTime_004.Text = "Thursday"
        Me.chkSetTime_004.UseVisualStyleBackColor = False
        Me.chkSetTime_005.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetTime_005.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetTime_005.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetTime_005.Location = New System.Drawing.Point(16, 208)
        Me.chkSetTime_005.Name = "chkSetTime_005"
        Me.chkSetTime_005.Size = New System.Drawing.Size(114, 23)
        Me.chkSetTime_005.TabIndex = 100
        Me.chkSetTime_005.Text = "Friday"
        Me.chkSetTime_005.UseVisualStyleBackColor = False
        Me.chkSetTime_006.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetTime_006.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetTime_006.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetTime_006.Location = New System.Drawing.Point(16, 240)
        Me.chkSetTime_006.Name = "chkSetTime_006"
        Me.chkSetTime_006.Size = New System.Drawing.Size(114, 23)
        Me.chkSetTime_006.TabIndex = 97
        Me.chkSetTime_006.Text = "Saturday"
        Me.chkSetTime_006.UseVisualStyleBackColor = False
        Me.txtToTime_004.AllowPromptAsInput = False
        Me.txtToTime_004.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtToTime_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToTime_004.Format = "hh:mm AM/PM"
        Me.txtToTime_004.HideSelection = False
        Me.txtToTime_004.Location = New System.Drawing.Point(227, 179)
        Me.txtToTime_004.Mask = "##:## ??"
        Me.txtToTime_004.Name = "txtToTime_004"
        Me.txtToTime_004.ResetOnPrompt = False
        Me.txtToTime_004.ResetOnSpace = False
        Me.txtToTime_004.Size = New System.Drawing.Size(59, 14)
        Me.txtToTime_004.TabIndex = 125
        Me.txtToTime_004.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtToTime_004.Visible = False
        Me.txtToTime_006.AllowPromptAsInput = False
        Me.txtToTime_006.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtToTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToTime_006.Format = "hh:mm AM/PM"
        Me.txtToTime_006.HideSelection = False
        Me.txtToTime_006.Location = New System.Drawing.Point(227, 243)
        Me.txtToTime_006.Mask = "##:## ??"
        Me.txtToTime_006.Name = "txtToTime_006"
        Me.txtToTime_006.ResetOnPrompt = False
        Me.txtToTime_006.ResetOnSpace = False
        Me.txtToTime_006.Size = New System.Drawing.Size(59, 14)
        Me.txtToTime_006.TabIndex = 126
        Me.txtToTime_006.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtToTime_006.Visible = False
        Me.txtFromTime_006.AllowPromptAsInput = False
        Me.txtFromTime_006.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtFromTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromTime_006.Format = "hh:mm AM/PM"
        Me.txtFromTime_006.HideSelection = False
        Me.txtFromTime_006.Location = New System.Drawing.Point(139, 243)
        Me.txtFromTime_006.Mask = "##:## ??"
        Me.txtFromTime_006.Name = "txtFromTime_006"
        Me.txtFromTime_006.ResetOnPrompt = False
        Me.txtFromTime_006.ResetOnSpace = False
        Me.txtFromTime_006.Size = New System.Drawing.Size(59, 14)
        Me.txtFromTime_006.TabIndex = 127
        Me.txtFromTime_006.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFromTime_006.Visible = False
        Me.txtToTime_005.AllowPromptAsInput = False
        Me.txtToTime_005.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtToTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToTime_005.Format = "hh:mm AM/PM"
        Me.txtToTime_005.HideSelection = False
        Me.txtToTime_005.Location = New System.Drawing.Point(227, 211)
        Me.txtToTime_005.Mask = "##:## ??"
        Me.txtToTime_005.Name = "txtToTime_005"
        Me.txtToTime_005.ResetOnPrompt = False
        Me.txtToTime_005.ResetOnSpace = False
        Me.txtToTime_005.Size = New System.Drawing.Size(59, 14)
        Me.txtToTime_005.TabIndex = 128
        Me.txtToTime_005.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtToTime_005.Visible = False
        Me.txtFromTime_005.AllowPromptAsInput = False
        Me.txtFromTime_005.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtFromTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromTime_005.Format = "hh:mm AM/PM"
        Me.txtFromTime_005.HideSelection = False
        Me.txtFromTime_005.Location = New System.Drawing.Point(139, 211)
        Me.txtFromTime_005.Mask = "##:## ??"
        Me.txtFromTime_005.Name = "txtFromTime_005"
        Me.txtFromTime_005.ResetOnPrompt = False
        Me.txtFromTime_005.ResetOnSpace = False
        Me.txtFromTime_005.Size = New System.Drawing.Size(59, 14)
        Me.txtFromTime_005.TabIndex = 129
        Me.txtFromTime_005.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFromTime_005.Visible = False
        Me.txtFromTime_004.AllowPromptAsInput = False
        Me.txtFromTime_004.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtFromTime_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromTime_004.Format = "hh:mm AM/PM"
        Me.txtFromTime_004.HideSelection = False
        Me.txtFromTime_004.Location = New System.Drawing.Point(139, 179)
        Me.txtFromTime_004.Mask = "##:## ??"
        Me.txtFromTime_004.Name = "txtFromTime_004"
        Me.txtFromTime_004.ResetOnPrompt = False
        Me.txtFromTime_004.ResetOnSpace = False
        Me.txtFromTime_004.Size = New System.Drawing.Size(59, 14)
        Me.txtFromTime_004.TabIndex = 130
        Me.txtFromTime_004.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFromTime_004.Visible = False
        Me.txtToTime_003.AllowPromptAsInput = False
        Me.txtToTime_003.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtToTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToTime_003.Format = "hh:mm AM/PM"
        Me.txtToTime_003.HideSelection = False
        Me.txtToTime_003.Location = New System.Drawing.Point(227, 147)
        Me.txtToTime_003.Mask = "##:## ??"
        Me.txtToTime_003.Name = "txtToTime_003"
        Me.txtToTime_003.ResetOnPrompt = False
        Me.txtToTime_003.ResetOnSpace = False
        Me.txtToTime_003.Size = New System.Drawing.Size(59, 14)
        Me.txtToTime_003.TabIndex = 131
        Me.txtToTime_003.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtToTime_003.Visible = False
        Me.txtFromTime_003.AllowPromptAsInput = False
        Me.txtFromTime_003.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtFromTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromTime_003.Format = "hh:mm AM/PM"
        Me.txtFromTime_003.HideSelection = False
        Me.txtFromTime_003.Location = New System.Drawing.Point(139, 147)
        Me.txtFromTime_003.Mask = "##:## ??"
        Me.txtFromTime_003.Name = "txtFromTime_003"
        Me.txtFromTime_003.ResetOnPrompt = False
        Me.txtFromTime_003.ResetOnSpace = False
        Me.txtFromTime_003.Size = New System.Drawing.Size(59, 14)
        Me.txtFromTime_003.TabIndex = 132
        Me.txtFromTime_003.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFromTime_003.Visible = False
        Me.txtToTime_002.AllowPromptAsInput = False
        Me.txtToTime_002.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtToTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToTime_002.Format = "hh:mm AM/PM"
        Me.txtToTime_002.HideSelection = False
        Me.txtToTime_002.Location = New System.Drawing.Point(227, 115)
        Me.txtToTime_002.Mask = "##:## ??"
        Me.txtToTime_002.Name = "txtToTime_002"
        Me.txtToTime_002.ResetOnPrompt = False
        Me.txtToTime_002.ResetOnSpace = False
        Me.txtToTime_002.Size = New System.Drawing.Size(59, 14)
        Me.txtToTime_002.TabIndex = 133
        Me.txtToTime_002.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtToTime_002.Visible = False
        Me.txtToTime_001.AllowPromptAsInput = False
        Me.txtToTime_001.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtToTime_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToTime_001.Format = "hh:mm AM/PM"
        Me.txtToTime_001.HideSelection = False
        Me.txtToTime_001.Location = New System.Drawing.Point(227, 83)
        Me.txtToTime_001.Mask = "##:## ??"
        Me.txtToTime_001.Name = "txtToTime_001"
        Me.txtToTime_001.ResetOnPrompt = False
        Me.txtToTime_001.ResetOnSpace = False
        Me.txtToTime_001.Size = New System.Drawing.Size(59, 14)
        Me.txtToTime_001.TabIndex = 135
        Me.txtToTime_001.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtToTime_001.Visible = False
        Me.txtFromTime_001.AllowPromptAsInput = False
        Me.txtFromTime_001.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtFromTime_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromTime_001.Format = "hh:mm AM/PM"
        Me.txtFromTime_001.HideSelection = False
        Me.txtFromTime_001.Location = New System.Drawing.Point(139, 83)
        Me.txtFromTime_001.Mask = "##:## ??"
        Me.txtFromTime_001.Name = "txtFromTime_001"
        Me.txtFromTime_001.ResetOnPrompt = False
        Me.txtFromTime_001.ResetOnSpace = False
        Me.txtFromTime_001.Size = New System.Drawing.Size(59, 14)
        Me.txtFromTime_001.TabIndex = 136
        Me.txtFromTime_001.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFromTime_001.Visible = False
        Me.txtToTime_000.AllowPromptAsInput = False
        Me.txtToTime_000.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtToTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToTime_000.Format = "hh:mm AM/PM"
        Me.txtToTime_000.HideSelection = False
        Me.txtToTime_000.Location = New System.Drawing.Point(228, 51)
        Me.txtToTime_000.Mask = "##:## ??"
        Me.txtToTime_000.Name = "txtToTime_000"
        Me.txtToTime_000.ResetOnPrompt = False
        Me.txtToTime_000.ResetOnSpace = False
        Me.txtToTime_000.Size = New System.Drawing.Size(59, 14)
        Me.txtToTime_000.TabIndex = 137
        Me.txtToTime_000.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtToTime_000.Visible = False
        Me.txtFromTime_000.AllowPromptAsInput = False
        Me.txtFromTime_000.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.txtFromTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFromTime_000.Format = "hh:mm AM/PM"
        Me.txtFromTime_000.HideSelection = False
        Me.txtFromTime_000.Location = New System.Drawing.Point(139, 51)
        Me.txtFromTime_000.Mask = "##:## ??"
        Me.txtFromTime_000.Name = "txtFromTime_000"
        Me.txtFromTime_000.ResetOnPrompt = False
        Me.txtFromTime_000.ResetOnSpace = False
        Me.txtFromTime_000.Size = New System.Drawing.Size(59, 14)
        Me.txtFromTime_000.TabIndex = 138
        Me.txtFromTime_000.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.txtFromTime_000.Visible = False
        Me.cmbToTime_000.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbToTime_000.ItemDataValues = resources.GetString("cmbToTime_000.ItemDataValues")
        Me.cmbToTime_000.Location = New System.Drawing.Point(224, 48)
        Me.cmbToTime_000.Name = "cmbToTime_000"
        Me.cmbToTime_000.Size = New System.Drawing.Size(81, 21)
        Me.cmbToTime_000.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbToTime_000.TabIndex = 112
        Me.cmbToTime_000.TabStop = False
        Me.cmbToTime_000.Visible = False
        Me.cmbFromTime_000.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFromTime_000.ItemDataValues = resources.GetString("cmbFromTime_000.ItemDataValues")
        Me.cmbFromTime_000.Location = New System.Drawing.Point(136, 48)
        Me.cmbFromTime_000.Name = "cmbFromTime_000"
        Me.cmbFromTime_000.Size = New System.Drawing.Size(81, 21)
        Me.cmbFromTime_000.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbFromTime_000.TabIndex = 113
        Me.cmbFromTime_000.TabStop = False
        Me.cmbFromTime_000.Visible = False
        Me.cmbToTime_006.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbToTime_006.ItemDataValues = resources.GetString("cmbToTime_006.ItemDataValues")
        Me.cmbToTime_006.Location = New System.Drawing.Point(224, 240)
        Me.cmbToTime_006.Name = "cmbToTime_006"
        Me.cmbToTime_006.Size = New System.Drawing.Size(81, 21)
        Me.cmbToTime_006.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbToTime_006.TabIndex = 95
        Me.cmbToTime_006.TabStop = False
        Me.cmbToTime_006.Visible = False
        Me.cmbFromTime_006.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFromTime_006.ItemDataValues = resources.GetString("cmbFromTime_006.ItemDataValues")
        Me.cmbFromTime_006.Location = New System.Drawing.Point(136, 240)
        Me.cmbFromTime_006.Name = "cmbFromTime_006"
        Me.cmbFromTime_006.Size = New System.Drawing.Size(81, 21)
        Me.cmbFromTime_006.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbFromTime_006.TabIndex = 96
        Me.cmbFromTime_006.TabStop = False
        Me.cmbFromTime_006.Visible = False
        Me.cmbToTime_005.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbToTime_005.ItemDataValues = resources.GetString("cmbToTime_005.ItemDataValues")
        Me.cmbToTime_005.Location = New System.Drawing.Point(224, 208)
        Me.cmbToTime_005.Name = "cmbToTime_005"
        Me.cmbToTime_005.Size = New System.Drawing.Size(81, 21)
        Me.cmbToTime_005.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbToTime_005.TabIndex = 98
        Me.cmbToTime_005.TabStop = False
        Me.cmbToTime_005.Visible = False
        Me.cmbFromTime_005.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFromTime_005.ItemDataValues = resources.GetString("cmbFromTime_005.ItemDataValues")
        Me.cmbFromTime_005.Location = New System.Drawing.Point(136, 208)
        Me.cmbFromTime_005.Name = "cmbFromTime_005"
        Me.cmbFromTime_005.Size = New System.Drawing.Size(81, 21)
        Me.cmbFromTime_005.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbFromTime_005.TabIndex = 99
        Me.cmbFromTime_005.TabStop = False
        Me.cmbFromTime_005.Visible = False
        Me.cmbFromTime_004.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromTime_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFromTime_004.ItemDataValues = resources.GetString("cmbFromTime_004.ItemDataValues")
        Me.cmbFromTime_004.Location = New System.Drawing.Point(136, 176)
        Me.cmbFromTime_004.Name = "cmbFromTime_004"
        Me.cmbFromTime_004.Size = New System.Drawing.Size(81, 21)
        Me.cmbFromTime_004.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbFromTime_004.TabIndex = 101
        Me.cmbFromTime_004.TabStop = False
        Me.cmbFromTime_004.Visible = False
        Me.cmbToTime_003.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbToTime_003.ItemDataValues = resources.GetString("cmbToTime_003.ItemDataValues")
        Me.cmbToTime_003.Location = New System.Drawing.Point(224, 144)
        Me.cmbToTime_003.Name = "cmbToTime_003"
        Me.cmbToTime_003.Size = New System.Drawing.Size(81, 21)
        Me.cmbToTime_003.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbToTime_003.TabIndex = 103
        Me.cmbToTime_003.TabStop = False
        Me.cmbToTime_003.Visible = False
        Me.cmbFromTime_003.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFromTime_003.ItemDataValues = resources.GetString("cmbFromTime_003.ItemDataValues")
        Me.cmbFromTime_003.Location = New System.Drawing.Point(136, 144)
        Me.cmbFromTime_003.Name = "cmbFromTime_003"
        Me.cmbFromTime_003.Size = New System.Drawing.Size(81, 21)
        Me.cmbFromTime_003.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbFromTime_003.TabIndex = 104
        Me.cmbFromTime_003.TabStop = False
        Me.cmbFromTime_003.Visible = False
        Me.cmbToTime_002.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbToTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbToTime_002.ItemDataValues = resources.GetString("cmbToTime_002.ItemDataValues")
        Me.cmbToTime_002.Location = New System.Drawing.Point(224, 112)
        Me.cmbToTime_002.Name = "cmbToTime_002"
        Me.cmbToTime_002.Size = New System.Drawing.Size(81, 21)
        Me.cmbToTime_002.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbToTime_002.TabIndex = 106
        Me.cmbToTime_002.TabStop = False
        Me.cmbToTime_002.Visible = False
        Me.cmbFromTime_002.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFromTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFromTime_002.ItemDataValues = resources.GetString("cmbFromTime_002.ItemDataValues")
        Me.cmbFromTime_002.Location = New System.Drawing.Point(136, 112)
        Me.cmbFromTime_002.Name = "cmbFromTime_002"
        Me.cmbFromTime_002.Size = New System.Drawing.Size(81, 21)
        Me.cmbFromTime_002.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbFromTime_002.TabIndex = 107
    End Sub
End Class
