Partial Friend Class frmWiz
	Inherits DorteTia.VB6Library.VB6Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Me.lblPermType_006.Text = "Open while alarm sounding"
        Me.Label5_001.Appearance = CType(0, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.Label5_001.BackColor = System.Drawing.SystemColors.Window
        Me.Label5_001.BorderStyle = CType(1, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.Label5_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5_001.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5_001.Location = New System.Drawing.Point(12, 16)
        Me.Label5_001.Name = "Label5_001"
        Me.Label5_001.Size = New System.Drawing.Size(185, 17)
        Me.Label5_001.TabIndex = 197
        Me.Label5_001.Text = "Supervisors level ? and above may..."
        Me.Label5_001.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label5_001.Visible = False
        Me.chkAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.chkAlarm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAlarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAlarm.Location = New System.Drawing.Point(38, 202)
        Me.chkAlarm.Name = "chkAlarm"
        Me.chkAlarm.Size = New System.Drawing.Size(85, 14)
        Me.chkAlarm.TabIndex = 171
        Me.chkAlarm.Text = "Enable Alarm"
        Me.chkAlarm.UseVisualStyleBackColor = False
        Me.fraUnits.BackColor = System.Drawing.SystemColors.Control
        Me.fraUnits.Controls.Add(Me.optF)
        Me.fraUnits.Controls.Add(Me.optC)
        Me.fraUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUnits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraUnits.Location = New System.Drawing.Point(28, 142)
        Me.fraUnits.Name = "fraUnits"
        Me.fraUnits.Size = New System.Drawing.Size(257, 41)
        Me.fraUnits.TabIndex = 183
        Me.fraUnits.TabStop = False
        Me.fraUnits.Text = "Display Temperature Units"
        Me.optF.BackColor = System.Drawing.SystemColors.Control
        Me.optF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optF.Location = New System.Drawing.Point(36, 18)
        Me.optF.Name = "optF"
        Me.optF.Size = New System.Drawing.Size(89, 13)
        Me.optF.TabIndex = 185
        Me.optF.TabStop = True
        Me.optF.Text = "Fahrenheit"
        Me.optF.UseVisualStyleBackColor = False
        Me.optC.BackColor = System.Drawing.SystemColors.Control
        Me.optC.Checked = True
        Me.optC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optC.Location = New System.Drawing.Point(124, 18)
        Me.optC.Name = "optC"
        Me.optC.Size = New System.Drawing.Size(89, 13)
        Me.optC.TabIndex = 184
        Me.optC.TabStop = True
        Me.optC.Text = "Celsius"
        Me.optC.UseVisualStyleBackColor = False
        Me.fraMinMax.BackColor = System.Drawing.SystemColors.Control
        Me.fraMinMax.Controls.Add(Me.cmbAlVolume)
        Me.fraMinMax.Controls.Add(Me.txtAlTime)
        Me.fraMinMax.Controls.Add(Me.txtAlDelay)
        Me.fraMinMax.Controls.Add(Me.txtMax)
        Me.fraMinMax.Controls.Add(Me.txtMin)
        Me.fraMinMax.Controls.Add(Me.Label4)
        Me.fraMinMax.Controls.Add(Me.Label3)
        Me.fraMinMax.Controls.Add(Me.Label6_000)
        Me.fraMinMax.Controls.Add(Me.Label2)
        Me.fraMinMax.Controls.Add(Me.Label1)
        Me.fraMinMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMinMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMinMax.Location = New System.Drawing.Point(28, 202)
        Me.fraMinMax.Name = "fraMinMax"
        Me.fraMinMax.Size = New System.Drawing.Size(257, 95)
        Me.fraMinMax.TabIndex = 172
        Me.fraMinMax.TabStop = False
        Me.cmbAlVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAlVolume.ItemDataValues = "Off\r0\rSoft\r0\rMed\r0\rLoud\r0"
        Me.cmbAlVolume.Location = New System.Drawing.Point(74, 68)
        Me.cmbAlVolume.Name = "cmbAlVolume"
        Me.cmbAlVolume.Size = New System.Drawing.Size(97, 21)
        Me.cmbAlVolume.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbAlVolume.TabIndex = 177
        Me.txtAlTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAlTime.Location = New System.Drawing.Point(198, 44)
        Me.txtAlTime.MaxLength = 2
        Me.txtAlTime.Name = "txtAlTime"
        Me.txtAlTime.Size = New System.Drawing.Size(41, 20)
        Me.txtAlTime.TabIndex = 176
        Me.txtAlTime.Text = "1"
        Me.txtAlDelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAlDelay.Location = New System.Drawing.Point(74, 44)
        Me.txtAlDelay.MaxLength = 2
        Me.txtAlDelay.Name = "txtAlDelay"
        Me.txtAlDelay.Size = New System.Drawing.Size(41, 20)
        Me.txtAlDelay.TabIndex = 175
        Me.txtAlDelay.Text = "1"
        Me.txtMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMax.Location = New System.Drawing.Point(198, 20)
        Me.txtMax.MaxLength = 6
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(41, 20)
        Me.txtMax.TabIndex = 174
        Me.txtMax.Text = "5"
        Me.txtMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMin.Location = New System.Drawing.Point(74, 20)
        Me.txtMin.MaxLength = 6
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(41, 20)
        Me.txtMin.TabIndex = 173
        Me.txtMin.Text = "0"
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(32, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 15)
        Me.Label4.TabIndex = 182
        Me.Label4.Text = "Volume"
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(138, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 17)
        Me.Label3.TabIndex = 181
        Me.Label3.Text = "Alarm Time*"
        Me.Label6_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label6_000.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6_000.Location = New System.Drawing.Point(10, 46)
        Me.Label6_000.Name = "Label6_000"
        Me.Label6_000.Size = New System.Drawing.Size(65, 17)
        Me.Label6_000.TabIndex = 180
        Me.Label6_000.Text = "Alarm Delay*"
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(144, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 179
        Me.Label2.Text = "High Limit"
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(20, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 17)
        Me.Label1.TabIndex = 178
        Me.Label1.Text = "Low Limit"
        Me.Label9_002.BackColor = System.Drawing.SystemColors.Control
        Me.Label9_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9_002.Location = New System.Drawing.Point(136, 318)
        Me.Label9_002.Name = "Label9_002"
        Me.Label9_002.Size = New System.Drawing.Size(345, 17)
        Me.Label9_002.TabIndex = 169
        Me.Label9_002.Text = "'Mouse Over' controls for explanations of settings"
        Me.Label9_002.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label9_002.Visible = False
        Me.Label9_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label9_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9_001.Location = New System.Drawing.Point(328, 278)
        Me.Label9_001.Name = "Label9_001"
        Me.Label9_001.Size = New System.Drawing.Size(257, 17)
        Me.Label9_001.TabIndex = 168
        Me.Label9_001.Text = "*Alarm times are expressed in minutes."
        Me.Label9_001.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label9_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label9_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9_000.Location = New System.Drawing.Point(128, 10)
        Me.Label9_000.Name = "Label9_000"
        Me.Label9_000.Size = New System.Drawing.Size(291, 23)
        Me.Label9_000.TabIndex = 167
        Me.Label9_000.Text = "Temperature Lock Configuration"
        Me.Label9_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.fraFoot.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraFoot.BackColor = System.Drawing.SystemColors.Control
        Me.fraFoot.Controls.Add(Me.rtbFoot)
        Me.fraFoot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFoot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFoot.Location = New System.Drawing.Point(4, 250)
        Me.fraFoot.Name = "fraFoot"
        Me.fraFoot.Size = New System.Drawing.Size(613, 143)
        Me.fraFoot.TabIndex = 12
        Me.rtbFoot.Appearance = CType(0, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.rtbFoot.BackColor = System.Drawing.SystemColors.Control
        Me.rtbFoot.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.rtbFoot.BulletIndent = 0.0!
        Me.rtbFoot.EnableAutoDragDrop = True
        Me.rtbFoot.FileName = Nothing
        Me.rtbFoot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbFoot.Location = New System.Drawing.Point(26, 4)
        Me.rtbFoot.Name = "rtbFoot"
        Me.rtbFoot.OLEDragMode = CType(1, DorteTia.VB6Library.VBRUN.OLEDragConstants)
        Me.rtbFoot.OLEDropMode = CType(2, DorteTia.VB6Library.VBRUN.OLEDropConstants)
        Me.rtbFoot.ReadOnly = True
        Me.rtbFoot.RightMargin = 0.0!
        Me.rtbFoot.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfBoth
        Me.rtbFoot.Size = New System.Drawing.Size(557, 137)
        Me.rtbFoot.TabIndex = 14
        Me.rtbFoot.TabStop = False
        Me.rtbFoot.Text = ""
        Me.fraHead.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraHead.BackColor = System.Drawing.SystemColors.Control
        Me.fraHead.Controls.Add(Me.rtbHead)
        Me.fraHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraHead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraHead.Location = New System.Drawing.Point(4, 34)
        Me.fraHead.Name = "fraHead"
        Me.fraHead.Size = New System.Drawing.Size(613, 75)
        Me.fraHead.TabIndex = 11
        Me.rtbHead.Appearance = CType(0, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.rtbHead.BackColor = System.Drawing.SystemColors.Control
        Me.rtbHead.BorderStyle = CType(0, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.rtbHead.BulletIndent = 0.0!
        Me.rtbHead.EnableAutoDragDrop = True
        Me.rtbHead.FileName = Nothing
        Me.rtbHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbHead.Location = New System.Drawing.Point(70, 14)
        Me.rtbHead.Name = "rtbHead"
        Me.rtbHead.OLEDragMode = CType(1, DorteTia.VB6Library.VBRUN.OLEDragConstants)
        Me.rtbHead.OLEDropMode = CType(2, DorteTia.VB6Library.VBRUN.OLEDropConstants)
        Me.rtbHead.ReadOnly = True
        Me.rtbHead.RightMargin = 0.0!
        Me.rtbHead.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfBoth
        Me.rtbHead.Size = New System.Drawing.Size(471, 59)
        Me.rtbHead.TabIndex = 13
        Me.rtbHead.TabStop = False
        Me.rtbHead.Text = ""
        Me.fraOpt.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraOpt.BackColor = System.Drawing.SystemColors.Control
        Me.fraOpt.Controls.Add(Me.opt_004)
        Me.fraOpt.Controls.Add(Me.opt_003)
        Me.fraOpt.Controls.Add(Me.opt_002)
        Me.fraOpt.Controls.Add(Me.opt_001)
        Me.fraOpt.Controls.Add(Me.opt_000)
        Me.fraOpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOpt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOpt.Location = New System.Drawing.Point(4, 108)
        Me.fraOpt.Name = "fraOpt"
        Me.fraOpt.Size = New System.Drawing.Size(613, 143)
        Me.fraOpt.TabIndex = 6
        Me.opt_004.BackColor = System.Drawing.SystemColors.Control
        Me.opt_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt_004.Location = New System.Drawing.Point(178, 122)
        Me.opt_004.Name = "opt_004"
        Me.opt_004.Size = New System.Drawing.Size(233, 19)
        Me.opt_004.TabIndex = 47
        Me.opt_004.TabStop = True
        Me.opt_004.Text = "fraOpt"
        Me.opt_004.UseVisualStyleBackColor = False
        Me.opt_004.Visible = False
        Me.opt_003.BackColor = System.Drawing.SystemColors.Control
        Me.opt_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt_003.Location = New System.Drawing.Point(178, 93)
        Me.opt_003.Name = "opt_003"
        Me.opt_003.Size = New System.Drawing.Size(233, 19)
        Me.opt_003.TabIndex = 10
        Me.opt_003.TabStop = True
        Me.opt_003.Text = "fraOpt"
        Me.opt_003.UseVisualStyleBackColor = False
        Me.opt_003.Visible = False
        Me.opt_002.BackColor = System.Drawing.SystemColors.Control
        Me.opt_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt_002.Location = New System.Drawing.Point(178, 65)
        Me.opt_002.Name = "opt_002"
        Me.opt_002.Size = New System.Drawing.Size(233, 19)
        Me.opt_002.TabIndex = 9
        Me.opt_002.TabStop = True
        Me.opt_002.Text = "fraOpt"
        Me.opt_002.UseVisualStyleBackColor = False
        Me.opt_002.Visible = False
        Me.opt_001.BackColor = System.Drawing.SystemColors.Control
        Me.opt_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt_001.Location = New System.Drawing.Point(178, 36)
        Me.opt_001.Name = "opt_001"
        Me.opt_001.Size = New System.Drawing.Size(233, 19)
        Me.opt_001.TabIndex = 8
        Me.opt_001.TabStop = True
        Me.opt_001.Text = "fraOpt"
        Me.opt_001.UseVisualStyleBackColor = False
        Me.opt_001.Visible = False
        Me.opt_000.BackColor = System.Drawing.SystemColors.Control
        Me.opt_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt_000.Location = New System.Drawing.Point(178, 8)
        Me.opt_000.Name = "opt_000"
        Me.opt_000.Size = New System.Drawing.Size(233, 19)
        Me.opt_000.TabIndex = 7
        Me.opt_000.TabStop = True
        Me.opt_000.Text = "fraOpt"
        Me.opt_000.UseVisualStyleBackColor = False
        Me.opt_000.Visible = False
        Me.fraSummary.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraSummary.BackColor = System.Drawing.SystemColors.Control
        Me.fraSummary.Controls.Add(Me.rtbSumHead)
        Me.fraSummary.Controls.Add(Me.cmdSumEdit_000)
        Me.fraSummary.Controls.Add(Me.lblSumRt)
        Me.fraSummary.Controls.Add(Me.lblSumDescr_000)
        Me.fraSummary.Controls.Add(Me.lblSumVal_000)
        Me.fraSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSummary.Location = New System.Drawing.Point(4, 32)
        Me.fraSummary.Name = "fraSummary"
        Me.fraSummary.Size = New System.Drawing.Size(613, 361)
        Me.fraSummary.TabIndex = 36
        Me.rtbSumHead.Appearance = CType(0, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.rtbSumHead.BackColor = System.Drawing.SystemColors.Control
        Me.rtbSumHead.BulletIndent = 0.0!
        Me.rtbSumHead.EnableAutoDragDrop = True
        Me.rtbSumHead.FileName = Nothing
        Me.rtbSumHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbSumHead.Location = New System.Drawing.Point(92, 10)
        Me.rtbSumHead.Name = "rtbSumHead"
        Me.rtbSumHead.OLEDragMode = CType(1, DorteTia.VB6Library.VBRUN.OLEDragConstants)
        Me.rtbSumHead.OLEDropMode = CType(2, DorteTia.VB6Library.VBRUN.OLEDropConstants)
        Me.rtbSumHead.ReadOnly = True
        Me.rtbSumHead.RightMargin = 0.0!
        Me.rtbSumHead.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfBoth
        Me.rtbSumHead.Size = New System.Drawing.Size(411, 21)
        Me.rtbSumHead.TabIndex = 87
        Me.rtbSumHead.TabStop = False
        Me.rtbSumHead.Text = " Summary for GIVBKKJB"
        Me.cmdSumEdit_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSumEdit_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSumEdit_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSumEdit_000.Location = New System.Drawing.Point(26, 38)
        Me.cmdSumEdit_000.Name = "cmdSumEdit_000"
        Me.cmdSumEdit_000.Size = New System.Drawing.Size(53, 20)
        Me.cmdSumEdit_000.TabIndex = 39
        Me.cmdSumEdit_000.Text = "Edit"
        Me.cmdSumEdit_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdSumEdit_000.UseVisualStyleBackColor = False
        Me.cmdSumEdit_000.Visible = False
        Me.lblSumRt.BackColor = System.Drawing.SystemColors.Control
        Me.lblSumRt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSumRt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSumRt.Location = New System.Drawing.Point(500, 180)
        Me.lblSumRt.Name = "lblSumRt"
        Me.lblSumRt.Size = New System.Drawing.Size(99, 175)
        Me.lblSumRt.TabIndex = 66
        Me.lblSumRt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSumDescr_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblSumDescr_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSumDescr_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSumDescr_000.Location = New System.Drawing.Point(98, 40)
        Me.lblSumDescr_000.Name = "lblSumDescr_000"
        Me.lblSumDescr_000.Size = New System.Drawing.Size(155, 13)
        Me.lblSumDescr_000.TabIndex = 41
        Me.lblSumDescr_000.Text = "SummaryDescr"
        Me.lblSumVal_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblSumVal_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSumVal_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSumVal_000.Location = New System.Drawing.Point(270, 40)
        Me.lblSumVal_000.Name = "lblSumVal_000"
        Me.lblSumVal_000.Size = New System.Drawing.Size(315, 13)
        Me.lblSumVal_000.TabIndex = 40
        Me.lblSumVal_000.Text = "SummaryValue"
        Me.fraGalletecTimes.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraGalletecTimes.BackColor = System.Drawing.SystemColors.Control
        Me.fraGalletecTimes.Controls.Add(Me.fraTimeSpecific)
        Me.fraGalletecTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraGalletecTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraGalletecTimes.Location = New System.Drawing.Point(4, 108)
        Me.fraGalletecTimes.Name = "fraGalletecTimes"
        Me.fraGalletecTimes.Size = New System.Drawing.Size(613, 143)
        Me.fraGalletecTimes.TabIndex = 223
        Me.fraTimeSpecific.BackColor = System.Drawing.SystemColors.Control
        Me.fraTimeSpecific.Controls.Add(Me.cmbAMPM)
        Me.fraTimeSpecific.Controls.Add(Me.txtTSALmins)
        Me.fraTimeSpecific.Controls.Add(Me.txtTSALhrs)
        Me.fraTimeSpecific.Controls.Add(Me.txtRelockWarn)
        Me.fraTimeSpecific.Controls.Add(Me.Label29)
        Me.fraTimeSpecific.Controls.Add(Me.lbl10_000)
        Me.fraTimeSpecific.Controls.Add(Me.lbl10_001)
        Me.fraTimeSpecific.Controls.Add(Me.lbl10_002)
        Me.fraTimeSpecific.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTimeSpecific.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTimeSpecific.Location = New System.Drawing.Point(124, 40)
        Me.fraTimeSpecific.Name = "fraTimeSpecific"
        Me.fraTimeSpecific.Size = New System.Drawing.Size(287, 75)
        Me.fraTimeSpecific.TabIndex = 224
        Me.fraTimeSpecific.TabStop = False
        Me.fraTimeSpecific.Text = "Relock Features (enter zeros to disable a feature)"
        Me.cmbAMPM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAMPM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAMPM.ItemDataValues = "AM\r0\rPM\r0"
        Me.cmbAMPM.Location = New System.Drawing.Point(200, 18)
        Me.cmbAMPM.Name = "cmbAMPM"
        Me.cmbAMPM.Size = New System.Drawing.Size(43, 21)
        Me.cmbAMPM.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbAMPM.TabIndex = 227
        Me.txtTSALmins.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTSALmins.Location = New System.Drawing.Point(176, 18)
        Me.txtTSALmins.MaxLength = 2
        Me.txtTSALmins.Name = "txtTSALmins"
        Me.txtTSALmins.Size = New System.Drawing.Size(21, 20)
        Me.txtTSALmins.TabIndex = 226
        Me.txtTSALmins.Text = "30"
        Me.txtTSALmins.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtTSALhrs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTSALhrs.Location = New System.Drawing.Point(148, 18)
        Me.txtTSALhrs.MaxLength = 2
        Me.txtTSALhrs.Name = "txtTSALhrs"
        Me.txtTSALhrs.Size = New System.Drawing.Size(21, 20)
        Me.txtTSALhrs.TabIndex = 225
        Me.txtTSALhrs.Text = "17"
        Me.txtTSALhrs.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtRelockWarn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRelockWarn.Location = New System.Drawing.Point(148, 44)
        Me.txtRelockWarn.MaxLength = 3
        Me.txtRelockWarn.Name = "txtRelockWarn"
        Me.txtRelockWarn.Size = New System.Drawing.Size(31, 20)
        Me.txtRelockWarn.TabIndex = 228
        Me.txtRelockWarn.Text = "20"
        Me.txtRelockWarn.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label29.Location = New System.Drawing.Point(172, 20)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(2, 17)
        Me.Label29.TabIndex = 232
        Me.Label29.Text = ":"
        Me.lbl10_000.BackColor = System.Drawing.SystemColors.Control
        Me.lbl10_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl10_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl10_000.Location = New System.Drawing.Point(50, 48)
        Me.lbl10_000.Name = "lbl10_000"
        Me.lbl10_000.Size = New System.Drawing.Size(93, 13)
        Me.lbl10_000.TabIndex = 231
        Me.lbl10_000.Text = "Relock Warning:"
        Me.lbl10_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lbl10_001.BackColor = System.Drawing.SystemColors.Control
        Me.lbl10_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl10_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl10_001.Location = New System.Drawing.Point(184, 48)
        Me.lbl10_001.Name = "lbl10_001"
        Me.lbl10_001.Size = New System.Drawing.Size(49, 13)
        Me.lbl10_001.TabIndex = 230
        Me.lbl10_001.Text = "seconds"
        Me.lbl10_002.BackColor = System.Drawing.SystemColors.Control
        Me.lbl10_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl10_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl10_002.Location = New System.Drawing.Point(6, 22)
        Me.lbl10_002.Name = "lbl10_002"
        Me.lbl10_002.Size = New System.Drawing.Size(137, 13)
        Me.lbl10_002.TabIndex = 229
        Me.lbl10_002.Text = "Time-specific Auto-lock:"
        Me.lbl10_002.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.fraLst.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraLst.BackColor = System.Drawing.SystemColors.Control
        Me.fraLst.Controls.Add(Me.cmdFraLst_002)
        Me.fraLst.Controls.Add(Me.cmdFraLst_001)
        Me.fraLst.Controls.Add(Me.cmdFraLst_000)
        Me.fraLst.Controls.Add(Me.lst)
        Me.fraLst.Controls.Add(Me.lblLstFoot)
        Me.fraLst.Controls.Add(Me.lblLstLt)
        Me.fraLst.Controls.Add(Me.lblLstHead)
        Me.fraLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLst.Location = New System.Drawing.Point(4, 32)
        Me.fraLst.Name = "fraLst"
        Me.fraLst.Size = New System.Drawing.Size(613, 361)
        Me.fraLst.TabIndex = 30
        Me.cmdFraLst_002.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFraLst_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFraLst_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFraLst_002.Location = New System.Drawing.Point(442, 204)
        Me.cmdFraLst_002.Name = "cmdFraLst_002"
        Me.cmdFraLst_002.Size = New System.Drawing.Size(83, 33)
        Me.cmdFraLst_002.TabIndex = 72
        Me.cmdFraLst_002.Text = "cmdFraLst"
        Me.cmdFraLst_002.UseVisualStyleBackColor = False
        Me.cmdFraLst_001.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFraLst_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFraLst_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFraLst_001.Location = New System.Drawing.Point(442, 146)
        Me.cmdFraLst_001.Name = "cmdFraLst_001"
        Me.cmdFraLst_001.Size = New System.Drawing.Size(83, 33)
        Me.cmdFraLst_001.TabIndex = 71
        Me.cmdFraLst_001.Text = "cmdFraLst"
        Me.cmdFraLst_001.UseVisualStyleBackColor = False
        Me.cmdFraLst_000.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFraLst_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFraLst_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFraLst_000.Location = New System.Drawing.Point(442, 88)
        Me.cmdFraLst_000.Name = "cmdFraLst_000"
        Me.cmdFraLst_000.Size = New System.Drawing.Size(83, 33)
        Me.cmdFraLst_000.TabIndex = 70
        Me.cmdFraLst_000.Text = "cmdFraLst"
        Me.cmdFraLst_000.UseVisualStyleBackColor = False
        Me.lst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst.Location = New System.Drawing.Point(216, 28)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(161, 290)
        Me.lst.TabIndex = 31
        Me.lblLstFoot.BackColor = System.Drawing.SystemColors.Control
        Me.lblLstFoot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLstFoot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLstFoot.Location = New System.Drawing.Point(98, 328)
        Me.lblLstFoot.Name = "lblLstFoot"
        Me.lblLstFoot.Size = New System.Drawing.Size(405, 29)
        Me.lblLstFoot.TabIndex = 34
        Me.lblLstFoot.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLstLt.BackColor = System.Drawing.SystemColors.Control
        Me.lblLstLt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLstLt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLstLt.Location = New System.Drawing.Point(26, 94)
        Me.lblLstLt.Name = "lblLstLt"
        Me.lblLstLt.Size = New System.Drawing.Size(163, 95)
        Me.lblLstLt.TabIndex = 33
        Me.lblLstHead.BackColor = System.Drawing.SystemColors.Control
        Me.lblLstHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLstHead.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLstHead.Location = New System.Drawing.Point(70, 8)
        Me.lblLstHead.Name = "lblLstHead"
        Me.lblLstHead.Size = New System.Drawing.Size(463, 13)
        Me.lblLstHead.TabIndex = 32
        Me.lblLstHead.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.fraDoorAlarm.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraDoorAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.fraDoorAlarm.Controls.Add(Me.fraAlarm)
        Me.fraDoorAlarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDoorAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDoorAlarm.Location = New System.Drawing.Point(4, 108)
        Me.fraDoorAlarm.Name = "fraDoorAlarm"
        Me.fraDoorAlarm.Size = New System.Drawing.Size(613, 143)
        Me.fraDoorAlarm.TabIndex = 204
        Me.fraAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.fraAlarm.Controls.Add(Me.chkBreakin)
        Me.fraAlarm.Controls.Add(Me.chkAjar)
        Me.fraAlarm.Controls.Add(Me.txtAjar)
        Me.fraAlarm.Controls.Add(Me.cmbDoorVolume)
        Me.fraAlarm.Controls.Add(Me.lbl8_000)
        Me.fraAlarm.Controls.Add(Me.lbl8_001)
        Me.fraAlarm.Controls.Add(Me.lblDVol)
        Me.fraAlarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAlarm.Location = New System.Drawing.Point(160, 0)
        Me.fraAlarm.Name = "fraAlarm"
        Me.fraAlarm.Size = New System.Drawing.Size(257, 137)
        Me.fraAlarm.TabIndex = 205
        Me.fraAlarm.TabStop = False
        Me.fraAlarm.Text = "Alarm Configuration - Alarm for:"
        Me.chkBreakin.BackColor = System.Drawing.SystemColors.Control
        Me.chkBreakin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBreakin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBreakin.Location = New System.Drawing.Point(12, 26)
        Me.chkBreakin.Name = "chkBreakin"
        Me.chkBreakin.Size = New System.Drawing.Size(207, 15)
        Me.chkBreakin.TabIndex = 209
        Me.chkBreakin.Text = "Unauthorized Entry"
        Me.chkBreakin.UseVisualStyleBackColor = False
        Me.chkAjar.BackColor = System.Drawing.SystemColors.Control
        Me.chkAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAjar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAjar.Location = New System.Drawing.Point(12, 48)
        Me.chkAjar.Name = "chkAjar"
        Me.chkAjar.Size = New System.Drawing.Size(207, 15)
        Me.chkAjar.TabIndex = 208
        Me.chkAjar.Text = "Door Ajar"
        Me.chkAjar.UseVisualStyleBackColor = False
        Me.txtAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAjar.Location = New System.Drawing.Point(152, 70)
        Me.txtAjar.MaxLength = 5
        Me.txtAjar.Name = "txtAjar"
        Me.txtAjar.Size = New System.Drawing.Size(37, 20)
        Me.txtAjar.TabIndex = 207
        Me.txtAjar.Text = "59940"
        Me.cmbDoorVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDoorVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDoorVolume.ItemDataValues = "Off\r0\rSoft\r0\rMedium\r0\rLoud\r0"
        Me.cmbDoorVolume.Location = New System.Drawing.Point(114, 104)
        Me.cmbDoorVolume.Name = "cmbDoorVolume"
        Me.cmbDoorVolume.Size = New System.Drawing.Size(131, 21)
        Me.cmbDoorVolume.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbDoorVolume.TabIndex = 206
        Me.lbl8_000.BackColor = System.Drawing.SystemColors.Control
        Me.lbl8_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl8_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl8_000.Location = New System.Drawing.Point(16, 72)
        Me.lbl8_000.Name = "lbl8_000"
        Me.lbl8_000.Size = New System.Drawing.Size(133, 17)
        Me.lbl8_000.TabIndex = 212
        Me.lbl8_000.Text = "Alarm if door is ajar for"
        Me.lbl8_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lbl8_001.BackColor = System.Drawing.SystemColors.Control
        Me.lbl8_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl8_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl8_001.Location = New System.Drawing.Point(194, 72)
        Me.lbl8_001.Name = "lbl8_001"
        Me.lbl8_001.Size = New System.Drawing.Size(51, 17)
        Me.lbl8_001.TabIndex = 211
        Me.lbl8_001.Text = "seconds"
        Me.lblDVol.BackColor = System.Drawing.SystemColors.Control
        Me.lblDVol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDVol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDVol.Location = New System.Drawing.Point(10, 108)
        Me.lblDVol.Name = "lblDVol"
        Me.lblDVol.Size = New System.Drawing.Size(101, 13)
        Me.lblDVol.TabIndex = 210
        Me.lblDVol.Text = "Door Alarm Volume:"
        Me.lblDVol.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.fraLanTimes.Appearance = CType(1, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.fraLanTimes.BackColor = System.Drawing.SystemColors.Control
        Me.fraLanTimes.Controls.Add(Me.fraLAN)
        Me.fraLanTimes.Controls.Add(Me.lblLanHead)
        Me.fraLanTimes.Controls.Add(Me.lblLanFoot)
        Me.fraLanTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLanTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLanTimes.Location = New System.Drawing.Point(4, 34)
        Me.fraLanTimes.Name = "fraLanTimes"
        Me.fraLanTimes.Size = New System.Drawing.Size(613, 361)
        Me.fraLanTimes.TabIndex = 57
        Me.fraLAN.BackColor = System.Drawing.SystemColors.Control
        Me.fraLAN.Controls.Add(Me.txtLanTimeMM_000)
        Me.fraLAN.Controls.Add(Me.txtLanTimeHH_000)
        Me.fraLAN.Controls.Add(Me.lblLanTimes_000)
        Me.fraLAN.Controls.Add(Me.lblLanMins_000)
        Me.fraLAN.Controls.Add(Me.lblC_000)
        Me.fraLAN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLAN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLAN.Location = New System.Drawing.Point(172, 108)
        Me.fraLAN.Name = "fraLAN"
        Me.fraLAN.Size = New System.Drawing.Size(233, 115)
    End Sub
#End Region
End Class
