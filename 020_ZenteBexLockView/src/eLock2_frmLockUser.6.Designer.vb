Partial Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Me.txtPIN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPIN.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPIN.Location = New System.Drawing.Point(464, 228)
        Me.txtPIN.MaxLength = 14
        Me.txtPIN.Name = "txtPIN"
        Me.txtPIN.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPIN.Size = New System.Drawing.Size(153, 21)
        Me.txtPIN.TabIndex = 18
        '
        'txtCompany
        '
        Me.txtCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompany.Enabled = False
        Me.txtCompany.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompany.Location = New System.Drawing.Point(464, 102)
        Me.txtCompany.MaxLength = 50
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(153, 21)
        Me.txtCompany.TabIndex = 17
        '
        'txtFullName
        '
        Me.txtFullName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFullName.Enabled = False
        Me.txtFullName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFullName.Location = New System.Drawing.Point(464, 78)
        Me.txtFullName.MaxLength = 50
        Me.txtFullName.Name = "txtFullName"
        Me.txtFullName.Size = New System.Drawing.Size(153, 21)
        Me.txtFullName.TabIndex = 16
        '
        'txtUserName
        '
        Me.txtUserName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserName.Enabled = False
        Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(464, 54)
        Me.txtUserName.MaxLength = 14
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(153, 21)
        Me.txtUserName.TabIndex = 15
        '
        'lstUserEdit
        '
        Me.lstUserEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstUserEdit.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstUserEdit.ItemHeight = 16
        Me.lstUserEdit.Location = New System.Drawing.Point(114, 72)
        Me.lstUserEdit.Name = "lstUserEdit"
        Me.lstUserEdit.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstUserEdit.Size = New System.Drawing.Size(212, 436)
        Me.lstUserEdit.TabIndex = 107
        '
        'cmdAddUser
        '
        Me.cmdAddUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddUser.Location = New System.Drawing.Point(8, 70)
        Me.cmdAddUser.Name = "cmdAddUser"
        Me.cmdAddUser.Size = New System.Drawing.Size(91, 25)
        Me.cmdAddUser.TabIndex = 8
        Me.cmdAddUser.Text = "Add User"
        Me.cmdAddUser.UseVisualStyleBackColor = False
        '
        'lblUserMsgTotal
        '
        Me.lblUserMsgTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblUserMsgTotal.AutoSize = True
        Me.lblUserMsgTotal.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserMsgTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserMsgTotal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserMsgTotal.Location = New System.Drawing.Point(121, 543)
        Me.lblUserMsgTotal.Name = "lblUserMsgTotal"
        Me.lblUserMsgTotal.Size = New System.Drawing.Size(205, 13)
        Me.lblUserMsgTotal.TabIndex = 82
        Me.lblUserMsgTotal.Text = "12345678901234 has no messages"
        Me.lblUserMsgTotal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label33.Location = New System.Drawing.Point(22, 16)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(591, 24)
        Me.Label33.TabIndex = 71
        Me.Label33.Text = "You may auto-insert a user's credential by using the Magstripe, ProxCard or iClas" &
    "s reader on a connected lock."
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblReType
        '
        Me.lblReType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReType.AutoSize = True
        Me.lblReType.BackColor = System.Drawing.SystemColors.Control
        Me.lblReType.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblReType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReType.Location = New System.Drawing.Point(386, 252)
        Me.lblReType.Name = "lblReType"
        Me.lblReType.Size = New System.Drawing.Size(73, 13)
        Me.lblReType.TabIndex = 70
        Me.lblReType.Text = "Retype PIN:"
        Me.lblReType.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblReType.Visible = False
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(362, 136)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 13)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "Credential Type:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCredDescription
        '
        Me.lblCredDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCredDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblCredDescription.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblCredDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCredDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCredDescription.Location = New System.Drawing.Point(350, 228)
        Me.lblCredDescription.Name = "lblCredDescription"
        Me.lblCredDescription.Size = New System.Drawing.Size(107, 17)
        Me.lblCredDescription.TabIndex = 44
        Me.lblCredDescription.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(376, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 17)
        Me.Label7.TabIndex = 43
        Me.Label7.Text = "Company:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(376, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(81, 17)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "Full Name:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(376, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 17)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = "User Name:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(112, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 17)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Users:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.btnAdv)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraLockVolt)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkAutoDST)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdLatchConfig)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraNoLowPwr)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraCmd)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraInSync)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraSnapCmb)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraLockName)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraTimeSpecific)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraNugentOrSRVSpecific)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdDoorSwitch)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraCombo)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdBadCred)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdLanTimes)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmbTZ)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdTemp)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdAlertSetup)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdLockOK)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdLockCancel)
        Me.SSTab1_TabPage1.Controls.Add(Me.lstLocks)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdAddLock)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraAccessTypeLock)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdAddVTC)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblLockTZ)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblLockMsgTotal)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label16)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraSOAlarmShake)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(663, 579)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Lock Editor"
        '
        'btnAdv
        '
        Me.btnAdv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdv.BackColor = System.Drawing.SystemColors.Control
        Me.btnAdv.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAdv.Location = New System.Drawing.Point(14, 355)
        Me.btnAdv.Name = "btnAdv"
        Me.btnAdv.Size = New System.Drawing.Size(90, 25)
        Me.btnAdv.TabIndex = 191
        Me.btnAdv.Text = "Advanced"
        Me.btnAdv.UseVisualStyleBackColor = False
        '
        'fraLockVolt
        '
        Me.fraLockVolt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraLockVolt.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Vb2D
        Me.fraLockVolt.BackColor = System.Drawing.SystemColors.Control
        Me.fraLockVolt.Controls.Add(Me.opt6V)
        Me.fraLockVolt.Controls.Add(Me.opt12V)
        Me.fraLockVolt.Controls.Add(Me.opt9V)
        Me.fraLockVolt.Controls.Add(Me.lbl18)
        Me.fraLockVolt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLockVolt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLockVolt.Location = New System.Drawing.Point(344, 300)
        Me.fraLockVolt.Name = "fraLockVolt"
        Me.fraLockVolt.Size = New System.Drawing.Size(299, 25)
        Me.fraLockVolt.TabIndex = 165
        '
        'opt6V
        '
        Me.opt6V.BackColor = System.Drawing.SystemColors.Control
        Me.opt6V.Checked = True
        Me.opt6V.Enabled = False
        Me.opt6V.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt6V.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt6V.Location = New System.Drawing.Point(90, 2)
        Me.opt6V.Name = "opt6V"
        Me.opt6V.Size = New System.Drawing.Size(64, 17)
        Me.opt6V.TabIndex = 168
        Me.opt6V.TabStop = True
        Me.opt6V.Text = "6 Volts"
        Me.opt6V.UseVisualStyleBackColor = False
        '
        'opt12V
        '
        Me.opt12V.BackColor = System.Drawing.SystemColors.Control
        Me.opt12V.Enabled = False
        Me.opt12V.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.opt12V.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt12V.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt12V.Location = New System.Drawing.Point(224, 2)
        Me.opt12V.Name = "opt12V"
        Me.opt12V.Size = New System.Drawing.Size(65, 17)
        Me.opt12V.TabIndex = 167
        Me.opt12V.TabStop = True
        Me.opt12V.Text = "12 Volts"
        Me.opt12V.UseVisualStyleBackColor = False
        '
        'opt9V
        '
        Me.opt9V.BackColor = System.Drawing.SystemColors.Control
        Me.opt9V.Enabled = False
        Me.opt9V.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt9V.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt9V.Location = New System.Drawing.Point(154, 2)
        Me.opt9V.Name = "opt9V"
        Me.opt9V.Size = New System.Drawing.Size(65, 17)
        Me.opt9V.TabIndex = 166
        Me.opt9V.TabStop = True
        Me.opt9V.Text = "9 Volts"
        Me.opt9V.UseVisualStyleBackColor = False
        '
        'lbl18
        '
        Me.lbl18.AutoSize = True
        Me.lbl18.BackColor = System.Drawing.SystemColors.Control
        Me.lbl18.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl18.Location = New System.Drawing.Point(8, 4)
        Me.lbl18.Name = "lbl18"
        Me.lbl18.Size = New System.Drawing.Size(82, 13)
        Me.lbl18.TabIndex = 169
        Me.lbl18.Text = "Lock Voltage:"
        '
        'chkAutoDST
        '
        Me.chkAutoDST.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoDST.EditValue = True
        Me.chkAutoDST.Enabled = False
        Me.chkAutoDST.Location = New System.Drawing.Point(339, 557)
        Me.chkAutoDST.Name = "chkAutoDST"
        Me.chkAutoDST.Properties.Caption = "Auto-DST"
        Me.chkAutoDST.Size = New System.Drawing.Size(74, 19)
        Me.chkAutoDST.TabIndex = 190
        '
        'cmdLatchConfig
        '
        Me.cmdLatchConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLatchConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLatchConfig.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLatchConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLatchConfig.Location = New System.Drawing.Point(420, 329)
        Me.cmdLatchConfig.Name = "cmdLatchConfig"
        Me.cmdLatchConfig.Size = New System.Drawing.Size(132, 25)
        Me.cmdLatchConfig.TabIndex = 189
        Me.cmdLatchConfig.Text = "Latch Configuration"
        Me.cmdLatchConfig.UseVisualStyleBackColor = False
        '
        'fraNoLowPwr
        '
        Me.fraNoLowPwr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraNoLowPwr.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Vb2D
        Me.fraNoLowPwr.BackColor = System.Drawing.SystemColors.Control
        Me.fraNoLowPwr.Controls.Add(Me.chkNoLowBatUnlk)
        Me.fraNoLowPwr.Controls.Add(Me.chkTempLock)
        Me.fraNoLowPwr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraNoLowPwr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraNoLowPwr.Location = New System.Drawing.Point(361, 413)
        Me.fraNoLowPwr.Name = "fraNoLowPwr"
        Me.fraNoLowPwr.Size = New System.Drawing.Size(143, 53)
        Me.fraNoLowPwr.TabIndex = 180
        Me.fraNoLowPwr.Visible = False
        '
        'chkNoLowBatUnlk
        '
        Me.chkNoLowBatUnlk.BackColor = System.Drawing.SystemColors.Control
        Me.chkNoLowBatUnlk.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNoLowBatUnlk.Enabled = False
        Me.chkNoLowBatUnlk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNoLowBatUnlk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoLowBatUnlk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoLowBatUnlk.Location = New System.Drawing.Point(40, 22)
        Me.chkNoLowBatUnlk.Name = "chkNoLowBatUnlk"
        Me.chkNoLowBatUnlk.Size = New System.Drawing.Size(103, 25)
        Me.chkNoLowBatUnlk.TabIndex = 182
        Me.chkNoLowBatUnlk.Text = "Secure Lock If Battery Low:"
        Me.chkNoLowBatUnlk.UseVisualStyleBackColor = False
        '
        'chkTempLock
        '
        Me.chkTempLock.BackColor = System.Drawing.SystemColors.Control
        Me.chkTempLock.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTempLock.Enabled = False
        Me.chkTempLock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTempLock.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTempLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTempLock.Location = New System.Drawing.Point(2, 0)
        Me.chkTempLock.Name = "chkTempLock"
        Me.chkTempLock.Size = New System.Drawing.Size(141, 17)
        Me.chkTempLock.TabIndex = 181
        Me.chkTempLock.Text = "Temperature Lock:"
        Me.chkTempLock.UseVisualStyleBackColor = False
        '
        'fraCmd
        '
        Me.fraCmd.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Vb2D
        Me.fraCmd.BackColor = System.Drawing.SystemColors.Control
        Me.fraCmd.Controls.Add(Me.cmdEditLock)
        Me.fraCmd.Controls.Add(Me.cmdDeleteLock)
        Me.fraCmd.Controls.Add(Me.cmdFindSN)
        Me.fraCmd.Controls.Add(Me.cmdMsgLock)
        Me.fraCmd.Controls.Add(Me.cmdNotSync)
        Me.fraCmd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCmd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCmd.Location = New System.Drawing.Point(14, 112)
        Me.fraCmd.Name = "fraCmd"
        Me.fraCmd.Size = New System.Drawing.Size(87, 209)
        Me.fraCmd.TabIndex = 158
        '
        'cmdEditLock
        '
        Me.cmdEditLock.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditLock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEditLock.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditLock.Location = New System.Drawing.Point(2, 0)
        Me.cmdEditLock.Name = "cmdEditLock"
        Me.cmdEditLock.Size = New System.Drawing.Size(85, 25)
        Me.cmdEditLock.TabIndex = 163
        Me.cmdEditLock.Text = "Edit Lock"
        Me.cmdEditLock.UseVisualStyleBackColor = False
        '
        'cmdDeleteLock
        '
        Me.cmdDeleteLock.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteLock.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteLock.Location = New System.Drawing.Point(2, 31)
        Me.cmdDeleteLock.Name = "cmdDeleteLock"
        Me.cmdDeleteLock.Size = New System.Drawing.Size(85, 25)
        Me.cmdDeleteLock.TabIndex = 162
        Me.cmdDeleteLock.Text = "Delete Lock"
        Me.cmdDeleteLock.UseVisualStyleBackColor = False
        '
        'cmdFindSN
        '
        Me.cmdFindSN.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFindSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFindSN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFindSN.Location = New System.Drawing.Point(2, 62)
        Me.cmdFindSN.Name = "cmdFindSN"
        Me.cmdFindSN.Size = New System.Drawing.Size(85, 25)
        Me.cmdFindSN.TabIndex = 161
        Me.cmdFindSN.Text = "Find Serial #"
        Me.cmdFindSN.UseVisualStyleBackColor = False
        '
        'cmdMsgLock
        '
        Me.cmdMsgLock.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMsgLock.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMsgLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMsgLock.Location = New System.Drawing.Point(0, 153)
        Me.cmdMsgLock.Name = "cmdMsgLock"
        Me.cmdMsgLock.Size = New System.Drawing.Size(85, 25)
        Me.cmdMsgLock.TabIndex = 160
        Me.cmdMsgLock.Text = "Messages"
        Me.cmdMsgLock.UseVisualStyleBackColor = False
        Me.cmdMsgLock.Visible = False
        '
        'cmdNotSync
        '
        Me.cmdNotSync.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNotSync.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNotSync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNotSync.Location = New System.Drawing.Point(-1, 113)
        Me.cmdNotSync.Name = "cmdNotSync"
        Me.cmdNotSync.Size = New System.Drawing.Size(85, 34)
        Me.cmdNotSync.TabIndex = 159
        Me.cmdNotSync.Text = "Out of Sync List"
        Me.cmdNotSync.UseVisualStyleBackColor = False
        '
        'fraInSync
        '
        Me.fraInSync.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fraInSync.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Vb2D
        Me.fraInSync.BackColor = System.Drawing.SystemColors.Control
        Me.fraInSync.Controls.Add(Me.cmdReSync)
        Me.fraInSync.Controls.Add(Me.cmdView)
        Me.fraInSync.Controls.Add(Me.lblSyncYN)
        Me.fraInSync.Controls.Add(Me.lblInSync)
        Me.fraInSync.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraInSync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraInSync.Location = New System.Drawing.Point(28, 385)
        Me.fraInSync.Name = "fraInSync"
        Me.fraInSync.Size = New System.Drawing.Size(261, 35)
        Me.fraInSync.TabIndex = 154
        '
        'cmdReSync
        '
        Me.cmdReSync.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReSync.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReSync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReSync.Location = New System.Drawing.Point(185, 4)
        Me.cmdReSync.Name = "cmdReSync"
        Me.cmdReSync.Size = New System.Drawing.Size(66, 25)
        Me.cmdReSync.TabIndex = 158
        Me.cmdReSync.Text = "ReSync"
        Me.cmdReSync.UseVisualStyleBackColor = False
        '
        'cmdView
        '
        Me.cmdView.BackColor = System.Drawing.SystemColors.Control
        Me.cmdView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdView.Location = New System.Drawing.Point(120, 4)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.Size = New System.Drawing.Size(53, 25)
        Me.cmdView.TabIndex = 155
        Me.cmdView.Text = "View"
        Me.cmdView.UseVisualStyleBackColor = False
        '
        'lblSyncYN
        '
        Me.lblSyncYN.AutoSize = True
        Me.lblSyncYN.BackColor = System.Drawing.SystemColors.Control
        Me.lblSyncYN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSyncYN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSyncYN.Location = New System.Drawing.Point(90, 10)
        Me.lblSyncYN.Name = "lblSyncYN"
        Me.lblSyncYN.Size = New System.Drawing.Size(22, 13)
        Me.lblSyncYN.TabIndex = 157
        Me.lblSyncYN.Text = "NO"
        '
        'lblInSync
        '
        Me.lblInSync.AutoSize = True
        Me.lblInSync.BackColor = System.Drawing.SystemColors.Control
        Me.lblInSync.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInSync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInSync.Location = New System.Drawing.Point(6, 10)
        Me.lblInSync.Name = "lblInSync"
        Me.lblInSync.Size = New System.Drawing.Size(82, 13)
        Me.lblInSync.TabIndex = 156
        Me.lblInSync.Text = "Lock in Sync?"
        '
        'fraSnapCmb
        '
        Me.fraSnapCmb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSnapCmb.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Vb2D
        Me.fraSnapCmb.BackColor = System.Drawing.SystemColors.Control
        Me.fraSnapCmb.Controls.Add(Me.txtTiltAlarmTime)
        Me.fraSnapCmb.Controls.Add(Me.cmbTilt)
        Me.fraSnapCmb.Controls.Add(Me.cmbVolume)
        Me.fraSnapCmb.Controls.Add(Me.lblTAsecs)
        Me.fraSnapCmb.Controls.Add(Me.lblTiltAlarm)
        Me.fraSnapCmb.Controls.Add(Me.lblAudVol)
        Me.fraSnapCmb.Controls.Add(Me.lblTiltSens)
        Me.fraSnapCmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSnapCmb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSnapCmb.Location = New System.Drawing.Point(355, 248)
        Me.fraSnapCmb.Name = "fraSnapCmb"
        Me.fraSnapCmb.Size = New System.Drawing.Size(267, 77)
        Me.fraSnapCmb.TabIndex = 78
        '
        'txtTiltAlarmTime
        '
        Me.txtTiltAlarmTime.Enabled = False
        Me.txtTiltAlarmTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTiltAlarmTime.Location = New System.Drawing.Point(98, 54)
        Me.txtTiltAlarmTime.MaxLength = 5
        Me.txtTiltAlarmTime.Name = "txtTiltAlarmTime"
        Me.txtTiltAlarmTime.Size = New System.Drawing.Size(51, 21)
        Me.txtTiltAlarmTime.TabIndex = 34
        '
        'cmbTilt
        '
        Me.cmbTilt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTilt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTilt.ItemDataValues = "0\ -\ Off\r0\r1\ \r0\r2\ \r0\r3\ -\ Default\r0\r4\ \r0\r5\ \r0\r6\ \r0\r7\ -\ Most\ S" &
    "ensitive\r0"
        Me.cmbTilt.Location = New System.Drawing.Point(98, 30)
        Me.cmbTilt.Name = "cmbTilt"
        Me.cmbTilt.Size = New System.Drawing.Size(153, 21)
        Me.cmbTilt.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbTilt.TabIndex = 33
        '
        'cmbVolume
        '
        Me.cmbVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbVolume.ItemDataValues = "0\ -\ Very\ Quiet\r0\r1\ -\ Quiet\r0\r2\ -\ Loud\r0\r3\ -\ Very\ Loud\r0"
        Me.cmbVolume.Location = New System.Drawing.Point(98, 6)
        Me.cmbVolume.Name = "cmbVolume"
        Me.cmbVolume.Size = New System.Drawing.Size(153, 21)
        Me.cmbVolume.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbVolume.TabIndex = 32
        '
        'lblTAsecs
        '
        Me.lblTAsecs.BackColor = System.Drawing.SystemColors.Control
        Me.lblTAsecs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTAsecs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTAsecs.Location = New System.Drawing.Point(154, 56)
        Me.lblTAsecs.Name = "lblTAsecs"
        Me.lblTAsecs.Size = New System.Drawing.Size(51, 15)
        Me.lblTAsecs.TabIndex = 96
        Me.lblTAsecs.Text = "seconds"
        '
        'lblTiltAlarm
        '
        Me.lblTiltAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.lblTiltAlarm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTiltAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTiltAlarm.Location = New System.Drawing.Point(2, 58)
        Me.lblTiltAlarm.Name = "lblTiltAlarm"
        Me.lblTiltAlarm.Size = New System.Drawing.Size(91, 15)
        Me.lblTiltAlarm.TabIndex = 95
        Me.lblTiltAlarm.Text = "Tilt Alarm Time:"
        Me.lblTiltAlarm.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAudVol
        '
        Me.lblAudVol.AutoSize = True
        Me.lblAudVol.BackColor = System.Drawing.SystemColors.Control
        Me.lblAudVol.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblAudVol.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAudVol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAudVol.Location = New System.Drawing.Point(10, 10)
        Me.lblAudVol.Name = "lblAudVol"
        Me.lblAudVol.Size = New System.Drawing.Size(87, 13)
        Me.lblAudVol.TabIndex = 80
        Me.lblAudVol.Text = "Audio Volume:"
        Me.lblAudVol.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTiltSens
        '
        Me.lblTiltSens.AutoSize = True
        Me.lblTiltSens.BackColor = System.Drawing.SystemColors.Control
        Me.lblTiltSens.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblTiltSens.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTiltSens.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTiltSens.Location = New System.Drawing.Point(2, 34)
        Me.lblTiltSens.Name = "lblTiltSens"
        Me.lblTiltSens.Size = New System.Drawing.Size(91, 13)
        Me.lblTiltSens.TabIndex = 79
        Me.lblTiltSens.Text = "Tilt Sensitivity:"
        Me.lblTiltSens.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraLockName
        '
        Me.fraLockName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraLockName.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Vb2D
        Me.fraLockName.BackColor = System.Drawing.SystemColors.Control
        Me.fraLockName.Controls.Add(Me.txtLockLocation)
        Me.fraLockName.Controls.Add(Me.txtLockSN)
        Me.fraLockName.Controls.Add(Me.txtLockName)
        Me.fraLockName.Controls.Add(Me.txtLockFRC)
        Me.fraLockName.Controls.Add(Me.txtManuf)
        Me.fraLockName.Controls.Add(Me.lblLockLoc)
        Me.fraLockName.Controls.Add(Me.lblLockSN)
        Me.fraLockName.Controls.Add(Me.lblLockName)
        Me.fraLockName.Controls.Add(Me.lblLockFRC)
        Me.fraLockName.Controls.Add(Me.lblManuf)
        Me.fraLockName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLockName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLockName.Location = New System.Drawing.Point(316, 6)
        Me.fraLockName.Name = "fraLockName"
        Me.fraLockName.Size = New System.Drawing.Size(275, 123)
        Me.fraLockName.TabIndex = 124
        '
        'txtLockLocation
        '
        Me.txtLockLocation.Enabled = False
        Me.txtLockLocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLockLocation.Location = New System.Drawing.Point(104, 74)
        Me.txtLockLocation.MaxLength = 50
        Me.txtLockLocation.Name = "txtLockLocation"
        Me.txtLockLocation.Size = New System.Drawing.Size(153, 21)
        Me.txtLockLocation.TabIndex = 128
        '
        'txtLockSN
        '
        Me.txtLockSN.Enabled = False
        Me.txtLockSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLockSN.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtLockSN.Location = New System.Drawing.Point(104, 26)
        Me.txtLockSN.MaxLength = 16
        Me.txtLockSN.Name = "txtLockSN"
        Me.txtLockSN.Size = New System.Drawing.Size(153, 21)
        Me.txtLockSN.TabIndex = 126
        '
        'txtLockName
        '
        Me.txtLockName.Enabled = False
        Me.txtLockName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLockName.Location = New System.Drawing.Point(104, 2)
        Me.txtLockName.MaxLength = 14
        Me.txtLockName.Name = "txtLockName"
        Me.txtLockName.Size = New System.Drawing.Size(153, 21)
        Me.txtLockName.TabIndex = 125
        '
        'txtLockFRC
        '
        Me.txtLockFRC.Enabled = False
        Me.txtLockFRC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLockFRC.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtLockFRC.Location = New System.Drawing.Point(104, 50)
        Me.txtLockFRC.MaxLength = 16
        Me.txtLockFRC.Name = "txtLockFRC"
        Me.txtLockFRC.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLockFRC.Size = New System.Drawing.Size(153, 21)
        Me.txtLockFRC.TabIndex = 127
        Me.txtLockFRC.Visible = False
        '
        'txtManuf
        '
        Me.txtManuf.Enabled = False
        Me.txtManuf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtManuf.Location = New System.Drawing.Point(104, 98)
        Me.txtManuf.MaxLength = 50
        Me.txtManuf.Name = "txtManuf"
        Me.txtManuf.Size = New System.Drawing.Size(153, 21)
        Me.txtManuf.TabIndex = 129
        '
        'lblLockLoc
        '
        Me.lblLockLoc.AutoSize = True
        Me.lblLockLoc.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockLoc.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLockLoc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockLoc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockLoc.Location = New System.Drawing.Point(16, 76)
        Me.lblLockLoc.Name = "lblLockLoc"
        Me.lblLockLoc.Size = New System.Drawing.Size(87, 13)
        Me.lblLockLoc.TabIndex = 147
        Me.lblLockLoc.Text = "Lock Location:"
        Me.lblLockLoc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLockSN
        '
        Me.lblLockSN.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockSN.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLockSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockSN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockSN.Location = New System.Drawing.Point(8, 28)
        Me.lblLockSN.Name = "lblLockSN"
        Me.lblLockSN.Size = New System.Drawing.Size(89, 13)
        Me.lblLockSN.TabIndex = 146
        Me.lblLockSN.Text = "Serial Number:"
        Me.lblLockSN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLockName
        '
        Me.lblLockName.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockName.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLockName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockName.Location = New System.Drawing.Point(16, 4)
        Me.lblLockName.Name = "lblLockName"
        Me.lblLockName.Size = New System.Drawing.Size(81, 17)
        Me.lblLockName.TabIndex = 145
        Me.lblLockName.Text = "Lock Name:"
        Me.lblLockName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLockFRC
        '
        Me.lblLockFRC.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockFRC.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLockFRC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockFRC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockFRC.Location = New System.Drawing.Point(2, 54)
        Me.lblLockFRC.Name = "lblLockFRC"
        Me.lblLockFRC.Size = New System.Drawing.Size(95, 13)
        Me.lblLockFRC.TabIndex = 144
        Me.lblLockFRC.Text = "Setup Code:"
        Me.lblLockFRC.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblLockFRC.Visible = False
        '
        'lblManuf
        '
        Me.lblManuf.AutoSize = True
        Me.lblManuf.BackColor = System.Drawing.SystemColors.Control
        Me.lblManuf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblManuf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblManuf.Location = New System.Drawing.Point(18, 100)
        Me.lblManuf.Name = "lblManuf"
        Me.lblManuf.Size = New System.Drawing.Size(87, 13)
        Me.lblManuf.TabIndex = 148
        Me.lblManuf.Text = "Manufacturer:"
        Me.lblManuf.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraTimeSpecific
        '
        Me.fraTimeSpecific.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fraTimeSpecific.BackColor = System.Drawing.SystemColors.Control
        Me.fraTimeSpecific.Controls.Add(Me.cmbAMPM)
        Me.fraTimeSpecific.Controls.Add(Me.txtRelockWarn)
        Me.fraTimeSpecific.Controls.Add(Me.txtTSALhrs)
        Me.fraTimeSpecific.Controls.Add(Me.txtTSALmins)
        Me.fraTimeSpecific.Controls.Add(Me.lbl10_002)
        Me.fraTimeSpecific.Controls.Add(Me.lbl10_001)
        Me.fraTimeSpecific.Controls.Add(Me.lbl10_000)
        Me.fraTimeSpecific.Controls.Add(Me.lbl10_004)
        Me.fraTimeSpecific.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTimeSpecific.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTimeSpecific.Location = New System.Drawing.Point(18, 497)
        Me.fraTimeSpecific.Name = "fraTimeSpecific"
        Me.fraTimeSpecific.Size = New System.Drawing.Size(479, 41)
        Me.fraTimeSpecific.TabIndex = 103
        Me.fraTimeSpecific.TabStop = False
        Me.fraTimeSpecific.Text = "Relock Features (enter zeros to disable a feature)"
        Me.fraTimeSpecific.Visible = False
        '
        'cmbAMPM
        '
        Me.cmbAMPM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAMPM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAMPM.ItemDataValues = "AM\r0\rPM\r0"
        Me.cmbAMPM.Location = New System.Drawing.Point(192, 16)
        Me.cmbAMPM.Name = "cmbAMPM"
    End Sub

End Class
