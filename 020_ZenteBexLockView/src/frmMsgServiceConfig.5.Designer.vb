Partial Friend Class frmMsgServiceConfig
    Inherits DorteTia.VB6Library.VB6Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgServiceConfig))
		Me.cmdDashboard = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdExit = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
		Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
		Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me.fraRecipList = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.chkLVR = New DorteTia.VB6Library.VB6CheckBox()
		Me.cmdAssign = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdTestDevice = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdEditResponder = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdAddResponder = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdDeleteResponder = New DorteTia.VB6Library.VB6CommandButton()
		Me.lstRecipients = New DorteTia.VB6Library.VB6ListBox()
		Me.lblCol3 = New DorteTia.VB6Library.VB6Label()
		Me.Label9 = New DorteTia.VB6Library.VB6Label()
		Me.lblCol2 = New DorteTia.VB6Library.VB6Label()
		Me.lblCol1 = New DorteTia.VB6Library.VB6Label()
		Me.Label3_000 = New DorteTia.VB6Library.VB6Label()
		Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
		Me.cmdEditGlobal = New DorteTia.VB6Library.VB6CommandButton()
		Me.chkAuxAlerts = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraAlertRepeat = New DorteTia.VB6Library.VB6Frame()
		Me.fraAlertRepeat3 = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.txtAlertRepeatMins_002 = New DorteTia.VB6Library.VB6TextBox()
		Me.txtAlertRepeatTimes_002 = New DorteTia.VB6Library.VB6TextBox()
		Me.Label8_009 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_010 = New DorteTia.VB6Library.VB6Label()
		Me.Label13_002 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_011 = New DorteTia.VB6Library.VB6Label()
		Me.fraAlertRepeat2 = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.txtAlertRepeatMins_001 = New DorteTia.VB6Library.VB6TextBox()
		Me.txtAlertRepeatTimes_001 = New DorteTia.VB6Library.VB6TextBox()
		Me.Label8_007 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_008 = New DorteTia.VB6Library.VB6Label()
		Me.Label13_001 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_012 = New DorteTia.VB6Library.VB6Label()
		Me.chkEscalate_002 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkEscalate_001 = New DorteTia.VB6Library.VB6CheckBox()
		Me.txtAlertRepeatTimes_000 = New DorteTia.VB6Library.VB6TextBox()
		Me.txtAlertRepeatMins_000 = New DorteTia.VB6Library.VB6TextBox()
		Me.Label8_013 = New DorteTia.VB6Library.VB6Label()
		Me.Label14_001 = New DorteTia.VB6Library.VB6Label()
		Me.Label14_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label13_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_006 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_004 = New DorteTia.VB6Library.VB6Label()
		Me.Label12_000 = New DorteTia.VB6Library.VB6Label()
		Me.fraAux = New DorteTia.VB6Library.VB6Frame()
		Me.chkBreakin = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAjar = New DorteTia.VB6Library.VB6CheckBox()
		Me.txtAjar = New DorteTia.VB6Library.VB6TextBox()
		Me.Label8_002 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_005 = New DorteTia.VB6Library.VB6Label()
		Me.fraTemperature = New DorteTia.VB6Library.VB6Frame()
		Me.chkTemp = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraBattery = New DorteTia.VB6Library.VB6Frame()
		Me.chkLowBat = New DorteTia.VB6Library.VB6CheckBox()
		Me.cmbBatteryState = New DorteTia.VB6Library.VB6ComboBox()
		Me.Label8_001 = New DorteTia.VB6Library.VB6Label()
		Me.fraOverdue = New DorteTia.VB6Library.VB6Frame()
		Me.chkOverdue = New DorteTia.VB6Library.VB6CheckBox()
		Me.txtOverdue = New DorteTia.VB6Library.VB6TextBox()
		Me.Label8_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label8_003 = New DorteTia.VB6Library.VB6Label()
		Me.Label4 = New DorteTia.VB6Library.VB6Label()
		Me.lblAlertRepInstruct = New DorteTia.VB6Library.VB6Label()
		Me.Label2_004 = New DorteTia.VB6Library.VB6Label()
		Me.Label2_003 = New DorteTia.VB6Library.VB6Label()
		Me.SSTab1_TabPage1_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Line1 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
		Me.cmdEFIConfiguration = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdEditTech = New DorteTia.VB6Library.VB6CommandButton()
		Me.fraSendEmail = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.optEmailSvc_000 = New DorteTia.VB6Library.VB6OptionButton()
		Me.optEmailSvc_001 = New DorteTia.VB6Library.VB6OptionButton()
		Me.Label11 = New DorteTia.VB6Library.VB6Label()
		Me.fraMsgConfig = New DorteTia.VB6Library.VB6Frame()
		Me.txtLoginPW = New DorteTia.VB6Library.VB6TextBox()
		Me.txtLoginName = New DorteTia.VB6Library.VB6TextBox()
		Me.txtURL = New DorteTia.VB6Library.VB6TextBox()
		Me.Label7_002 = New DorteTia.VB6Library.VB6Label()
		Me.Label7_001 = New DorteTia.VB6Library.VB6Label()
		Me.Label7_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label10 = New DorteTia.VB6Library.VB6Label()
		Me.fraSMTP = New DorteTia.VB6Library.VB6Frame()
		Me.fraServerAdvanced = New DorteTia.VB6Library.VB6Frame()
		Me.cmbSmtpAuthMethod = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmdAdvOK = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmbSmtpTimeout = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbSmtpEncryption = New DorteTia.VB6Library.VB6ComboBox()
		Me.Label5_001 = New DorteTia.VB6Library.VB6Label()
		Me.Label5_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label6 = New DorteTia.VB6Library.VB6Label()
		Me.fraServer = New DorteTia.VB6Library.VB6Frame()
		Me.cmdAdv = New DorteTia.VB6Library.VB6CommandButton()
		Me.txtSmtpPort = New DorteTia.VB6Library.VB6TextBox()
		Me.txtSmtpHost = New DorteTia.VB6Library.VB6TextBox()
		Me.Label1_005 = New DorteTia.VB6Library.VB6Label()
		Me.Label1_000 = New DorteTia.VB6Library.VB6Label()
		Me.txtFromAddress = New DorteTia.VB6Library.VB6TextBox()
		Me.txtFromName = New DorteTia.VB6Library.VB6TextBox()
		Me.chkSMTPReqAuth = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraAuth = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.txtSmtpPassword = New DorteTia.VB6Library.VB6TextBox()
		Me.txtSmtpUserName = New DorteTia.VB6Library.VB6TextBox()
		Me.Label1_003 = New DorteTia.VB6Library.VB6Label()
		Me.Label1_002 = New DorteTia.VB6Library.VB6Label()
		Me.Label15 = New DorteTia.VB6Library.VB6Label()
		Me.Label2_002 = New DorteTia.VB6Library.VB6Label()
		Me.Label1_001 = New DorteTia.VB6Library.VB6Label()
		Me.Label1_004 = New DorteTia.VB6Library.VB6Label()
		Me.Label2_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label2_001 = New DorteTia.VB6Library.VB6Label()
		Me.SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
		Me.Label16_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label16_001 = New DorteTia.VB6Library.VB6Label()
		Me.cmdSelectAll = New DorteTia.VB6Library.VB6CommandButton()
		Me.txtReportTitle = New DorteTia.VB6Library.VB6TextBox()
		Me.cmbReportTitle = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmdDest = New DorteTia.VB6Library.VB6CommandButton()
		Me.fraReportDetails = New DorteTia.VB6Library.VB6Frame()
		Me.chkSendAsOne = New System.Windows.Forms.CheckBox()
		Me.fraNarcExpired = New DorteTia.VB6Library.VB6Frame()
		Me.spinDaysNotice = New DevExpress.XtraEditors.SpinEdit()
		Me.lblDaysNotice = New DevExpress.XtraEditors.LabelControl()
		Me.chkTypeFormat_008 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkTypeFormat_009 = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraNarcUnusualUse = New DorteTia.VB6Library.VB6Frame()
		Me.chkTypeFormat_006 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkTypeFormat_007 = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraNarcAbsent = New DorteTia.VB6Library.VB6Frame()
		Me.chkTypeFormat_004 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkTypeFormat_005 = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraChkAudit = New DorteTia.VB6Library.VB6Frame()
		Me.chktypeFormat_000 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkTypeFormat_001 = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraChkTemp = New DorteTia.VB6Library.VB6Frame()
		Me.chkTypeFormat_002 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkTypeFormat_003 = New DorteTia.VB6Library.VB6CheckBox()
		Me.optFreq_000 = New DorteTia.VB6Library.VB6OptionButton()
		Me.optFreq_001 = New DorteTia.VB6Library.VB6OptionButton()
		Me.optFreq_002 = New DorteTia.VB6Library.VB6OptionButton()
		Me.cmbDOW = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbDOM = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbTOD = New DorteTia.VB6Library.VB6ComboBox()
		Me.chkIncludeAll = New DorteTia.VB6Library.VB6CheckBox()
		Me.Label21 = New DorteTia.VB6Library.VB6Label()
		Me.Label23 = New DorteTia.VB6Library.VB6Label()
		Me.lblDOW = New DorteTia.VB6Library.VB6Label()
		Me.lblDOM = New DorteTia.VB6Library.VB6Label()
		Me.Label26 = New DorteTia.VB6Library.VB6Label()
		Me.fraReportDetails_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Line2 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.Line3 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.fraLists = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.lstLocks = New DorteTia.VB6Library.VB6ListBox()
		Me.lstDestinations = New DorteTia.VB6Library.VB6ListBox()
		Me.Label18 = New DorteTia.VB6Library.VB6Label()
		Me.Label17 = New DorteTia.VB6Library.VB6Label()
		Me.fraReportButtons = New DorteTia.VB6Library.VB6Frame()
		Me.cmdDeleteReport = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdEditReport = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdAddReport = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdSquelch = New DorteTia.VB6Library.VB6CommandButton()
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab1.SuspendLayout()
		Me.SSTab1_TabPage0.SuspendLayout()
		Me.fraRecipList.SuspendLayout()
		Me.SSTab1_TabPage1.SuspendLayout()
		Me.fraAlertRepeat.SuspendLayout()
		Me.fraAlertRepeat3.SuspendLayout()
		Me.fraAlertRepeat2.SuspendLayout()
		Me.fraAux.SuspendLayout()
		Me.fraTemperature.SuspendLayout()
		Me.fraBattery.SuspendLayout()
		Me.fraOverdue.SuspendLayout()
		Me.SSTab1_TabPage2.SuspendLayout()
		Me.fraSendEmail.SuspendLayout()
		Me.fraMsgConfig.SuspendLayout()
		Me.fraSMTP.SuspendLayout()
		Me.fraServerAdvanced.SuspendLayout()
		Me.fraServer.SuspendLayout()
		Me.fraAuth.SuspendLayout()
		Me.SSTab1_TabPage3.SuspendLayout()
		Me.fraReportDetails.SuspendLayout()
		Me.fraNarcExpired.SuspendLayout()
		CType(Me.spinDaysNotice.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraNarcUnusualUse.SuspendLayout()
		Me.fraNarcAbsent.SuspendLayout()
		Me.fraChkAudit.SuspendLayout()
		Me.fraChkTemp.SuspendLayout()
		Me.fraLists.SuspendLayout()
		Me.fraReportButtons.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdDashboard
		'
		Me.cmdDashboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdDashboard.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDashboard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDashboard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDashboard.Location = New System.Drawing.Point(18, 502)
		Me.cmdDashboard.Name = "cmdDashboard"
		Me.cmdDashboard.Size = New System.Drawing.Size(103, 37)
		Me.cmdDashboard.TabIndex = 142
		Me.cmdDashboard.Text = "Compliance Dashboard"
		Me.cmdDashboard.UseVisualStyleBackColor = False
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(482, 504)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(87, 31)
		Me.cmdCancel.TabIndex = 125
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdCancel.Visible = False
		'
		'cmdExit
		'
		Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdExit.Location = New System.Drawing.Point(762, 504)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.Size = New System.Drawing.Size(87, 31)
		Me.cmdExit.TabIndex = 97
		Me.cmdExit.Text = "Exit"
		Me.cmdExit.UseVisualStyleBackColor = False
		'
		'cmdSave
		'
		Me.cmdSave.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSave.Location = New System.Drawing.Point(380, 504)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.Size = New System.Drawing.Size(87, 31)
		Me.cmdSave.TabIndex = 1
		Me.cmdSave.Text = "Save"
		Me.cmdSave.UseVisualStyleBackColor = False
		Me.cmdSave.Visible = False
		'
		'SSTab1
		'
		Me.SSTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage3)
		Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
		Me.SSTab1.Location = New System.Drawing.Point(0, 0)
		Me.SSTab1.Multiline = True
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.ShowToolTips = True
		Me.SSTab1.Size = New System.Drawing.Size(862, 483)
		Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
		Me.SSTab1.Tab = 0
		Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
		Me.SSTab1.TabIndex = 0
		Me.SSTab1.TabMaxWidth = 0.0!
		'
		'SSTab1_TabPage0
		'
		Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage0.Controls.Add(Me.fraRecipList)
		Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
		Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
		Me.SSTab1_TabPage0.Size = New System.Drawing.Size(854, 453)
		Me.SSTab1_TabPage0.TabIndex = 0
		Me.SSTab1_TabPage0.Text = "Responders"
		'
		'fraRecipList
		'
		Me.fraRecipList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraRecipList.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6appearance3D
		Me.fraRecipList.BackColor = System.Drawing.SystemColors.Control
		Me.fraRecipList.Controls.Add(Me.chkLVR)
		Me.fraRecipList.Controls.Add(Me.cmdAssign)
		Me.fraRecipList.Controls.Add(Me.cmdTestDevice)
		Me.fraRecipList.Controls.Add(Me.cmdEditResponder)
		Me.fraRecipList.Controls.Add(Me.cmdAddResponder)
		Me.fraRecipList.Controls.Add(Me.cmdDeleteResponder)
		Me.fraRecipList.Controls.Add(Me.lstRecipients)
		Me.fraRecipList.Controls.Add(Me.lblCol3)
		Me.fraRecipList.Controls.Add(Me.Label9)
		Me.fraRecipList.Controls.Add(Me.lblCol2)
		Me.fraRecipList.Controls.Add(Me.lblCol1)
		Me.fraRecipList.Controls.Add(Me.Label3_000)
		Me.fraRecipList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraRecipList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraRecipList.Location = New System.Drawing.Point(14, 4)
		Me.fraRecipList.Name = "fraRecipList"
		Me.fraRecipList.Size = New System.Drawing.Size(824, 447)
		Me.fraRecipList.TabIndex = 2
		'
		'chkLVR
		'
		Me.chkLVR.BackColor = System.Drawing.SystemColors.Control
		Me.chkLVR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkLVR.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkLVR.Location = New System.Drawing.Point(444, 336)
		Me.chkLVR.Name = "chkLVR"
		Me.chkLVR.Size = New System.Drawing.Size(177, 17)
		Me.chkLVR.TabIndex = 143
		Me.chkLVR.Text = "Set LockView as Responder"
		Me.ToolTip1.SetToolTip(Me.chkLVR, "Select to allow the Notifier to create and send """"pop-up"""" alert(s) that will " & _
				"appear on any computer that has LockView running.")
		Me.chkLVR.UseVisualStyleBackColor = False
		'
		'cmdAssign
		'
		Me.cmdAssign.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAssign.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAssign.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAssign.Location = New System.Drawing.Point(44, 372)
		Me.cmdAssign.Name = "cmdAssign"
		Me.cmdAssign.Size = New System.Drawing.Size(103, 37)
		Me.cmdAssign.TabIndex = 98
		Me.cmdAssign.Text = "Responder-Lock Assignment"
		Me.cmdAssign.UseVisualStyleBackColor = False
		'
		'cmdTestDevice
		'
		Me.cmdTestDevice.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTestDevice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTestDevice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTestDevice.Location = New System.Drawing.Point(44, 422)
		Me.cmdTestDevice.Name = "cmdTestDevice"
		Me.cmdTestDevice.Size = New System.Drawing.Size(103, 23)
		Me.cmdTestDevice.TabIndex = 7
		Me.cmdTestDevice.Text = "Responder Test"
		Me.cmdTestDevice.UseVisualStyleBackColor = False
		'
		'cmdEditResponder
		'
		Me.cmdEditResponder.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEditResponder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEditResponder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditResponder.Location = New System.Drawing.Point(171, 330)
		Me.cmdEditResponder.Name = "cmdEditResponder"
		Me.cmdEditResponder.Size = New System.Drawing.Size(103, 27)
		Me.cmdEditResponder.TabIndex = 6
		Me.cmdEditResponder.Text = "Edit Responder"
		Me.cmdEditResponder.UseVisualStyleBackColor = False
		'
		'cmdAddResponder
		'
		Me.cmdAddResponder.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddResponder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddResponder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddResponder.Location = New System.Drawing.Point(44, 330)
		Me.cmdAddResponder.Name = "cmdAddResponder"
		Me.cmdAddResponder.Size = New System.Drawing.Size(103, 27)
		Me.cmdAddResponder.TabIndex = 5
		Me.cmdAddResponder.Text = "Add Responder"
		Me.cmdAddResponder.UseVisualStyleBackColor = False
		'
		'cmdDeleteResponder
		'
		Me.cmdDeleteResponder.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDeleteResponder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDeleteResponder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDeleteResponder.Location = New System.Drawing.Point(298, 330)
		Me.cmdDeleteResponder.Name = "cmdDeleteResponder"
		Me.cmdDeleteResponder.Size = New System.Drawing.Size(103, 27)
		Me.cmdDeleteResponder.TabIndex = 4
		Me.cmdDeleteResponder.Text = "Delete Responder"
		Me.cmdDeleteResponder.UseVisualStyleBackColor = False
		'
		'lstRecipients
		'
		Me.lstRecipients.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstRecipients.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstRecipients.ItemHeight = 14
		Me.lstRecipients.Location = New System.Drawing.Point(10, 36)
		Me.lstRecipients.Name = "lstRecipients"
		Me.lstRecipients.Size = New System.Drawing.Size(808, 256)
		Me.lstRecipients.TabIndex = 3
		'
		'lblCol3
		'
		Me.lblCol3.BackColor = System.Drawing.SystemColors.Control
		Me.lblCol3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCol3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCol3.Location = New System.Drawing.Point(560, 14)
		Me.lblCol3.Name = "lblCol3"
		Me.lblCol3.Size = New System.Drawing.Size(97, 15)
		Me.lblCol3.TabIndex = 100
		Me.lblCol3.Text = "Notified For"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(160, 426)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(299, 17)
		Me.Label9.TabIndex = 77
		Me.Label9.Text = "Send a test message to any of a responder's active devices."
		'
		'lblCol2
		'
		Me.lblCol2.BackColor = System.Drawing.SystemColors.Control
		Me.lblCol2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCol2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCol2.Location = New System.Drawing.Point(324, 14)
		Me.lblCol2.Name = "lblCol2"
		Me.lblCol2.Size = New System.Drawing.Size(97, 15)
		Me.lblCol2.TabIndex = 10
		Me.lblCol2.Text = "Activated Devices"
		'
		'lblCol1
		'
		Me.lblCol1.AutoSize = True
		Me.lblCol1.BackColor = System.Drawing.SystemColors.Control
		Me.lblCol1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCol1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCol1.Location = New System.Drawing.Point(28, 14)
		Me.lblCol1.Name = "lblCol1"
		Me.lblCol1.Size = New System.Drawing.Size(90, 13)
		Me.lblCol1.TabIndex = 9
		Me.lblCol1.Text = "Responder Name"
		'
		'Label3_000
		'
		Me.Label3_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label3_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3_000.Location = New System.Drawing.Point(10, 300)
		Me.Label3_000.Name = "Label3_000"
		Me.Label3_000.Size = New System.Drawing.Size(425, 15)
		Me.Label3_000.TabIndex = 8
		Me.Label3_000.Text = "You may Double-Click a name to view/edit a Responder's settings"
		Me.Label3_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'SSTab1_TabPage1
		'
		Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage1.Controls.Add(Me.cmdEditGlobal)
		Me.SSTab1_TabPage1.Controls.Add(Me.chkAuxAlerts)
		Me.SSTab1_TabPage1.Controls.Add(Me.fraAlertRepeat)
		Me.SSTab1_TabPage1.Controls.Add(Me.fraAux)
		Me.SSTab1_TabPage1.Controls.Add(Me.fraTemperature)
		Me.SSTab1_TabPage1.Controls.Add(Me.fraBattery)
		Me.SSTab1_TabPage1.Controls.Add(Me.fraOverdue)
		Me.SSTab1_TabPage1.Controls.Add(Me.Label4)
		Me.SSTab1_TabPage1.Controls.Add(Me.lblAlertRepInstruct)
		Me.SSTab1_TabPage1.Controls.Add(Me.Label2_004)
		Me.SSTab1_TabPage1.Controls.Add(Me.Label2_003)
		Me.SSTab1_TabPage1.Controls.Add(Me.SSTab1_TabPage1_ShapeContainer)
		Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 26)
		Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
		Me.SSTab1_TabPage1.Size = New System.Drawing.Size(854, 453)
		Me.SSTab1_TabPage1.TabIndex = 1
		Me.SSTab1_TabPage1.Text = "Global Lock Settings"
		'
		'cmdEditGlobal
		'
		Me.cmdEditGlobal.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEditGlobal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEditGlobal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditGlobal.Location = New System.Drawing.Point(340, 410)
		Me.cmdEditGlobal.Name = "cmdEditGlobal"
		Me.cmdEditGlobal.Size = New System.Drawing.Size(85, 35)
		Me.cmdEditGlobal.TabIndex = 141
		Me.cmdEditGlobal.Text = "Edit Global Lock Settings"
		Me.cmdEditGlobal.UseVisualStyleBackColor = False
		'
		'chkAuxAlerts
		'
		Me.chkAuxAlerts.BackColor = System.Drawing.SystemColors.Control
		Me.chkAuxAlerts.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAuxAlerts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAuxAlerts.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAuxAlerts.Location = New System.Drawing.Point(42, 244)
		Me.chkAuxAlerts.Name = "chkAuxAlerts"
		Me.chkAuxAlerts.Size = New System.Drawing.Size(167, 17)
		Me.chkAuxAlerts.TabIndex = 75
		Me.chkAuxAlerts.Text = "Configure Door Switch Alert(s)*"
		Me.chkAuxAlerts.UseVisualStyleBackColor = False
		'
		'fraAlertRepeat
		'
		Me.fraAlertRepeat.BackColor = System.Drawing.SystemColors.Control
		Me.fraAlertRepeat.Controls.Add(Me.fraAlertRepeat3)
		Me.fraAlertRepeat.Controls.Add(Me.fraAlertRepeat2)
		Me.fraAlertRepeat.Controls.Add(Me.chkEscalate_002)
		Me.fraAlertRepeat.Controls.Add(Me.chkEscalate_001)
		Me.fraAlertRepeat.Controls.Add(Me.txtAlertRepeatTimes_000)
		Me.fraAlertRepeat.Controls.Add(Me.txtAlertRepeatMins_000)
		Me.fraAlertRepeat.Controls.Add(Me.Label8_013)
		Me.fraAlertRepeat.Controls.Add(Me.Label14_001)
		Me.fraAlertRepeat.Controls.Add(Me.Label14_000)
		Me.fraAlertRepeat.Controls.Add(Me.Label13_000)
		Me.fraAlertRepeat.Controls.Add(Me.Label8_006)
		Me.fraAlertRepeat.Controls.Add(Me.Label8_004)
		Me.fraAlertRepeat.Controls.Add(Me.Label12_000)
		Me.fraAlertRepeat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAlertRepeat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAlertRepeat.Location = New System.Drawing.Point(400, 72)
		Me.fraAlertRepeat.Name = "fraAlertRepeat"
		Me.fraAlertRepeat.Size = New System.Drawing.Size(297, 302)
		Me.fraAlertRepeat.TabIndex = 64
		Me.fraAlertRepeat.TabStop = False
		'
		'fraAlertRepeat3
		'
		Me.fraAlertRepeat3.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6appearance3D
		Me.fraAlertRepeat3.BackColor = System.Drawing.SystemColors.Control
		Me.fraAlertRepeat3.Controls.Add(Me.txtAlertRepeatMins_002)
		Me.fraAlertRepeat3.Controls.Add(Me.txtAlertRepeatTimes_002)
		Me.fraAlertRepeat3.Controls.Add(Me.Label8_009)
		Me.fraAlertRepeat3.Controls.Add(Me.Label8_010)
		Me.fraAlertRepeat3.Controls.Add(Me.Label13_002)
		Me.fraAlertRepeat3.Controls.Add(Me.Label8_011)
		Me.fraAlertRepeat3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAlertRepeat3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAlertRepeat3.Location = New System.Drawing.Point(96, 245)
		Me.fraAlertRepeat3.Name = "fraAlertRepeat3"
		Me.fraAlertRepeat3.Size = New System.Drawing.Size(191, 49)
		Me.fraAlertRepeat3.TabIndex = 87
		'
		'txtAlertRepeatMins_002
		'
		Me.txtAlertRepeatMins_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAlertRepeatMins_002.Location = New System.Drawing.Point(32, 0)
		Me.txtAlertRepeatMins_002.MaxLength = 3
		Me.txtAlertRepeatMins_002.Name = "txtAlertRepeatMins_002"
		Me.txtAlertRepeatMins_002.Size = New System.Drawing.Size(31, 20)
		Me.txtAlertRepeatMins_002.TabIndex = 89
		Me.txtAlertRepeatMins_002.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtAlertRepeatTimes_002
		'
		Me.txtAlertRepeatTimes_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAlertRepeatTimes_002.Location = New System.Drawing.Point(32, 22)
		Me.txtAlertRepeatTimes_002.MaxLength = 2
		Me.txtAlertRepeatTimes_002.Name = "txtAlertRepeatTimes_002"
		Me.txtAlertRepeatTimes_002.Size = New System.Drawing.Size(31, 20)
		Me.txtAlertRepeatTimes_002.TabIndex = 88
		Me.txtAlertRepeatTimes_002.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label8_009
		'
		Me.Label8_009.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_009.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_009.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_009.Location = New System.Drawing.Point(68, 2)
		Me.Label8_009.Name = "Label8_009"
		Me.Label8_009.Size = New System.Drawing.Size(48, 17)
		Me.Label8_009.TabIndex = 93
		Me.Label8_009.Text = "minutes"
		'
		'Label8_010
		'
		Me.Label8_010.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_010.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label8_010.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_010.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_010.Location = New System.Drawing.Point(0, 26)
		Me.Label8_010.Name = "Label8_010"
		Me.Label8_010.Size = New System.Drawing.Size(27, 17)
		Me.Label8_010.TabIndex = 92
		Me.Label8_010.Text = "until"
		Me.Label8_010.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label13_002
		'
		Me.Label13_002.BackColor = System.Drawing.SystemColors.Control
		Me.Label13_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13_002.Location = New System.Drawing.Point(66, 26)
		Me.Label13_002.Name = "Label13_002"
		Me.Label13_002.Size = New System.Drawing.Size(119, 13)
		Me.Label13_002.TabIndex = 91
		Me.Label13_002.Text = "* alerts have been sent"
		'
		'Label8_011
		'
		Me.Label8_011.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_011.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label8_011.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_011.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_011.Location = New System.Drawing.Point(2, 2)
		Me.Label8_011.Name = "Label8_011"
		Me.Label8_011.Size = New System.Drawing.Size(27, 17)
		Me.Label8_011.TabIndex = 90
		Me.Label8_011.Text = "every"
		Me.Label8_011.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'fraAlertRepeat2
		'
		Me.fraAlertRepeat2.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6appearance3D
		Me.fraAlertRepeat2.BackColor = System.Drawing.SystemColors.Control
		Me.fraAlertRepeat2.Controls.Add(Me.txtAlertRepeatMins_001)
		Me.fraAlertRepeat2.Controls.Add(Me.txtAlertRepeatTimes_001)
		Me.fraAlertRepeat2.Controls.Add(Me.Label8_007)
		Me.fraAlertRepeat2.Controls.Add(Me.Label8_008)
		Me.fraAlertRepeat2.Controls.Add(Me.Label13_001)
		Me.fraAlertRepeat2.Controls.Add(Me.Label8_012)
		Me.fraAlertRepeat2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAlertRepeat2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAlertRepeat2.Location = New System.Drawing.Point(96, 139)
		Me.fraAlertRepeat2.Name = "fraAlertRepeat2"
		Me.fraAlertRepeat2.Size = New System.Drawing.Size(189, 49)
		Me.fraAlertRepeat2.TabIndex = 80
		'
		'txtAlertRepeatMins_001
		'
		Me.txtAlertRepeatMins_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAlertRepeatMins_001.Location = New System.Drawing.Point(32, 0)
		Me.txtAlertRepeatMins_001.MaxLength = 3
		Me.txtAlertRepeatMins_001.Name = "txtAlertRepeatMins_001"
		Me.txtAlertRepeatMins_001.Size = New System.Drawing.Size(31, 20)
		Me.txtAlertRepeatMins_001.TabIndex = 82
		Me.txtAlertRepeatMins_001.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtAlertRepeatTimes_001
		'
		Me.txtAlertRepeatTimes_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAlertRepeatTimes_001.Location = New System.Drawing.Point(32, 24)
		Me.txtAlertRepeatTimes_001.MaxLength = 2
		Me.txtAlertRepeatTimes_001.Name = "txtAlertRepeatTimes_001"
		Me.txtAlertRepeatTimes_001.Size = New System.Drawing.Size(31, 20)
		Me.txtAlertRepeatTimes_001.TabIndex = 81
		Me.txtAlertRepeatTimes_001.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label8_007
		'
		Me.Label8_007.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_007.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_007.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_007.Location = New System.Drawing.Point(68, 2)
		Me.Label8_007.Name = "Label8_007"
		Me.Label8_007.Size = New System.Drawing.Size(48, 17)
		Me.Label8_007.TabIndex = 86
		Me.Label8_007.Text = "minutes"
		'
		'Label8_008
		'
		Me.Label8_008.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_008.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label8_008.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_008.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_008.Location = New System.Drawing.Point(0, 28)
		Me.Label8_008.Name = "Label8_008"
		Me.Label8_008.Size = New System.Drawing.Size(27, 17)
		Me.Label8_008.TabIndex = 85
		Me.Label8_008.Text = "until"
		Me.Label8_008.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label13_001
		'
		Me.Label13_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label13_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13_001.Location = New System.Drawing.Point(66, 28)
		Me.Label13_001.Name = "Label13_001"
		Me.Label13_001.Size = New System.Drawing.Size(119, 13)
		Me.Label13_001.TabIndex = 84
		Me.Label13_001.Text = "* alerts have been sent"
		'
		'Label8_012
		'
		Me.Label8_012.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_012.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label8_012.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_012.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_012.Location = New System.Drawing.Point(2, 2)
		Me.Label8_012.Name = "Label8_012"
		Me.Label8_012.Size = New System.Drawing.Size(27, 17)
		Me.Label8_012.TabIndex = 83
		Me.Label8_012.Text = "every"
		Me.Label8_012.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'chkEscalate_002
		'
		Me.chkEscalate_002.BackColor = System.Drawing.SystemColors.Control
		Me.chkEscalate_002.Checked = True
		Me.chkEscalate_002.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkEscalate_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEscalate_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEscalate_002.Location = New System.Drawing.Point(26, 225)
		Me.chkEscalate_002.Name = "chkEscalate_002"
		Me.chkEscalate_002.Size = New System.Drawing.Size(253, 17)
		Me.chkEscalate_002.TabIndex = 79
		Me.chkEscalate_002.Text = "Send Alert(s) to 1st, 2nd and 3rd Responder(s)"
		Me.chkEscalate_002.UseVisualStyleBackColor = False
		'
		'chkEscalate_001
		'
		Me.chkEscalate_001.BackColor = System.Drawing.SystemColors.Control
		Me.chkEscalate_001.Checked = True
		Me.chkEscalate_001.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkEscalate_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEscalate_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEscalate_001.Location = New System.Drawing.Point(24, 117)
		Me.chkEscalate_001.Name = "chkEscalate_001"
		Me.chkEscalate_001.Size = New System.Drawing.Size(253, 17)
		Me.chkEscalate_001.TabIndex = 78
		Me.chkEscalate_001.Text = "Send Alert(s) to 1st and 2nd Responder(s)"
		Me.chkEscalate_001.UseVisualStyleBackColor = False
		'
		'txtAlertRepeatTimes_000
		'
		Me.txtAlertRepeatTimes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAlertRepeatTimes_000.Location = New System.Drawing.Point(130, 52)
		Me.txtAlertRepeatTimes_000.MaxLength = 2
		Me.txtAlertRepeatTimes_000.Name = "txtAlertRepeatTimes_000"
		Me.txtAlertRepeatTimes_000.Size = New System.Drawing.Size(31, 20)
		Me.txtAlertRepeatTimes_000.TabIndex = 67
		Me.txtAlertRepeatTimes_000.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtAlertRepeatMins_000
		'
		Me.txtAlertRepeatMins_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAlertRepeatMins_000.Location = New System.Drawing.Point(130, 30)
		Me.txtAlertRepeatMins_000.MaxLength = 3
		Me.txtAlertRepeatMins_000.Name = "txtAlertRepeatMins_000"
		Me.txtAlertRepeatMins_000.Size = New System.Drawing.Size(31, 20)
		Me.txtAlertRepeatMins_000.TabIndex = 66
		Me.txtAlertRepeatMins_000.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label8_013
		'
		Me.Label8_013.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_013.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label8_013.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_013.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_013.Location = New System.Drawing.Point(100, 32)
		Me.Label8_013.Name = "Label8_013"
		Me.Label8_013.Size = New System.Drawing.Size(27, 17)
		Me.Label8_013.TabIndex = 73
		Me.Label8_013.Text = "every"
		Me.Label8_013.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label14_001
		'
		Me.Label14_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label14_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14_001.Location = New System.Drawing.Point(20, 209)
		Me.Label14_001.Name = "Label14_001"
		Me.Label14_001.Size = New System.Drawing.Size(69, 11)
		Me.Label14_001.TabIndex = 72
		Me.Label14_001.Text = "- - - Then - - -"
		'
		'Label14_000
		'
		Me.Label14_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label14_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14_000.Location = New System.Drawing.Point(20, 99)
		Me.Label14_000.Name = "Label14_000"
		Me.Label14_000.Size = New System.Drawing.Size(69, 11)
		Me.Label14_000.TabIndex = 71
		Me.Label14_000.Text = "- - - Then - - -"
		'
		'Label13_000
		'
		Me.Label13_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label13_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13_000.Location = New System.Drawing.Point(164, 56)
		Me.Label13_000.Name = "Label13_000"
		Me.Label13_000.Size = New System.Drawing.Size(119, 13)
		Me.Label13_000.TabIndex = 70
		Me.Label13_000.Text = "* alerts have been sent"
		'
		'Label8_006
		'
		Me.Label8_006.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_006.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label8_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_006.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_006.Location = New System.Drawing.Point(98, 56)
		Me.Label8_006.Name = "Label8_006"
		Me.Label8_006.Size = New System.Drawing.Size(27, 17)
		Me.Label8_006.TabIndex = 69
		Me.Label8_006.Text = "until"
		Me.Label8_006.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label8_004
		'
		Me.Label8_004.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_004.Location = New System.Drawing.Point(166, 32)
		Me.Label8_004.Name = "Label8_004"
		Me.Label8_004.Size = New System.Drawing.Size(48, 17)
		Me.Label8_004.TabIndex = 68
		Me.Label8_004.Text = "minutes"
		'
		'Label12_000
		'
		Me.Label12_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label12_000.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label12_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12_000.Location = New System.Drawing.Point(42, 12)
		Me.Label12_000.Name = "Label12_000"
		Me.Label12_000.Size = New System.Drawing.Size(155, 13)
		Me.Label12_000.TabIndex = 65
		Me.Label12_000.Text = "Send Alert(s) to 1st Responder(s)"
		'
		'fraAux
		'
		Me.fraAux.BackColor = System.Drawing.SystemColors.Control
		Me.fraAux.Controls.Add(Me.chkBreakin)
		Me.fraAux.Controls.Add(Me.chkAjar)
		Me.fraAux.Controls.Add(Me.txtAjar)
		Me.fraAux.Controls.Add(Me.Label8_002)
		Me.fraAux.Controls.Add(Me.Label8_005)
		Me.fraAux.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAux.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAux.Location = New System.Drawing.Point(36, 262)
		Me.fraAux.Name = "fraAux"
		Me.fraAux.Size = New System.Drawing.Size(323, 99)
		Me.fraAux.TabIndex = 23
		Me.fraAux.TabStop = False
		Me.fraAux.Visible = False
		'
		'chkBreakin
		'
		Me.chkBreakin.BackColor = System.Drawing.SystemColors.Control
		Me.chkBreakin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkBreakin.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkBreakin.Location = New System.Drawing.Point(34, 18)
		Me.chkBreakin.Name = "chkBreakin"
		Me.chkBreakin.Size = New System.Drawing.Size(207, 17)
		Me.chkBreakin.TabIndex = 26
		Me.chkBreakin.Text = "Unauthorized Entry"
		Me.chkBreakin.UseVisualStyleBackColor = False
		'
		'chkAjar
		'
		Me.chkAjar.BackColor = System.Drawing.SystemColors.Control
		Me.chkAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAjar.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAjar.Location = New System.Drawing.Point(34, 48)
		Me.chkAjar.Name = "chkAjar"
		Me.chkAjar.Size = New System.Drawing.Size(207, 17)
		Me.chkAjar.TabIndex = 25
		Me.chkAjar.Text = "Door Ajar"
		Me.chkAjar.UseVisualStyleBackColor = False
		'
		'txtAjar
		'
		Me.txtAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAjar.Location = New System.Drawing.Point(198, 70)
		Me.txtAjar.MaxLength = 4
		Me.txtAjar.Name = "txtAjar"
		Me.txtAjar.Size = New System.Drawing.Size(31, 20)
		Me.txtAjar.TabIndex = 24
		Me.txtAjar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtAjar.Visible = False
		'
		'Label8_002
		'
		Me.Label8_002.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_002.Location = New System.Drawing.Point(54, 72)
		Me.Label8_002.Name = "Label8_002"
		Me.Label8_002.Size = New System.Drawing.Size(137, 17)
		Me.Label8_002.TabIndex = 28
		Me.Label8_002.Text = "Send alert if door is ajar for"
		Me.Label8_002.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label8_002.Visible = False
		'
		'Label8_005
		'
		Me.Label8_005.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_005.Location = New System.Drawing.Point(232, 72)
		Me.Label8_005.Name = "Label8_005"
		Me.Label8_005.Size = New System.Drawing.Size(67, 17)
		Me.Label8_005.TabIndex = 27
		Me.Label8_005.Text = "minutes"
		Me.Label8_005.Visible = False
		'
		'fraTemperature
		'
		Me.fraTemperature.BackColor = System.Drawing.SystemColors.Control
		Me.fraTemperature.Controls.Add(Me.chkTemp)
		Me.fraTemperature.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraTemperature.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraTemperature.Location = New System.Drawing.Point(38, 197)
		Me.fraTemperature.Name = "fraTemperature"
		Me.fraTemperature.Size = New System.Drawing.Size(323, 27)
		Me.fraTemperature.TabIndex = 21
		Me.fraTemperature.TabStop = False
		'
		'chkTemp
		'
		Me.chkTemp.BackColor = System.Drawing.SystemColors.Control
		Me.chkTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTemp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTemp.Location = New System.Drawing.Point(4, 8)
		Me.chkTemp.Name = "chkTemp"
		Me.chkTemp.Size = New System.Drawing.Size(245, 17)
		Me.chkTemp.TabIndex = 22
		Me.chkTemp.Text = "Temperature Outside Limits*"
		Me.chkTemp.UseVisualStyleBackColor = False
		'
		'fraBattery
		'
		Me.fraBattery.BackColor = System.Drawing.SystemColors.Control
		Me.fraBattery.Controls.Add(Me.chkLowBat)
		Me.fraBattery.Controls.Add(Me.cmbBatteryState)
		Me.fraBattery.Controls.Add(Me.Label8_001)
		Me.fraBattery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraBattery.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraBattery.Location = New System.Drawing.Point(38, 145)
		Me.fraBattery.Name = "fraBattery"
		Me.fraBattery.Size = New System.Drawing.Size(323, 31)
		Me.fraBattery.TabIndex = 17
		Me.fraBattery.TabStop = False
		'
		'chkLowBat
		'
		Me.chkLowBat.BackColor = System.Drawing.SystemColors.Control
		Me.chkLowBat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkLowBat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkLowBat.Location = New System.Drawing.Point(4, 10)
		Me.chkLowBat.Name = "chkLowBat"
		Me.chkLowBat.Size = New System.Drawing.Size(121, 15)
		Me.chkLowBat.TabIndex = 19
		Me.chkLowBat.Text = "Battery Low"
		Me.chkLowBat.UseVisualStyleBackColor = False
		'
		'cmbBatteryState
		'
		Me.cmbBatteryState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbBatteryState.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbBatteryState.ItemDataValues = "Good\r0\rFair\r0\rLow\r0\rCritical\r0"
		Me.cmbBatteryState.Location = New System.Drawing.Point(278, 10)
		Me.cmbBatteryState.Name = "cmbBatteryState"
		Me.cmbBatteryState.Size = New System.Drawing.Size(79, 21)
		Me.cmbBatteryState.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbBatteryState.TabIndex = 18
		Me.cmbBatteryState.Visible = False
		'
		'Label8_001
		'
		Me.Label8_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_001.Location = New System.Drawing.Point(96, 14)
		Me.Label8_001.Name = "Label8_001"
		Me.Label8_001.Size = New System.Drawing.Size(177, 17)
		Me.Label8_001.TabIndex = 20
		Me.Label8_001.Text = "Send alert if battery power drops to"
		Me.Label8_001.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Label8_001.Visible = False
		'
		'fraOverdue
		'
		Me.fraOverdue.BackColor = System.Drawing.SystemColors.Control
		Me.fraOverdue.Controls.Add(Me.chkOverdue)
		Me.fraOverdue.Controls.Add(Me.txtOverdue)
		Me.fraOverdue.Controls.Add(Me.Label8_000)
		Me.fraOverdue.Controls.Add(Me.Label8_003)
		Me.fraOverdue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraOverdue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraOverdue.Location = New System.Drawing.Point(40, 72)
		Me.fraOverdue.Name = "fraOverdue"
		Me.fraOverdue.Size = New System.Drawing.Size(323, 55)
		Me.fraOverdue.TabIndex = 11
		Me.fraOverdue.TabStop = False
		'
		'chkOverdue
		'
		Me.chkOverdue.BackColor = System.Drawing.SystemColors.Control
		Me.chkOverdue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkOverdue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOverdue.Location = New System.Drawing.Point(4, 8)
		Me.chkOverdue.Name = "chkOverdue"
		Me.chkOverdue.Size = New System.Drawing.Size(207, 17)
		Me.chkOverdue.TabIndex = 13
		Me.chkOverdue.Text = "Overdue Network Check-In"
		Me.chkOverdue.UseVisualStyleBackColor = False
		'
		'txtOverdue
		'
		Me.txtOverdue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtOverdue.Location = New System.Drawing.Point(140, 28)
		Me.txtOverdue.MaxLength = 4
		Me.txtOverdue.Name = "txtOverdue"
		Me.txtOverdue.Size = New System.Drawing.Size(31, 20)
		Me.txtOverdue.TabIndex = 12
		Me.txtOverdue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label8_000
		'
		Me.Label8_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_000.Location = New System.Drawing.Point(38, 30)
		Me.Label8_000.Name = "Label8_000"
		Me.Label8_000.Size = New System.Drawing.Size(97, 17)
		Me.Label8_000.TabIndex = 15
		Me.Label8_000.Text = "Send alert if lock is"
		Me.Label8_000.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label8_003
		'
		Me.Label8_003.BackColor = System.Drawing.SystemColors.Control
		Me.Label8_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8_003.Location = New System.Drawing.Point(174, 30)
		Me.Label8_003.Name = "Label8_003"
		Me.Label8_003.Size = New System.Drawing.Size(121, 17)
		Me.Label8_003.TabIndex = 14
		Me.Label8_003.Text = "minutes late checking in"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(20, 380)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(337, 19)
		Me.Label4.TabIndex = 76
		Me.Label4.Text = "* Alerts are sent only if a lock's corresponding alarm is activated"
		'
		'lblAlertRepInstruct
		'
		Me.lblAlertRepInstruct.BackColor = System.Drawing.SystemColors.Control
		Me.lblAlertRepInstruct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAlertRepInstruct.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAlertRepInstruct.Location = New System.Drawing.Point(426, 344)
		Me.lblAlertRepInstruct.Name = "lblAlertRepInstruct"
		Me.lblAlertRepInstruct.Size = New System.Drawing.Size(243, 43)
		Me.lblAlertRepInstruct.TabIndex = 74
		'
		'Label2_004
		'
		Me.Label2_004.BackColor = System.Drawing.SystemColors.Control
		Me.Label2_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2_004.Location = New System.Drawing.Point(422, 50)
		Me.Label2_004.Name = "Label2_004"
		Me.Label2_004.Size = New System.Drawing.Size(167, 19)
		Me.Label2_004.TabIndex = 63
		Me.Label2_004.Text = "Alert Escalation Settings:"
		'
		'Label2_003
		'
		Me.Label2_003.BackColor = System.Drawing.SystemColors.Control
		Me.Label2_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2_003.Location = New System.Drawing.Point(20, 50)
		Me.Label2_003.Name = "Label2_003"
		Me.Label2_003.Size = New System.Drawing.Size(343, 19)
		Me.Label2_003.TabIndex = 16
		Me.Label2_003.Text = "Check boxes of events for which you want to send Alert(s):"
		'
		'SSTab1_TabPage1_ShapeContainer
		'
		Me.SSTab1_TabPage1_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage1_ShapeContainer.Location = New System.Drawing.Point(0, 0)
		Me.SSTab1_TabPage1_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
		Me.SSTab1_TabPage1_ShapeContainer.Name = "SSTab1_TabPage1_ShapeContainer"
		Me.SSTab1_TabPage1_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
		Me.SSTab1_TabPage1_ShapeContainer.Size = New System.Drawing.Size(854, 453)
		Me.SSTab1_TabPage1_ShapeContainer.TabIndex = 142
		Me.SSTab1_TabPage1_ShapeContainer.TabStop = False
		'
		'Line1
		'
		Me.Line1.Name = "Line1"
		Me.Line1.X1_ = 382
		Me.Line1.X2_ = 382
		Me.Line1.Y1_ = 44
		Me.Line1.Y2_ = 390
		'
		'SSTab1_TabPage2
		'
		Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage2.Controls.Add(Me.cmdEFIConfiguration)
		Me.SSTab1_TabPage2.Controls.Add(Me.cmdEditTech)
		Me.SSTab1_TabPage2.Controls.Add(Me.fraSendEmail)
		Me.SSTab1_TabPage2.Controls.Add(Me.fraMsgConfig)
		Me.SSTab1_TabPage2.Controls.Add(Me.fraSMTP)
		Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 26)
		Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
		Me.SSTab1_TabPage2.Size = New System.Drawing.Size(854, 453)
		Me.SSTab1_TabPage2.TabIndex = 2
		Me.SSTab1_TabPage2.Text = "Technical Setup"
		'
		'cmdEFIConfiguration
		'
		Me.cmdEFIConfiguration.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEFIConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdEFIConfiguration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEFIConfiguration.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEFIConfiguration.Location = New System.Drawing.Point(600, 416)
		Me.cmdEFIConfiguration.Name = "cmdEFIConfiguration"
		Me.cmdEFIConfiguration.Size = New System.Drawing.Size(95, 33)
		Me.cmdEFIConfiguration.TabIndex = 144
		Me.cmdEFIConfiguration.Text = "EFI Configuration..."
		Me.cmdEFIConfiguration.UseVisualStyleBackColor = False
		Me.cmdEFIConfiguration.Visible = False
		'
		'cmdEditTech
		'
		Me.cmdEditTech.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEditTech.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEditTech.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditTech.Location = New System.Drawing.Point(298, 416)
		Me.cmdEditTech.Name = "cmdEditTech"
		Me.cmdEditTech.Size = New System.Drawing.Size(95, 33)
		Me.cmdEditTech.TabIndex = 140
		Me.cmdEditTech.Text = "Edit Services"
		Me.cmdEditTech.UseVisualStyleBackColor = False
		'
		'fraSendEmail
		'
		Me.fraSendEmail.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6appearance3D
		Me.fraSendEmail.BackColor = System.Drawing.SystemColors.Control
		Me.fraSendEmail.Controls.Add(Me.optEmailSvc_000)
		Me.fraSendEmail.Controls.Add(Me.optEmailSvc_001)
		Me.fraSendEmail.Controls.Add(Me.Label11)
		Me.fraSendEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraSendEmail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraSendEmail.Location = New System.Drawing.Point(164, 142)
		Me.fraSendEmail.Name = "fraSendEmail"
		Me.fraSendEmail.Size = New System.Drawing.Size(473, 23)
		Me.fraSendEmail.TabIndex = 136
		'
		'optEmailSvc_000
		'
		Me.optEmailSvc_000.BackColor = System.Drawing.SystemColors.Control
		Me.optEmailSvc_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optEmailSvc_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optEmailSvc_000.Location = New System.Drawing.Point(122, 0)
		Me.optEmailSvc_000.Name = "optEmailSvc_000"
		Me.optEmailSvc_000.Size = New System.Drawing.Size(123, 17)
		Me.optEmailSvc_000.TabIndex = 138
		Me.optEmailSvc_000.TabStop = True
		Me.optEmailSvc_000.Text = "Messaging Service"
		Me.optEmailSvc_000.UseVisualStyleBackColor = False
		'
		'optEmailSvc_001
		'
		Me.optEmailSvc_001.BackColor = System.Drawing.SystemColors.Control
		Me.optEmailSvc_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optEmailSvc_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optEmailSvc_001.Location = New System.Drawing.Point(248, 0)
		Me.optEmailSvc_001.Name = "optEmailSvc_001"
		Me.optEmailSvc_001.Size = New System.Drawing.Size(99, 17)
		Me.optEmailSvc_001.TabIndex = 137
		Me.optEmailSvc_001.TabStop = True
		Me.optEmailSvc_001.Text = "SMTP Server"
		Me.optEmailSvc_001.UseVisualStyleBackColor = False
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(0, 0)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(105, 17)
		Me.Label11.TabIndex = 139
		Me.Label11.Text = "Send email through:"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'fraMsgConfig
		'
		Me.fraMsgConfig.BackColor = System.Drawing.SystemColors.Control
		Me.fraMsgConfig.Controls.Add(Me.txtLoginPW)
		Me.fraMsgConfig.Controls.Add(Me.txtLoginName)
		Me.fraMsgConfig.Controls.Add(Me.txtURL)
		Me.fraMsgConfig.Controls.Add(Me.Label7_002)
		Me.fraMsgConfig.Controls.Add(Me.Label7_001)
		Me.fraMsgConfig.Controls.Add(Me.Label7_000)
		Me.fraMsgConfig.Controls.Add(Me.Label10)
		Me.fraMsgConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraMsgConfig.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraMsgConfig.Location = New System.Drawing.Point(20, 22)
		Me.fraMsgConfig.Name = "fraMsgConfig"
		Me.fraMsgConfig.Size = New System.Drawing.Size(665, 111)
		Me.fraMsgConfig.TabIndex = 55
		Me.fraMsgConfig.TabStop = False
		Me.fraMsgConfig.Text = "Messaging Service Configuration"
		'
		'txtLoginPW
		'
		Me.txtLoginPW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLoginPW.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtLoginPW.Location = New System.Drawing.Point(456, 78)
		Me.txtLoginPW.Name = "txtLoginPW"
		Me.txtLoginPW.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtLoginPW.Size = New System.Drawing.Size(177, 20)
		Me.txtLoginPW.TabIndex = 58
		'
		'txtLoginName
		'
		Me.txtLoginName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLoginName.Location = New System.Drawing.Point(162, 78)
		Me.txtLoginName.Name = "txtLoginName"
		Me.txtLoginName.Size = New System.Drawing.Size(177, 20)
		Me.txtLoginName.TabIndex = 57
		'
		'txtURL
		'
		Me.txtURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtURL.Location = New System.Drawing.Point(162, 52)
		Me.txtURL.MaxLength = 150
		Me.txtURL.Name = "txtURL"
		Me.txtURL.Size = New System.Drawing.Size(471, 20)
		Me.txtURL.TabIndex = 56
		Me.txtURL.Text = "http://xml.telemessage.com/partners/xmlMessage.jsp"
		'
		'Label7_002
		'
		Me.Label7_002.BackColor = System.Drawing.SystemColors.Control
		Me.Label7_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7_002.Location = New System.Drawing.Point(384, 80)
		Me.Label7_002.Name = "Label7_002"
		Me.Label7_002.Size = New System.Drawing.Size(60, 15)
		Me.Label7_002.TabIndex = 62
		Me.Label7_002.Text = "Password"
		Me.Label7_002.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label7_001
		'
		Me.Label7_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label7_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7_001.Location = New System.Drawing.Point(90, 82)
		Me.Label7_001.Name = "Label7_001"
		Me.Label7_001.Size = New System.Drawing.Size(60, 15)
		Me.Label7_001.TabIndex = 61
		Me.Label7_001.Text = "User ID"
		Me.Label7_001.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label7_000
		'
		Me.Label7_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label7_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7_000.Location = New System.Drawing.Point(42, 54)
		Me.Label7_000.Name = "Label7_000"
		Me.Label7_000.Size = New System.Drawing.Size(111, 15)
		Me.Label7_000.TabIndex = 60
		Me.Label7_000.Text = "Web Service Address"
		Me.Label7_000.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label10
		'
		Me.Label10.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6appearanceFlat
		Me.Label10.BackColor = System.Drawing.SystemColors.Window
		Me.Label10.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vb6borderStyleFixedSingle
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label10.Location = New System.Drawing.Point(482, 20)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(149, 17)
		Me.Label10.TabIndex = 59
		Me.Label10.Text = "TeleMessage MULTI-ALERT"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'fraSMTP
		'
		Me.fraSMTP.BackColor = System.Drawing.SystemColors.Control
		Me.fraSMTP.Controls.Add(Me.fraServerAdvanced)
		Me.fraSMTP.Controls.Add(Me.fraServer)
		Me.fraSMTP.Controls.Add(Me.txtFromAddress)
		Me.fraSMTP.Controls.Add(Me.txtFromName)
		Me.fraSMTP.Controls.Add(Me.chkSMTPReqAuth)
		Me.fraSMTP.Controls.Add(Me.fraAuth)
		Me.fraSMTP.Controls.Add(Me.Label15)
		Me.fraSMTP.Controls.Add(Me.Label2_002)
		Me.fraSMTP.Controls.Add(Me.Label1_001)
		Me.fraSMTP.Controls.Add(Me.Label1_004)
		Me.fraSMTP.Controls.Add(Me.Label2_000)
		Me.fraSMTP.Controls.Add(Me.Label2_001)
		Me.fraSMTP.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraSMTP.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraSMTP.Location = New System.Drawing.Point(6, 168)
		Me.fraSMTP.Name = "fraSMTP"
		Me.fraSMTP.Size = New System.Drawing.Size(699, 239)
		Me.fraSMTP.TabIndex = 29
		Me.fraSMTP.TabStop = False
		Me.fraSMTP.Text = "SMTP Configuration"
		Me.fraSMTP.Visible = False
		'
		'fraServerAdvanced
		'
		Me.fraServerAdvanced.BackColor = System.Drawing.SystemColors.Control
		Me.fraServerAdvanced.Controls.Add(Me.cmbSmtpAuthMethod)
		Me.fraServerAdvanced.Controls.Add(Me.cmdAdvOK)
		Me.fraServerAdvanced.Controls.Add(Me.cmbSmtpTimeout)
		Me.fraServerAdvanced.Controls.Add(Me.cmbSmtpEncryption)
		Me.fraServerAdvanced.Controls.Add(Me.Label5_001)
		Me.fraServerAdvanced.Controls.Add(Me.Label5_000)
		Me.fraServerAdvanced.Controls.Add(Me.Label6)
		Me.fraServerAdvanced.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraServerAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraServerAdvanced.Location = New System.Drawing.Point(14, 130)
		Me.fraServerAdvanced.Name = "fraServerAdvanced"
		Me.fraServerAdvanced.Size = New System.Drawing.Size(407, 91)
		Me.fraServerAdvanced.TabIndex = 44
		Me.fraServerAdvanced.TabStop = False
		Me.fraServerAdvanced.Visible = False
		'
		'cmbSmtpAuthMethod
		'
		Me.cmbSmtpAuthMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbSmtpAuthMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbSmtpAuthMethod.ItemDataValues = "Autodetect\r10\rPLAIN\r60\rLOGIN\r120\rCRAM-MD5\r300"
		Me.cmbSmtpAuthMethod.Location = New System.Drawing.Point(194, 64)
		Me.cmbSmtpAuthMethod.Name = "cmbSmtpAuthMethod"
		Me.cmbSmtpAuthMethod.Size = New System.Drawing.Size(119, 21)
		Me.cmbSmtpAuthMethod.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbSmtpAuthMethod.TabIndex = 95
		'
		'cmdAdvOK
		'
		Me.cmdAdvOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdvOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAdvOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdvOK.Location = New System.Drawing.Point(346, 32)
		Me.cmdAdvOK.Name = "cmdAdvOK"
		Me.cmdAdvOK.Size = New System.Drawing.Size(39, 27)
		Me.cmdAdvOK.TabIndex = 47
		Me.cmdAdvOK.Text = "OK"
		Me.cmdAdvOK.UseVisualStyleBackColor = False
		'
		'cmbSmtpTimeout
		'
		Me.cmbSmtpTimeout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbSmtpTimeout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbSmtpTimeout.ItemDataValues = "30\ seconds\r30\r1\ minute\r60\r2\ minutes\r120\r5\ minutes\r300\r10\ minutes\r600"
		Me.cmbSmtpTimeout.Location = New System.Drawing.Point(194, 12)
		Me.cmbSmtpTimeout.Name = "cmbSmtpTimeout"
		Me.cmbSmtpTimeout.Size = New System.Drawing.Size(119, 21)
		Me.cmbSmtpTimeout.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbSmtpTimeout.TabIndex = 46
		'
		'cmbSmtpEncryption
		'
		Me.cmbSmtpEncryption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbSmtpEncryption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbSmtpEncryption.ItemDataValues = "None\r0\rSSL\r0\rTLS\r0"
		Me.cmbSmtpEncryption.Location = New System.Drawing.Point(194, 38)
		Me.cmbSmtpEncryption.Name = "cmbSmtpEncryption"
		Me.cmbSmtpEncryption.Size = New System.Drawing.Size(81, 21)
		Me.cmbSmtpEncryption.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbSmtpEncryption.TabIndex = 45
		'
		'Label5_001
		'
		Me.Label5_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label5_001.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label5_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5_001.Location = New System.Drawing.Point(34, 68)
		Me.Label5_001.Name = "Label5_001"
		Me.Label5_001.Size = New System.Drawing.Size(151, 17)
		Me.Label5_001.TabIndex = 96
		Me.Label5_001.Text = "SMTP Authorization Method:"
		Me.Label5_001.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label5_000
		'
		Me.Label5_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label5_000.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label5_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5_000.Location = New System.Drawing.Point(104, 16)
		Me.Label5_000.Name = "Label5_000"
		Me.Label5_000.Size = New System.Drawing.Size(81, 17)
		Me.Label5_000.TabIndex = 49
		Me.Label5_000.Text = "Server Timeout:"
		Me.Label5_000.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(12, 42)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(175, 15)
		Me.Label6.TabIndex = 48
		Me.Label6.Text = "Use encrypted connection of type:"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'fraServer
		'
		Me.fraServer.BackColor = System.Drawing.SystemColors.Control
		Me.fraServer.Controls.Add(Me.cmdAdv)
		Me.fraServer.Controls.Add(Me.txtSmtpPort)
		Me.fraServer.Controls.Add(Me.txtSmtpHost)
		Me.fraServer.Controls.Add(Me.Label1_005)
		Me.fraServer.Controls.Add(Me.Label1_000)
		Me.fraServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraServer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraServer.Location = New System.Drawing.Point(16, 132)
		Me.fraServer.Name = "fraServer"
		Me.fraServer.Size = New System.Drawing.Size(361, 73)
		Me.fraServer.TabIndex = 38
		Me.fraServer.TabStop = False
		'
		'cmdAdv
		'
		Me.cmdAdv.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAdv.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdv.Location = New System.Drawing.Point(274, 46)
		Me.cmdAdv.Name = "cmdAdv"
		Me.cmdAdv.Size = New System.Drawing.Size(71, 22)
		Me.cmdAdv.TabIndex = 41
		Me.cmdAdv.Text = "Advanced"
		Me.cmdAdv.UseVisualStyleBackColor = False
		'
		'txtSmtpPort
		'
		Me.txtSmtpPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSmtpPort.Location = New System.Drawing.Point(180, 44)
		Me.txtSmtpPort.MaxLength = 5
		Me.txtSmtpPort.Name = "txtSmtpPort"
		Me.txtSmtpPort.Size = New System.Drawing.Size(45, 20)
		Me.txtSmtpPort.TabIndex = 40
		'
		'txtSmtpHost
		'
		Me.txtSmtpHost.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSmtpHost.Location = New System.Drawing.Point(180, 12)
		Me.txtSmtpHost.Name = "txtSmtpHost"
		Me.txtSmtpHost.Size = New System.Drawing.Size(165, 20)
		Me.txtSmtpHost.TabIndex = 39
		'
		'Label1_005
		'
		Me.Label1_005.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_005.Location = New System.Drawing.Point(62, 46)
		Me.Label1_005.Name = "Label1_005"
		Me.Label1_005.Size = New System.Drawing.Size(97, 13)
		Me.Label1_005.TabIndex = 43
		Me.Label1_005.Text = "Port"
		Me.Label1_005.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label1_000
		'
		Me.Label1_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_000.Location = New System.Drawing.Point(10, 14)
		Me.Label1_000.Name = "Label1_000"
		Me.Label1_000.Size = New System.Drawing.Size(149, 13)
		Me.Label1_000.TabIndex = 42
		Me.Label1_000.Text = "Outgoing Mail Server (SMTP)"
		Me.Label1_000.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'txtFromAddress
		'
		Me.txtFromAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromAddress.Location = New System.Drawing.Point(138, 68)
		Me.txtFromAddress.Name = "txtFromAddress"
		Me.txtFromAddress.Size = New System.Drawing.Size(165, 20)
		Me.txtFromAddress.TabIndex = 37
		'
		'txtFromName
		'
		Me.txtFromName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromName.Location = New System.Drawing.Point(138, 44)
		Me.txtFromName.Name = "txtFromName"
		Me.txtFromName.Size = New System.Drawing.Size(165, 20)
		Me.txtFromName.TabIndex = 36
		Me.txtFromName.Text = "LockView Alert Notifier"
		'
		'chkSMTPReqAuth
		'
		Me.chkSMTPReqAuth.BackColor = System.Drawing.SystemColors.Control
		Me.chkSMTPReqAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSMTPReqAuth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSMTPReqAuth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSMTPReqAuth.Location = New System.Drawing.Point(438, 42)
		Me.chkSMTPReqAuth.Name = "chkSMTPReqAuth"
		Me.chkSMTPReqAuth.Size = New System.Drawing.Size(213, 17)
		Me.chkSMTPReqAuth.TabIndex = 35
		Me.chkSMTPReqAuth.Text = "My SMTP Server requires authentication"
		Me.chkSMTPReqAuth.UseVisualStyleBackColor = False
		'
		'fraAuth
		'
		Me.fraAuth.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6appearance3D
		Me.fraAuth.BackColor = System.Drawing.SystemColors.Control
		Me.fraAuth.Controls.Add(Me.txtSmtpPassword)
		Me.fraAuth.Controls.Add(Me.txtSmtpUserName)
		Me.fraAuth.Controls.Add(Me.Label1_003)
		Me.fraAuth.Controls.Add(Me.Label1_002)
		Me.fraAuth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAuth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAuth.Location = New System.Drawing.Point(448, 62)
		Me.fraAuth.Name = "fraAuth"
		Me.fraAuth.Size = New System.Drawing.Size(241, 51)
		Me.fraAuth.TabIndex = 30
		Me.fraAuth.Visible = False
		'
		'txtSmtpPassword
		'
		Me.txtSmtpPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSmtpPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtSmtpPassword.Location = New System.Drawing.Point(68, 24)
		Me.txtSmtpPassword.Name = "txtSmtpPassword"
		Me.txtSmtpPassword.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtSmtpPassword.Size = New System.Drawing.Size(165, 20)
		Me.txtSmtpPassword.TabIndex = 32
		'
		'txtSmtpUserName
		'
		Me.txtSmtpUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSmtpUserName.Location = New System.Drawing.Point(68, 0)
		Me.txtSmtpUserName.Name = "txtSmtpUserName"
		Me.txtSmtpUserName.Size = New System.Drawing.Size(165, 20)
		Me.txtSmtpUserName.TabIndex = 31
		'
		'Label1_003
		'
		Me.Label1_003.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_003.Location = New System.Drawing.Point(2, 26)
		Me.Label1_003.Name = "Label1_003"
		Me.Label1_003.Size = New System.Drawing.Size(63, 13)
		Me.Label1_003.TabIndex = 34
		Me.Label1_003.Text = "Password"
		Me.Label1_003.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label1_002
		'
		Me.Label1_002.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_002.Location = New System.Drawing.Point(2, 2)
		Me.Label1_002.Name = "Label1_002"
		Me.Label1_002.Size = New System.Drawing.Size(63, 13)
		Me.Label1_002.TabIndex = 33
		Me.Label1_002.Text = "User Name"
		Me.Label1_002.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(310, 48)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(57, 13)
		Me.Label15.TabIndex = 94
		Me.Label15.Text = "(optional)"
		'
		'Label2_002
		'
		Me.Label2_002.BackColor = System.Drawing.SystemColors.Control
		Me.Label2_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2_002.Location = New System.Drawing.Point(28, 112)
		Me.Label2_002.Name = "Label2_002"
		Me.Label2_002.Size = New System.Drawing.Size(253, 19)
		Me.Label2_002.TabIndex = 54
		Me.Label2_002.Text = "Server Information"
		'
		'Label1_001
		'
		Me.Label1_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_001.Location = New System.Drawing.Point(10, 70)
		Me.Label1_001.Name = "Label1_001"
		Me.Label1_001.Size = New System.Drawing.Size(117, 13)
		Me.Label1_001.TabIndex = 53
		Me.Label1_001.Text = "Sender Email Address"
		Me.Label1_001.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label1_004
		'
		Me.Label1_004.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_004.Location = New System.Drawing.Point(18, 46)
		Me.Label1_004.Name = "Label1_004"
		Me.Label1_004.Size = New System.Drawing.Size(107, 13)
		Me.Label1_004.TabIndex = 52
		Me.Label1_004.Text = "Sender Name"
		Me.Label1_004.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label2_000
		'
		Me.Label2_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label2_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2_000.Location = New System.Drawing.Point(30, 24)
		Me.Label2_000.Name = "Label2_000"
		Me.Label2_000.Size = New System.Drawing.Size(253, 15)
		Me.Label2_000.TabIndex = 51
		Me.Label2_000.Text = "User Account Information"
		'
		'Label2_001
		'
		Me.Label2_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label2_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2_001.Location = New System.Drawing.Point(402, 22)
		Me.Label2_001.Name = "Label2_001"
		Me.Label2_001.Size = New System.Drawing.Size(253, 19)
		Me.Label2_001.TabIndex = 50
		Me.Label2_001.Text = "SMTP Login Information"
		'
		'SSTab1_TabPage3
		'
		Me.SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage3.Controls.Add(Me.Label16_000)
		Me.SSTab1_TabPage3.Controls.Add(Me.Label16_001)
		Me.SSTab1_TabPage3.Controls.Add(Me.cmdSelectAll)
		Me.SSTab1_TabPage3.Controls.Add(Me.txtReportTitle)
		Me.SSTab1_TabPage3.Controls.Add(Me.cmbReportTitle)
		Me.SSTab1_TabPage3.Controls.Add(Me.cmdDest)
		Me.SSTab1_TabPage3.Controls.Add(Me.fraReportDetails)
		Me.SSTab1_TabPage3.Controls.Add(Me.fraLists)
		Me.SSTab1_TabPage3.Controls.Add(Me.fraReportButtons)
		Me.SSTab1_TabPage3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage3.Location = New System.Drawing.Point(4, 26)
		Me.SSTab1_TabPage3.Name = "SSTab1_TabPage3"
		Me.SSTab1_TabPage3.Size = New System.Drawing.Size(854, 453)
		Me.SSTab1_TabPage3.TabIndex = 3
		Me.SSTab1_TabPage3.Text = "eReport Editor"
		'
		'Label16_000
		'
		Me.Label16_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label16_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label16_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label16_000.Location = New System.Drawing.Point(86, 64)
		Me.Label16_000.Name = "Label16_000"
		Me.Label16_000.Size = New System.Drawing.Size(135, 19)
		Me.Label16_000.TabIndex = 105
		Me.Label16_000.Text = "eReport Title"
		'
		'Label16_001
		'
		Me.Label16_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label16_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label16_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label16_001.Location = New System.Drawing.Point(443, 64)
		Me.Label16_001.Name = "Label16_001"
		Me.Label16_001.Size = New System.Drawing.Size(135, 19)
		Me.Label16_001.TabIndex = 131
		Me.Label16_001.Text = "eReport Definition"
		'
		'cmdSelectAll
		'
		Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelectAll.Location = New System.Drawing.Point(108, 436)
		Me.cmdSelectAll.Name = "cmdSelectAll"
		Me.cmdSelectAll.Size = New System.Drawing.Size(149, 29)
		Me.cmdSelectAll.TabIndex = 101
		Me.cmdSelectAll.Text = "Select/Deselect All Locks"
		Me.cmdSelectAll.UseVisualStyleBackColor = False
		Me.cmdSelectAll.Visible = False
		'
		'txtReportTitle
		'
		Me.txtReportTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtReportTitle.Location = New System.Drawing.Point(34, 84)
		Me.txtReportTitle.Name = "txtReportTitle"
		Me.txtReportTitle.Size = New System.Drawing.Size(239, 20)
		Me.txtReportTitle.TabIndex = 102
		Me.txtReportTitle.Visible = False
		'
		'cmbReportTitle
		'
		Me.cmbReportTitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbReportTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbReportTitle.Location = New System.Drawing.Point(34, 84)
		Me.cmbReportTitle.Name = "cmbReportTitle"
		Me.cmbReportTitle.Size = New System.Drawing.Size(259, 21)
		Me.cmbReportTitle.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbReportTitle.TabIndex = 103
		'
		'cmdDest
		'
		Me.cmdDest.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDest.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDest.Location = New System.Drawing.Point(406, 18)
		Me.cmdDest.Name = "cmdDest"
		Me.cmdDest.Size = New System.Drawing.Size(231, 29)
		Me.cmdDest.TabIndex = 104
		Me.cmdDest.Text = "Open eReport Destination Editor"
		Me.cmdDest.UseVisualStyleBackColor = False
		'
		'fraReportDetails
		'
		Me.fraReportDetails.BackColor = System.Drawing.SystemColors.Control
		Me.fraReportDetails.Controls.Add(Me.chkSendAsOne)
		Me.fraReportDetails.Controls.Add(Me.fraNarcExpired)
		Me.fraReportDetails.Controls.Add(Me.fraNarcUnusualUse)
		Me.fraReportDetails.Controls.Add(Me.fraNarcAbsent)
		Me.fraReportDetails.Controls.Add(Me.fraChkAudit)
		Me.fraReportDetails.Controls.Add(Me.fraChkTemp)
		Me.fraReportDetails.Controls.Add(Me.optFreq_000)
		Me.fraReportDetails.Controls.Add(Me.optFreq_001)
		Me.fraReportDetails.Controls.Add(Me.optFreq_002)
		Me.fraReportDetails.Controls.Add(Me.cmbDOW)
		Me.fraReportDetails.Controls.Add(Me.cmbDOM)
		Me.fraReportDetails.Controls.Add(Me.cmbTOD)
		Me.fraReportDetails.Controls.Add(Me.chkIncludeAll)
		Me.fraReportDetails.Controls.Add(Me.Label21)
		Me.fraReportDetails.Controls.Add(Me.Label23)
		Me.fraReportDetails.Controls.Add(Me.lblDOW)
		Me.fraReportDetails.Controls.Add(Me.lblDOM)
		Me.fraReportDetails.Controls.Add(Me.Label26)
		Me.fraReportDetails.Controls.Add(Me.fraReportDetails_ShapeContainer)
		Me.fraReportDetails.Enabled = False
		Me.fraReportDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraReportDetails.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraReportDetails.Location = New System.Drawing.Point(409, 80)
		Me.fraReportDetails.Name = "fraReportDetails"
		Me.fraReportDetails.Size = New System.Drawing.Size(430, 363)
		Me.fraReportDetails.TabIndex = 106
		Me.fraReportDetails.TabStop = False
		'
		'chkSendAsOne
		'
		Me.chkSendAsOne.AutoSize = True
		Me.chkSendAsOne.Location = New System.Drawing.Point(16, 340)
		Me.chkSendAsOne.Name = "chkSendAsOne"
		Me.chkSendAsOne.Size = New System.Drawing.Size(152, 17)
		Me.chkSendAsOne.TabIndex = 127
		Me.chkSendAsOne.Text = "Combine eReport into one."
		Me.chkSendAsOne.UseVisualStyleBackColor = True
		Me.chkSendAsOne.Visible = False
		'
		'fraNarcExpired
		'
		Me.fraNarcExpired.BackColor = System.Drawing.SystemColors.Control
		Me.fraNarcExpired.Controls.Add(Me.spinDaysNotice)
		Me.fraNarcExpired.Controls.Add(Me.lblDaysNotice)
		Me.fraNarcExpired.Controls.Add(Me.chkTypeFormat_008)
		Me.fraNarcExpired.Controls.Add(Me.chkTypeFormat_009)
		Me.fraNarcExpired.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraNarcExpired.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraNarcExpired.Location = New System.Drawing.Point(16, 225)
		Me.fraNarcExpired.Name = "fraNarcExpired"
		Me.fraNarcExpired.Size = New System.Drawing.Size(210, 66)
		Me.fraNarcExpired.TabIndex = 126
		Me.fraNarcExpired.TabStop = False
		Me.fraNarcExpired.Text = "Narcs - Expired"
		Me.fraNarcExpired.Visible = False
		'
		'spinDaysNotice
		'
		Me.spinDaysNotice.EditValue = New Decimal(New Integer() {5, 0, 0, 0})
		Me.spinDaysNotice.Location = New System.Drawing.Point(51, 40)
		Me.spinDaysNotice.Name = "spinDaysNotice"
		Me.spinDaysNotice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.spinDaysNotice.Properties.IsFloatValue = False
		Me.spinDaysNotice.Properties.Mask.EditMask = "D2"
		Me.spinDaysNotice.Properties.Mask.UseMaskAsDisplayFormat = True
		Me.spinDaysNotice.Properties.MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
		Me.spinDaysNotice.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
		Me.spinDaysNotice.Size = New System.Drawing.Size(36, 20)
		Me.spinDaysNotice.TabIndex = 130
		'
		'lblDaysNotice
		'
		Me.lblDaysNotice.Location = New System.Drawing.Point(90, 43)
		Me.lblDaysNotice.Name = "lblDaysNotice"
		Me.lblDaysNotice.Size = New System.Drawing.Size(70, 13)
		Me.lblDaysNotice.TabIndex = 129
		Me.lblDaysNotice.Text = "Days of Notice"
		'
		'chkTypeFormat_008
		'
		Me.chkTypeFormat_008.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_008.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_008.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_008.Location = New System.Drawing.Point(18, 20)
		Me.chkTypeFormat_008.Name = "chkTypeFormat_008"
		Me.chkTypeFormat_008.Size = New System.Drawing.Size(75, 17)
		Me.chkTypeFormat_008.TabIndex = 121
		Me.chkTypeFormat_008.Text = "Text (.rtf)"
		Me.chkTypeFormat_008.UseVisualStyleBackColor = False
		'
		'chkTypeFormat_009
		'
		Me.chkTypeFormat_009.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_009.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_009.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_009.Location = New System.Drawing.Point(99, 20)
		Me.chkTypeFormat_009.Name = "chkTypeFormat_009"
		Me.chkTypeFormat_009.Size = New System.Drawing.Size(93, 17)
		Me.chkTypeFormat_009.TabIndex = 120
		Me.chkTypeFormat_009.Text = "Excel (.csv)"
		Me.chkTypeFormat_009.UseVisualStyleBackColor = False
		'
		'fraNarcUnusualUse
		'
		Me.fraNarcUnusualUse.BackColor = System.Drawing.SystemColors.Control
		Me.fraNarcUnusualUse.Controls.Add(Me.chkTypeFormat_006)
		Me.fraNarcUnusualUse.Controls.Add(Me.chkTypeFormat_007)
		Me.fraNarcUnusualUse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraNarcUnusualUse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraNarcUnusualUse.Location = New System.Drawing.Point(16, 177)
		Me.fraNarcUnusualUse.Name = "fraNarcUnusualUse"
		Me.fraNarcUnusualUse.Size = New System.Drawing.Size(210, 40)
		Me.fraNarcUnusualUse.TabIndex = 125
		Me.fraNarcUnusualUse.TabStop = False
		Me.fraNarcUnusualUse.Text = "Narcs - Unusual Use"
		Me.fraNarcUnusualUse.Visible = False
		'
		'chkTypeFormat_006
		'
		Me.chkTypeFormat_006.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_006.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_006.Location = New System.Drawing.Point(18, 20)
		Me.chkTypeFormat_006.Name = "chkTypeFormat_006"
		Me.chkTypeFormat_006.Size = New System.Drawing.Size(75, 17)
		Me.chkTypeFormat_006.TabIndex = 121
		Me.chkTypeFormat_006.Text = "Text (.rtf)"
		Me.chkTypeFormat_006.UseVisualStyleBackColor = False
		'
		'chkTypeFormat_007
		'
		Me.chkTypeFormat_007.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_007.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_007.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_007.Location = New System.Drawing.Point(99, 20)
		Me.chkTypeFormat_007.Name = "chkTypeFormat_007"
		Me.chkTypeFormat_007.Size = New System.Drawing.Size(93, 17)
		Me.chkTypeFormat_007.TabIndex = 120
		Me.chkTypeFormat_007.Text = "Excel (.csv)"
		Me.chkTypeFormat_007.UseVisualStyleBackColor = False
		'
		'fraNarcAbsent
		'
		Me.fraNarcAbsent.BackColor = System.Drawing.SystemColors.Control
		Me.fraNarcAbsent.Controls.Add(Me.chkTypeFormat_004)
		Me.fraNarcAbsent.Controls.Add(Me.chkTypeFormat_005)
		Me.fraNarcAbsent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraNarcAbsent.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraNarcAbsent.Location = New System.Drawing.Point(16, 124)
		Me.fraNarcAbsent.Name = "fraNarcAbsent"
		Me.fraNarcAbsent.Size = New System.Drawing.Size(210, 40)
		Me.fraNarcAbsent.TabIndex = 124
		Me.fraNarcAbsent.TabStop = False
		Me.fraNarcAbsent.Text = "Narcs - Unaccounted For"
		Me.fraNarcAbsent.Visible = False
		'
		'chkTypeFormat_004
		'
		Me.chkTypeFormat_004.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_004.Location = New System.Drawing.Point(18, 20)
		Me.chkTypeFormat_004.Name = "chkTypeFormat_004"
		Me.chkTypeFormat_004.Size = New System.Drawing.Size(75, 17)
		Me.chkTypeFormat_004.TabIndex = 121
		Me.chkTypeFormat_004.Text = "Text (.rtf)"
		Me.chkTypeFormat_004.UseVisualStyleBackColor = False
		'
		'chkTypeFormat_005
		'
		Me.chkTypeFormat_005.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_005.Location = New System.Drawing.Point(99, 20)
		Me.chkTypeFormat_005.Name = "chkTypeFormat_005"
		Me.chkTypeFormat_005.Size = New System.Drawing.Size(93, 17)
		Me.chkTypeFormat_005.TabIndex = 120
		Me.chkTypeFormat_005.Text = "Excel (.csv)"
		Me.chkTypeFormat_005.UseVisualStyleBackColor = False
		'
		'fraChkAudit
		'
		Me.fraChkAudit.BackColor = System.Drawing.SystemColors.Control
		Me.fraChkAudit.Controls.Add(Me.chktypeFormat_000)
		Me.fraChkAudit.Controls.Add(Me.chkTypeFormat_001)
		Me.fraChkAudit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraChkAudit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraChkAudit.Location = New System.Drawing.Point(16, 32)
		Me.fraChkAudit.Name = "fraChkAudit"
		Me.fraChkAudit.Size = New System.Drawing.Size(210, 40)
		Me.fraChkAudit.TabIndex = 122
		Me.fraChkAudit.TabStop = False
		Me.fraChkAudit.Text = "Audit Trail Report"
		'
		'chktypeFormat_000
		'
		Me.chktypeFormat_000.BackColor = System.Drawing.SystemColors.Control
		Me.chktypeFormat_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chktypeFormat_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chktypeFormat_000.Location = New System.Drawing.Point(16, 20)
		Me.chktypeFormat_000.Name = "chktypeFormat_000"
		Me.chktypeFormat_000.Size = New System.Drawing.Size(77, 17)
		Me.chktypeFormat_000.TabIndex = 124
		Me.chktypeFormat_000.Text = "Text (.rtf)"
		Me.chktypeFormat_000.UseVisualStyleBackColor = False
		'
		'chkTypeFormat_001
		'
		Me.chkTypeFormat_001.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_001.Location = New System.Drawing.Point(99, 20)
		Me.chkTypeFormat_001.Name = "chkTypeFormat_001"
		Me.chkTypeFormat_001.Size = New System.Drawing.Size(93, 17)
		Me.chkTypeFormat_001.TabIndex = 123
		Me.chkTypeFormat_001.Text = "Excel (.csv)"
		Me.chkTypeFormat_001.UseVisualStyleBackColor = False
		'
		'fraChkTemp
		'
		Me.fraChkTemp.BackColor = System.Drawing.SystemColors.Control
		Me.fraChkTemp.Controls.Add(Me.chkTypeFormat_002)
		Me.fraChkTemp.Controls.Add(Me.chkTypeFormat_003)
		Me.fraChkTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraChkTemp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraChkTemp.Location = New System.Drawing.Point(16, 78)
		Me.fraChkTemp.Name = "fraChkTemp"
		Me.fraChkTemp.Size = New System.Drawing.Size(210, 40)
		Me.fraChkTemp.TabIndex = 119
		Me.fraChkTemp.TabStop = False
		Me.fraChkTemp.Text = "Temperature Report"
		'
		'chkTypeFormat_002
		'
		Me.chkTypeFormat_002.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_002.Location = New System.Drawing.Point(18, 20)
		Me.chkTypeFormat_002.Name = "chkTypeFormat_002"
		Me.chkTypeFormat_002.Size = New System.Drawing.Size(75, 17)
		Me.chkTypeFormat_002.TabIndex = 121
		Me.chkTypeFormat_002.Text = "Text (.rtf)"
		Me.chkTypeFormat_002.UseVisualStyleBackColor = False
		'
		'chkTypeFormat_003
		'
		Me.chkTypeFormat_003.BackColor = System.Drawing.SystemColors.Control
		Me.chkTypeFormat_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTypeFormat_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTypeFormat_003.Location = New System.Drawing.Point(99, 20)
		Me.chkTypeFormat_003.Name = "chkTypeFormat_003"
		Me.chkTypeFormat_003.Size = New System.Drawing.Size(93, 17)
		Me.chkTypeFormat_003.TabIndex = 120
		Me.chkTypeFormat_003.Text = "Excel (.csv)"
		Me.chkTypeFormat_003.UseVisualStyleBackColor = False
		'
		'optFreq_000
		'
		Me.optFreq_000.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.optFreq_000.BackColor = System.Drawing.SystemColors.Control
		Me.optFreq_000.Checked = True
		Me.optFreq_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optFreq_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optFreq_000.Location = New System.Drawing.Point(280, 37)
		Me.optFreq_000.Name = "optFreq_000"
		Me.optFreq_000.Size = New System.Drawing.Size(107, 19)
		Me.optFreq_000.TabIndex = 113
		Me.optFreq_000.TabStop = True
		Me.optFreq_000.Text = "Daily"
		Me.ToolTip1.SetToolTip(Me.optFreq_000, "Send last 24 hours of logs daily")
		Me.optFreq_000.UseVisualStyleBackColor = False
		'
		'optFreq_001
		'
		Me.optFreq_001.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.optFreq_001.BackColor = System.Drawing.SystemColors.Control
		Me.optFreq_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optFreq_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optFreq_001.Location = New System.Drawing.Point(280, 61)
		Me.optFreq_001.Name = "optFreq_001"
		Me.optFreq_001.Size = New System.Drawing.Size(107, 19)
		Me.optFreq_001.TabIndex = 112
		Me.optFreq_001.TabStop = True
		Me.optFreq_001.Text = "Weekly"
		Me.ToolTip1.SetToolTip(Me.optFreq_001, "Send last 7 days of logs weekly")
		Me.optFreq_001.UseVisualStyleBackColor = False
		'
		'optFreq_002
		'
		Me.optFreq_002.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.optFreq_002.BackColor = System.Drawing.SystemColors.Control
		Me.optFreq_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optFreq_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optFreq_002.Location = New System.Drawing.Point(282, 153)
		Me.optFreq_002.Name = "optFreq_002"
		Me.optFreq_002.Size = New System.Drawing.Size(107, 19)
		Me.optFreq_002.TabIndex = 111
		Me.optFreq_002.TabStop = True
		Me.optFreq_002.Text = "Monthly"
		Me.ToolTip1.SetToolTip(Me.optFreq_002, "Send last 31 days of logs monthly")
		Me.optFreq_002.UseVisualStyleBackColor = False
		'
		'cmbDOW
		'
		Me.cmbDOW.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmbDOW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDOW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbDOW.Location = New System.Drawing.Point(298, 103)
		Me.cmbDOW.Name = "cmbDOW"
		Me.cmbDOW.Size = New System.Drawing.Size(115, 21)
		Me.cmbDOW.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbDOW.TabIndex = 110
		Me.cmbDOW.Visible = False
		'
		'cmbDOM
		'
		Me.cmbDOM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmbDOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDOM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbDOM.Location = New System.Drawing.Point(298, 195)
		Me.cmbDOM.Name = "cmbDOM"
		Me.cmbDOM.Size = New System.Drawing.Size(115, 21)
		Me.cmbDOM.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbDOM.TabIndex = 109
		Me.cmbDOM.Visible = False
		'
		'cmbTOD
		'
		Me.cmbTOD.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.cmbTOD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbTOD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbTOD.Location = New System.Drawing.Point(174, 310)
		Me.cmbTOD.Name = "cmbTOD"
		Me.cmbTOD.Size = New System.Drawing.Size(115, 21)
		Me.cmbTOD.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
		Me.cmbTOD.TabIndex = 108
		'
		'chkIncludeAll
		'
		Me.chkIncludeAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkIncludeAll.BackColor = System.Drawing.SystemColors.Control
		Me.chkIncludeAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIncludeAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIncludeAll.Location = New System.Drawing.Point(284, 237)
		Me.chkIncludeAll.Name = "chkIncludeAll"
		Me.chkIncludeAll.Size = New System.Drawing.Size(140, 17)
		Me.chkIncludeAll.TabIndex = 107
		Me.chkIncludeAll.Text = "Do Not Time-Limit Logs"
		Me.chkIncludeAll.UseVisualStyleBackColor = False
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.SystemColors.Control
		Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label21.Location = New System.Drawing.Point(28, 12)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(101, 17)
		Me.Label21.TabIndex = 118
		Me.Label21.Text = "Type"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label23
		'
		Me.Label23.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label23.BackColor = System.Drawing.SystemColors.Control
		Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label23.Location = New System.Drawing.Point(273, 11)
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(68, 17)
		Me.Label23.TabIndex = 117
		Me.Label23.Text = "Frequency"
		Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblDOW
		'
		Me.lblDOW.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblDOW.BackColor = System.Drawing.SystemColors.Control
		Me.lblDOW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDOW.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDOW.Location = New System.Drawing.Point(300, 85)
		Me.lblDOW.Name = "lblDOW"
		Me.lblDOW.Size = New System.Drawing.Size(101, 15)
		Me.lblDOW.TabIndex = 116
		Me.lblDOW.Text = "Day of Week:"
		Me.lblDOW.Visible = False
		'
		'lblDOM
		'
		Me.lblDOM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblDOM.BackColor = System.Drawing.SystemColors.Control
		Me.lblDOM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDOM.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDOM.Location = New System.Drawing.Point(300, 177)
		Me.lblDOM.Name = "lblDOM"
		Me.lblDOM.Size = New System.Drawing.Size(83, 15)
		Me.lblDOM.TabIndex = 115
		Me.lblDOM.Text = "Date:"
		Me.lblDOM.Visible = False
		'
		'Label26
		'
		Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.Label26.BackColor = System.Drawing.SystemColors.Control
		Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label26.Location = New System.Drawing.Point(13, 313)
		Me.Label26.Name = "Label26"
		Me.Label26.Size = New System.Drawing.Size(167, 15)
		Me.Label26.TabIndex = 114
		Me.Label26.Text = "Time of day to generate eReport"
		'
		'fraReportDetails_ShapeContainer
		'
		Me.fraReportDetails_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraReportDetails_ShapeContainer.Location = New System.Drawing.Point(3, 16)
		Me.fraReportDetails_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
		Me.fraReportDetails_ShapeContainer.Name = "fraReportDetails_ShapeContainer"
		Me.fraReportDetails_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line2, Me.Line3})
		Me.fraReportDetails_ShapeContainer.Size = New System.Drawing.Size(424, 344)
		Me.fraReportDetails_ShapeContainer.TabIndex = 123
		Me.fraReportDetails_ShapeContainer.TabStop = False
		'
		'Line2
		'
		Me.Line2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
		Me.Line2.Name = "Line2"
		Me.Line2.X1_ = 252
		Me.Line2.X2_ = 252
		Me.Line2.Y1_ = 0
		Me.Line2.Y2_ = 274
		'
		'Line3
		'
		Me.Line3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Line3.Name = "Line3"
		Me.Line3.X1_ = 8
		Me.Line3.X2_ = 415
		Me.Line3.Y1_ = 284
		Me.Line3.Y2_ = 284
		'
		'fraLists
		'
		Me.fraLists.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb6appearance3D
		Me.fraLists.BackColor = System.Drawing.SystemColors.Control
		Me.fraLists.Controls.Add(Me.lstLocks)
		Me.fraLists.Controls.Add(Me.lstDestinations)
		Me.fraLists.Controls.Add(Me.Label18)
		Me.fraLists.Controls.Add(Me.Label17)
		Me.fraLists.Enabled = False
		Me.fraLists.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraLists.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraLists.Location = New System.Drawing.Point(10, 114)
		Me.fraLists.Name = "fraLists"
		Me.fraLists.Size = New System.Drawing.Size(376, 337)
		Me.fraLists.TabIndex = 126
		'
		'lstLocks
		'
		Me.lstLocks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstLocks.Location = New System.Drawing.Point(12, 42)
		Me.lstLocks.Name = "lstLocks"
		Me.lstLocks.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstLocks.Size = New System.Drawing.Size(164, 290)
		Me.lstLocks.TabIndex = 128
		'
		'lstDestinations
		'
		Me.lstDestinations.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstDestinations.Location = New System.Drawing.Point(200, 42)
		Me.lstDestinations.Name = "lstDestinations"
		Me.lstDestinations.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstDestinations.Size = New System.Drawing.Size(164, 290)
		Me.lstDestinations.TabIndex = 127
		'
		'Label18
		'
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label18.Location = New System.Drawing.Point(14, 20)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(135, 19)
		Me.Label18.TabIndex = 130
		Me.Label18.Text = "eReport these Lock(s):"
		'
		'Label17
		'
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label17.Location = New System.Drawing.Point(200, 20)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(135, 19)
		Me.Label17.TabIndex = 129
		Me.Label17.Text = "to these Destination(s):"
		'
		'fraReportButtons
		'
		Me.fraReportButtons.BackColor = System.Drawing.SystemColors.Control
		Me.fraReportButtons.Controls.Add(Me.cmdDeleteReport)
		Me.fraReportButtons.Controls.Add(Me.cmdEditReport)
		Me.fraReportButtons.Controls.Add(Me.cmdAddReport)
		Me.fraReportButtons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraReportButtons.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraReportButtons.Location = New System.Drawing.Point(24, 8)
		Me.fraReportButtons.Name = "fraReportButtons"
		Me.fraReportButtons.Size = New System.Drawing.Size(319, 47)
		Me.fraReportButtons.TabIndex = 132
		Me.fraReportButtons.TabStop = False
		'
		'cmdDeleteReport
		'
		Me.cmdDeleteReport.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDeleteReport.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdDeleteReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDeleteReport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDeleteReport.Location = New System.Drawing.Point(224, 12)
		Me.cmdDeleteReport.Name = "cmdDeleteReport"
		Me.cmdDeleteReport.Size = New System.Drawing.Size(85, 27)
		Me.cmdDeleteReport.TabIndex = 135
		Me.cmdDeleteReport.Text = "Delete eReport "
		Me.cmdDeleteReport.UseVisualStyleBackColor = False
		'
		'cmdEditReport
		'
		Me.cmdEditReport.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEditReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEditReport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditReport.Location = New System.Drawing.Point(117, 12)
		Me.cmdEditReport.Name = "cmdEditReport"
		Me.cmdEditReport.Size = New System.Drawing.Size(85, 27)
		Me.cmdEditReport.TabIndex = 134
		Me.cmdEditReport.Text = "Edit eReport "
		Me.cmdEditReport.UseVisualStyleBackColor = False
		'
		'cmdAddReport
		'
		Me.cmdAddReport.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddReport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddReport.Location = New System.Drawing.Point(10, 12)
		Me.cmdAddReport.Name = "cmdAddReport"
		Me.cmdAddReport.Size = New System.Drawing.Size(85, 27)
		Me.cmdAddReport.TabIndex = 133
		Me.cmdAddReport.Text = "Add eReport "
		Me.cmdAddReport.UseVisualStyleBackColor = False
		'
		'cmdSquelch
		'
		Me.cmdSquelch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdSquelch.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSquelch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSquelch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSquelch.Location = New System.Drawing.Point(127, 502)
		Me.cmdSquelch.Name = "cmdSquelch"
		Me.cmdSquelch.Size = New System.Drawing.Size(115, 37)
		Me.cmdSquelch.TabIndex = 99
		Me.cmdSquelch.Text = "View/Squelch Alerts"
		Me.cmdSquelch.UseVisualStyleBackColor = False
		'
		'frmMsgServiceConfig
		'
		Me.AcceptButton = Me.cmdSave
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
		Me.ClientSize = New System.Drawing.Size(867, 546)
		Me.Controls.Add(Me.cmdDashboard)
		Me.Controls.Add(Me.cmdSquelch)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdExit)
		Me.Controls.Add(Me.cmdSave)
		Me.Controls.Add(Me.SSTab1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(0, 4)
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(883, 584)
		Me.Name = "frmMsgServiceConfig"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Notifier Setup"
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab1.ResumeLayout(False)
		Me.SSTab1_TabPage0.ResumeLayout(False)
		Me.fraRecipList.ResumeLayout(False)
		Me.fraRecipList.PerformLayout
		Me.SSTab1_TabPage1.ResumeLayout(False)
		Me.fraAlertRepeat.ResumeLayout(False)
		Me.fraAlertRepeat.PerformLayout
		Me.fraAlertRepeat3.ResumeLayout(False)
		Me.fraAlertRepeat3.PerformLayout
		Me.fraAlertRepeat2.ResumeLayout(False)
		Me.fraAlertRepeat2.PerformLayout
		Me.fraAux.ResumeLayout(False)
		Me.fraAux.PerformLayout
		Me.fraTemperature.ResumeLayout(False)
		Me.fraBattery.ResumeLayout(False)
		Me.fraOverdue.ResumeLayout(False)
		Me.fraOverdue.PerformLayout
		Me.SSTab1_TabPage2.ResumeLayout(False)
		Me.fraSendEmail.ResumeLayout(False)
		Me.fraMsgConfig.ResumeLayout(False)
		Me.fraMsgConfig.PerformLayout
		Me.fraSMTP.ResumeLayout(False)
		Me.fraSMTP.PerformLayout
		Me.fraServerAdvanced.ResumeLayout(False)
		Me.fraServer.ResumeLayout(False)
		Me.fraServer.PerformLayout
		Me.fraAuth.ResumeLayout(False)
		Me.fraAuth.PerformLayout
		Me.SSTab1_TabPage3.ResumeLayout(False)
		Me.SSTab1_TabPage3.PerformLayout
		Me.fraReportDetails.ResumeLayout(False)
		Me.fraReportDetails.PerformLayout
		Me.fraNarcExpired.ResumeLayout(False)
		Me.fraNarcExpired.PerformLayout
		CType(Me.spinDaysNotice.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraNarcUnusualUse.ResumeLayout(False)
		Me.fraNarcAbsent.ResumeLayout(False)
		Me.fraChkAudit.ResumeLayout(False)
		Me.fraChkTemp.ResumeLayout(False)
		Me.fraLists.ResumeLayout(False)
		Me.fraReportButtons.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
