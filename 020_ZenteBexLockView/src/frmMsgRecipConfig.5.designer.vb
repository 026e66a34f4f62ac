Partial Friend Class frmMsgRecipConfig
	Inherits DorteTia.VB6Library.VB6Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgRecipConfig))
		Me.imgLstRecip = New DorteTia.VB6Library.VB6ImageList()
		Me.imgLstRecip_Control = New System.Windows.Forms.ImageList(Me.components)
		Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
		Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me.fraDevices = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.fraVoice1 = New DorteTia.VB6Library.VB6Frame()
		Me.txtVoiceNum1 = New DorteTia.VB6Library.VB6TextBox()
		Me.Label1_005 = New DorteTia.VB6Library.VB6Label()
		Me.chkVoice1 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkVoice2 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkSMS = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkEmail = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraVoice2 = New DorteTia.VB6Library.VB6Frame()
		Me.txtVoiceNum2 = New DorteTia.VB6Library.VB6TextBox()
		Me.Label1_003 = New DorteTia.VB6Library.VB6Label()
		Me.fraText = New DorteTia.VB6Library.VB6Frame()
		Me.txtSMSnum = New DorteTia.VB6Library.VB6TextBox()
		Me.Label1_001 = New DorteTia.VB6Library.VB6Label()
		Me.fraEmail = New DorteTia.VB6Library.VB6Frame()
		Me.txtEmail = New DorteTia.VB6Library.VB6TextBox()
		Me.Label1_007 = New DorteTia.VB6Library.VB6Label()
		Me.Label5 = New DorteTia.VB6Library.VB6Label()
		Me.Label4 = New DorteTia.VB6Library.VB6Label()
		Me.rtbNotes = New DorteTia.VB6Library.VB6RichTextBox()
		Me.fraLevel = New DorteTia.VB6Library.VB6Frame()
		Me.optLevel_002 = New DorteTia.VB6Library.VB6OptionButton()
		Me.optLevel_001 = New DorteTia.VB6Library.VB6OptionButton()
		Me.optLevel_000 = New DorteTia.VB6Library.VB6OptionButton()
		Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
		Me.txtRecipName = New DorteTia.VB6Library.VB6TextBox()
		Me.chkGlobal = New DorteTia.VB6Library.VB6CheckBox()
		Me.fraAvail = New DorteTia.VB6Library.VB6Frame()
		Me.chkSetTime_006 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkSetTime_005 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkSetTime_004 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkSetTime_003 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkSetTime_002 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkSetTime_001 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkSetTime_000 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAllDay_000 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAllDay_001 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAllDay_002 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAllDay_003 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAllDay_004 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAllDay_005 = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkAllDay_006 = New DorteTia.VB6Library.VB6CheckBox()
		Me.cmdChkAllDay = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdChkAllTimes = New DorteTia.VB6Library.VB6CommandButton()
		Me.txtToTime_004 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtToTime_006 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtFromTime_006 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtToTime_005 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtFromTime_005 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtFromTime_004 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtToTime_003 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtFromTime_003 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtToTime_002 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtFromTime_002 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtToTime_001 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtFromTime_001 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtToTime_000 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.txtFromTime_000 = New DorteTia.VB6Library.VB6MaskEdBox()
		Me.cmbFromTime_000 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbToTime_000 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbFromTime_001 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbToTime_001 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbFromTime_002 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbToTime_002 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbFromTime_003 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbToTime_004 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbToTime_003 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbFromTime_004 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbFromTime_005 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbToTime_005 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbFromTime_006 = New DorteTia.VB6Library.VB6ComboBox()
		Me.cmbToTime_006 = New DorteTia.VB6Library.VB6ComboBox()
		Me.Label15 = New DorteTia.VB6Library.VB6Label()
		Me.Label16 = New DorteTia.VB6Library.VB6Label()
		Me.Label17 = New DorteTia.VB6Library.VB6Label()
		Me.lblNotAvail_006 = New DorteTia.VB6Library.VB6Label()
		Me.lblNotAvail_001 = New DorteTia.VB6Library.VB6Label()
		Me.lblNotAvail_002 = New DorteTia.VB6Library.VB6Label()
		Me.lblNotAvail_003 = New DorteTia.VB6Library.VB6Label()
		Me.lblNotAvail_004 = New DorteTia.VB6Library.VB6Label()
		Me.lblNotAvail_005 = New DorteTia.VB6Library.VB6Label()
		Me.lblNotAvail_000 = New DorteTia.VB6Library.VB6Label()
		Me.lblDayAfter_000 = New DorteTia.VB6Library.VB6Label()
		Me.lblDayAfter_001 = New DorteTia.VB6Library.VB6Label()
		Me.lblDayAfter_002 = New DorteTia.VB6Library.VB6Label()
		Me.lblDayAfter_003 = New DorteTia.VB6Library.VB6Label()
		Me.lblDayAfter_004 = New DorteTia.VB6Library.VB6Label()
		Me.lblDayAfter_005 = New DorteTia.VB6Library.VB6Label()
		Me.lblDayAfter_006 = New DorteTia.VB6Library.VB6Label()
		Me.Label1_000 = New DorteTia.VB6Library.VB6Label()
		Me.fraAvail_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Line5 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.Line8 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.Line9 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.Line10 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.Line11 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.Line12 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.cmdAvail = New DorteTia.VB6Library.VB6CommandButton()
		Me.fraRcvNotifyType = New DorteTia.VB6Library.VB6Frame()
		Me.spinDaysNotice = New DevExpress.XtraEditors.SpinEdit()
		Me.chkUnaccountedFor = New DorteTia.VB6Library.VB6CheckBox()
		Me.lblDaysNotice = New DevExpress.XtraEditors.LabelControl()
		Me.chkUnusualNarcUse = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkExpiredNarcs = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkWantEFI = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkWantNetwork = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkWantBattery = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkWantDoor = New DorteTia.VB6Library.VB6CheckBox()
		Me.chkWantTemp = New DorteTia.VB6Library.VB6CheckBox()
		Me.Label1_006 = New DorteTia.VB6Library.VB6Label()
		Me.Label2_000 = New DorteTia.VB6Library.VB6Label()
		Me.Label3_000 = New DorteTia.VB6Library.VB6Label()
		Me.lbl247 = New DorteTia.VB6Library.VB6Label()
		Me.SSTab1_TabPage0_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Line1 = New DorteTia.VBPowerPack.VB6LinePP()
		Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
		Me.fraLockRecipAssign = New DorteTia.VB6Library.VB6FrameNoBorder()
		Me.cmdAddLockRecip = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdAddAll = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdRemoveLockRecip = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdRemoveAll = New DorteTia.VB6Library.VB6CommandButton()
		Me.lvAlert = New DorteTia.VB6Library.VB6ListView()
		Me.lvAlert_Control = New System.Windows.Forms.ListView()
		Me.lvAlert_Column1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.lvAlert_Column2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.lvNoAlert = New DorteTia.VB6Library.VB6ListView()
		Me.lvNoAlert_Control = New System.Windows.Forms.ListView()
		Me.lvNoAlert_Column1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.lvNoAlert_Column2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.lvLeft = New DorteTia.VB6Library.VB6ListView()
		Me.lvLeft_Control = New System.Windows.Forms.ListView()
		Me.lvLeft_Column1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.lvLeft_Column2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.lblParenNote = New DorteTia.VB6Library.VB6Label()
		Me.Label6 = New DorteTia.VB6Library.VB6Label()
		Me.lblLHList = New DorteTia.VB6Library.VB6Label()
		Me.lblNoAlert = New DorteTia.VB6Library.VB6Label()
		Me.lblAlert = New DorteTia.VB6Library.VB6Label()
		Me.fraLockRecipAssign_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.Shape2 = New DorteTia.VBPowerPack.VB6ShapePP()
		Me.Shape1 = New DorteTia.VBPowerPack.VB6ShapePP()
		Me.cmdReturn = New DorteTia.VB6Library.VB6CommandButton()
		Me.optLockRecip_000 = New DorteTia.VB6Library.VB6OptionButton()
		Me.optLockRecip_001 = New DorteTia.VB6Library.VB6OptionButton()
		CType(Me.imgLstRecip, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab1.SuspendLayout()
		Me.SSTab1_TabPage0.SuspendLayout()
		Me.fraDevices.SuspendLayout()
		Me.fraVoice1.SuspendLayout()
		Me.fraVoice2.SuspendLayout()
		Me.fraText.SuspendLayout()
		Me.fraEmail.SuspendLayout()
		CType(Me.rtbNotes, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraLevel.SuspendLayout()
		Me.fraAvail.SuspendLayout()
		Me.fraRcvNotifyType.SuspendLayout()
		CType(Me.spinDaysNotice.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab1_TabPage1.SuspendLayout()
		Me.fraLockRecipAssign.SuspendLayout()
		CType(Me.lvAlert, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lvNoAlert, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lvLeft, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'imgLstRecip
		'
		Me.imgLstRecip.ImageList = imgLstRecip_Control
		Me.imgLstRecip.MaskColor = System.Drawing.Color.Silver
		DirectCast(Me.imgLstRecip, DorteTia.VB6Library.VB6Component).Name = "imgLstRecip"
		DirectCast(Me.imgLstRecip, DorteTia.VB6Library.VB6Component).Name6 = "imgLstRecip"
		DirectCast(Me.imgLstRecip, DorteTia.VB6Library.VB6Component).ParentForm = Me
		'
		'imgLstRecip_Control
		'
		Me.imgLstRecip_Control.ImageStream = CType(resources.GetObject("imgLstRecip_Control.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imgLstRecip_Control.Tag = "Key1" & Microsoft.VisualBasic.ChrW(13) & "Globe" & Microsoft.VisualBasic.ChrW(10) & "Key2" & Microsoft.VisualBasic.ChrW(13) & "Blank" & Microsoft.VisualBasic.ChrW(10)
		Me.imgLstRecip_Control.TransparentColor = System.Drawing.Color.Transparent
		Me.imgLstRecip_Control.Images.SetKeyName(0, IconGlobe)
		Me.imgLstRecip_Control.Images.SetKeyName(1, IconBlank)
		'
		'SSTab1
		'
		Me.SSTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
		Me.SSTab1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
		Me.SSTab1.Location = New System.Drawing.Point(0, 0)
		Me.SSTab1.Multiline = True
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.ShowToolTips = True
		Me.SSTab1.Size = New System.Drawing.Size(909, 632)
		Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
		Me.SSTab1.Tab = 0
		Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
		Me.SSTab1.TabIndex = 0
		Me.SSTab1.TabMaxWidth = 0.0!
		'
		'SSTab1_TabPage0
		'
		Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage0.Controls.Add(Me.fraDevices)
		Me.SSTab1_TabPage0.Controls.Add(Me.rtbNotes)
		Me.SSTab1_TabPage0.Controls.Add(Me.fraLevel)
		Me.SSTab1_TabPage0.Controls.Add(Me.cmdOK)
		Me.SSTab1_TabPage0.Controls.Add(Me.cmdClose)
		Me.SSTab1_TabPage0.Controls.Add(Me.txtRecipName)
		Me.SSTab1_TabPage0.Controls.Add(Me.chkGlobal)
		Me.SSTab1_TabPage0.Controls.Add(Me.fraAvail)
		Me.SSTab1_TabPage0.Controls.Add(Me.cmdAvail)
		Me.SSTab1_TabPage0.Controls.Add(Me.fraRcvNotifyType)
		Me.SSTab1_TabPage0.Controls.Add(Me.Label1_006)
		Me.SSTab1_TabPage0.Controls.Add(Me.Label2_000)
		Me.SSTab1_TabPage0.Controls.Add(Me.Label3_000)
		Me.SSTab1_TabPage0.Controls.Add(Me.lbl247)
		Me.SSTab1_TabPage0.Controls.Add(Me.SSTab1_TabPage0_ShapeContainer)
		Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
		Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
		Me.SSTab1_TabPage0.Size = New System.Drawing.Size(901, 602)
		Me.SSTab1_TabPage0.TabIndex = 0
		Me.SSTab1_TabPage0.Text = "Responder Editor"
		'
		'fraDevices
		'
		Me.fraDevices.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb3D
		Me.fraDevices.BackColor = System.Drawing.SystemColors.Control
		Me.fraDevices.Controls.Add(Me.fraVoice1)
		Me.fraDevices.Controls.Add(Me.chkVoice1)
		Me.fraDevices.Controls.Add(Me.chkVoice2)
		Me.fraDevices.Controls.Add(Me.chkSMS)
		Me.fraDevices.Controls.Add(Me.chkEmail)
		Me.fraDevices.Controls.Add(Me.fraVoice2)
		Me.fraDevices.Controls.Add(Me.fraText)
		Me.fraDevices.Controls.Add(Me.fraEmail)
		Me.fraDevices.Controls.Add(Me.Label5)
		Me.fraDevices.Controls.Add(Me.Label4)
		Me.fraDevices.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraDevices.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDevices.Location = New System.Drawing.Point(4, 125)
		Me.fraDevices.Name = "fraDevices"
		Me.fraDevices.Size = New System.Drawing.Size(457, 288)
		Me.fraDevices.TabIndex = 96
		'
		'fraVoice1
		'
		Me.fraVoice1.BackColor = System.Drawing.SystemColors.Control
		Me.fraVoice1.Controls.Add(Me.txtVoiceNum1)
		Me.fraVoice1.Controls.Add(Me.Label1_005)
		Me.fraVoice1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraVoice1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraVoice1.Location = New System.Drawing.Point(38, 162)
		Me.fraVoice1.Name = "fraVoice1"
		Me.fraVoice1.Size = New System.Drawing.Size(405, 53)
		Me.fraVoice1.TabIndex = 114
		Me.fraVoice1.TabStop = False
		Me.fraVoice1.Text = "Voice1"
		'
		'txtVoiceNum1
		'
		Me.txtVoiceNum1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVoiceNum1.Location = New System.Drawing.Point(118, 22)
		Me.txtVoiceNum1.MaxLength = 10
		Me.txtVoiceNum1.Name = "txtVoiceNum1"
		Me.txtVoiceNum1.Size = New System.Drawing.Size(165, 20)
		Me.txtVoiceNum1.TabIndex = 115
		'
		'Label1_005
		'
		Me.Label1_005.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_005.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_005.Location = New System.Drawing.Point(20, 24)
		Me.Label1_005.Name = "Label1_005"
		Me.Label1_005.Size = New System.Drawing.Size(89, 13)
		Me.Label1_005.TabIndex = 116
		Me.Label1_005.Text = "Voice Number"
		Me.Label1_005.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'chkVoice1
		'
		Me.chkVoice1.BackColor = System.Drawing.SystemColors.Control
		Me.chkVoice1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkVoice1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkVoice1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkVoice1.Location = New System.Drawing.Point(12, 180)
		Me.chkVoice1.Name = "chkVoice1"
		Me.chkVoice1.Size = New System.Drawing.Size(19, 19)
		Me.chkVoice1.TabIndex = 113
		Me.chkVoice1.UseVisualStyleBackColor = False
		'
		'chkVoice2
		'
		Me.chkVoice2.BackColor = System.Drawing.SystemColors.Control
		Me.chkVoice2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkVoice2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkVoice2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkVoice2.Location = New System.Drawing.Point(12, 238)
		Me.chkVoice2.Name = "chkVoice2"
		Me.chkVoice2.Size = New System.Drawing.Size(19, 19)
		Me.chkVoice2.TabIndex = 112
		Me.chkVoice2.UseVisualStyleBackColor = False
		'
		'chkSMS
		'
		Me.chkSMS.BackColor = System.Drawing.SystemColors.Control
		Me.chkSMS.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSMS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSMS.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSMS.Location = New System.Drawing.Point(12, 121)
		Me.chkSMS.Name = "chkSMS"
		Me.chkSMS.Size = New System.Drawing.Size(19, 19)
		Me.chkSMS.TabIndex = 110
		Me.chkSMS.UseVisualStyleBackColor = False
		'
		'chkEmail
		'
		Me.chkEmail.BackColor = System.Drawing.SystemColors.Control
		Me.chkEmail.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkEmail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEmail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEmail.Location = New System.Drawing.Point(12, 62)
		Me.chkEmail.Name = "chkEmail"
		Me.chkEmail.Size = New System.Drawing.Size(19, 19)
		Me.chkEmail.TabIndex = 109
		Me.chkEmail.UseVisualStyleBackColor = False
		'
		'fraVoice2
		'
		Me.fraVoice2.BackColor = System.Drawing.SystemColors.Control
		Me.fraVoice2.Controls.Add(Me.txtVoiceNum2)
		Me.fraVoice2.Controls.Add(Me.Label1_003)
		Me.fraVoice2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraVoice2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraVoice2.Location = New System.Drawing.Point(38, 222)
		Me.fraVoice2.Name = "fraVoice2"
		Me.fraVoice2.Size = New System.Drawing.Size(405, 53)
		Me.fraVoice2.TabIndex = 106
		Me.fraVoice2.TabStop = False
		Me.fraVoice2.Text = "Voice2"
		'
		'txtVoiceNum2
		'
		Me.txtVoiceNum2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVoiceNum2.Location = New System.Drawing.Point(120, 22)
		Me.txtVoiceNum2.MaxLength = 10
		Me.txtVoiceNum2.Name = "txtVoiceNum2"
		Me.txtVoiceNum2.Size = New System.Drawing.Size(165, 20)
		Me.txtVoiceNum2.TabIndex = 107
		'
		'Label1_003
		'
		Me.Label1_003.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_003.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_003.Location = New System.Drawing.Point(20, 24)
		Me.Label1_003.Name = "Label1_003"
		Me.Label1_003.Size = New System.Drawing.Size(89, 13)
		Me.Label1_003.TabIndex = 108
		Me.Label1_003.Text = "Voice Number"
		Me.Label1_003.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'fraText
		'
		Me.fraText.BackColor = System.Drawing.SystemColors.Control
		Me.fraText.Controls.Add(Me.txtSMSnum)
		Me.fraText.Controls.Add(Me.Label1_001)
		Me.fraText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraText.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraText.Location = New System.Drawing.Point(38, 103)
		Me.fraText.Name = "fraText"
		Me.fraText.Size = New System.Drawing.Size(405, 53)
		Me.fraText.TabIndex = 100
		Me.fraText.TabStop = False
		Me.fraText.Text = "SMS Text"
		'
		'txtSMSnum
		'
		Me.txtSMSnum.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSMSnum.Location = New System.Drawing.Point(118, 22)
		Me.txtSMSnum.MaxLength = 10
		Me.txtSMSnum.Name = "txtSMSnum"
		Me.txtSMSnum.Size = New System.Drawing.Size(165, 20)
		Me.txtSMSnum.TabIndex = 101
		'
		'Label1_001
		'
		Me.Label1_001.AutoSize = True
		Me.Label1_001.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_001.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_001.Location = New System.Drawing.Point(18, 24)
		Me.Label1_001.Name = "Label1_001"
		Me.Label1_001.Size = New System.Drawing.Size(90, 14)
		Me.Label1_001.TabIndex = 102
		Me.Label1_001.Text = "Device Number"
		Me.Label1_001.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'fraEmail
		'
		Me.fraEmail.BackColor = System.Drawing.SystemColors.Control
		Me.fraEmail.Controls.Add(Me.txtEmail)
		Me.fraEmail.Controls.Add(Me.Label1_007)
		Me.fraEmail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraEmail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraEmail.Location = New System.Drawing.Point(38, 44)
		Me.fraEmail.Name = "fraEmail"
		Me.fraEmail.Size = New System.Drawing.Size(405, 53)
		Me.fraEmail.TabIndex = 97
		Me.fraEmail.TabStop = False
		Me.fraEmail.Text = "eMail"
		'
		'txtEmail
		'
		Me.txtEmail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtEmail.Location = New System.Drawing.Point(120, 22)
		Me.txtEmail.MaxLength = 50
		Me.txtEmail.Name = "txtEmail"
		Me.txtEmail.Size = New System.Drawing.Size(267, 20)
		Me.txtEmail.TabIndex = 98
		'
		'Label1_007
		'
		Me.Label1_007.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_007.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_007.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_007.Location = New System.Drawing.Point(18, 24)
		Me.Label1_007.Name = "Label1_007"
		Me.Label1_007.Size = New System.Drawing.Size(89, 13)
		Me.Label1_007.TabIndex = 99
		Me.Label1_007.Text = "Email Address"
		Me.Label1_007.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label5
		'
		Me.Label5.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
		Me.Label5.BackColor = System.Drawing.SystemColors.Window
		Me.Label5.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
		Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label5.Location = New System.Drawing.Point(62, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(375, 33)
		Me.Label5.TabIndex = 118
		Me.Label5.Text = "Enter phone numbers in 10 digit format without dashes or spaces Example: 84755512" & _
	"12"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(0, 30)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(43, 15)
		Me.Label4.TabIndex = 117
		Me.Label4.Text = "Active"
		'
		'rtbNotes
		'
		Me.rtbNotes.BulletIndent = 0.0!
		Me.rtbNotes.EnableAutoDragDrop = True
		Me.rtbNotes.FileName = Nothing
		Me.rtbNotes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.rtbNotes.Location = New System.Drawing.Point(544, 437)
		Me.rtbNotes.MaxLength = 100
		Me.rtbNotes.Name = "rtbNotes"
		Me.rtbNotes.OLEDragMode = DorteTia.VB6Library.VBRUN.OLEDragConstants.vbOLEDragAutomatic
		Me.rtbNotes.OLEDropMode = DorteTia.VB6Library.VBRUN.OLEDropConstants.vbOLEDropAutomatic
		Me.rtbNotes.RightMargin = 0.0!
		Me.rtbNotes.ScrollBars = DorteTia.VB6Library.RichTextLib.ScrollBarsConstants.rtfBoth
		Me.rtbNotes.Size = New System.Drawing.Size(313, 105)
		Me.rtbNotes.TabIndex = 95
		Me.rtbNotes.Text = ""
		'
		'fraLevel
		'
		Me.fraLevel.BackColor = System.Drawing.SystemColors.Control
		Me.fraLevel.Controls.Add(Me.optLevel_002)
		Me.fraLevel.Controls.Add(Me.optLevel_001)
		Me.fraLevel.Controls.Add(Me.optLevel_000)
		Me.fraLevel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraLevel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraLevel.Location = New System.Drawing.Point(238, 43)
		Me.fraLevel.Name = "fraLevel"
		Me.fraLevel.Size = New System.Drawing.Size(161, 73)
		Me.fraLevel.TabIndex = 83
		Me.fraLevel.TabStop = False
		Me.fraLevel.Text = "Notification Level"
		'
		'optLevel_002
		'
		Me.optLevel_002.BackColor = System.Drawing.SystemColors.Control
		Me.optLevel_002.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optLevel_002.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLevel_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLevel_002.Location = New System.Drawing.Point(30, 52)
		Me.optLevel_002.Name = "optLevel_002"
		Me.optLevel_002.Size = New System.Drawing.Size(111, 14)
		Me.optLevel_002.TabIndex = 86
		Me.optLevel_002.TabStop = True
		Me.optLevel_002.Text = "3rd Responder"
		Me.optLevel_002.UseVisualStyleBackColor = False
		'
		'optLevel_001
		'
		Me.optLevel_001.BackColor = System.Drawing.SystemColors.Control
		Me.optLevel_001.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optLevel_001.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLevel_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLevel_001.Location = New System.Drawing.Point(30, 35)
		Me.optLevel_001.Name = "optLevel_001"
		Me.optLevel_001.Size = New System.Drawing.Size(111, 14)
		Me.optLevel_001.TabIndex = 85
		Me.optLevel_001.TabStop = True
		Me.optLevel_001.Text = "2nd Responder"
		Me.optLevel_001.UseVisualStyleBackColor = False
		'
		'optLevel_000
		'
		Me.optLevel_000.BackColor = System.Drawing.SystemColors.Control
		Me.optLevel_000.Checked = True
		Me.optLevel_000.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optLevel_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLevel_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLevel_000.Location = New System.Drawing.Point(30, 18)
		Me.optLevel_000.Name = "optLevel_000"
		Me.optLevel_000.Size = New System.Drawing.Size(111, 14)
		Me.optLevel_000.TabIndex = 84
		Me.optLevel_000.TabStop = True
		Me.optLevel_000.Text = "1st Responder"
		Me.optLevel_000.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(378, 565)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(73, 25)
		Me.cmdOK.TabIndex = 67
		Me.cmdOK.Text = "Save"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdClose
		'
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(480, 565)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(73, 25)
		Me.cmdClose.TabIndex = 66
		Me.cmdClose.Text = "Close"
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'txtRecipName
		'
		Me.txtRecipName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtRecipName.Location = New System.Drawing.Point(142, 11)
		Me.txtRecipName.MaxLength = 30
		Me.txtRecipName.Name = "txtRecipName"
		Me.txtRecipName.Size = New System.Drawing.Size(177, 20)
		Me.txtRecipName.TabIndex = 2
		'
		'chkGlobal
		'
		Me.chkGlobal.BackColor = System.Drawing.SystemColors.Control
		Me.chkGlobal.Checked = True
		Me.chkGlobal.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkGlobal.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkGlobal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkGlobal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkGlobal.Location = New System.Drawing.Point(44, 51)
		Me.chkGlobal.Name = "chkGlobal"
		Me.chkGlobal.Size = New System.Drawing.Size(124, 15)
		Me.chkGlobal.TabIndex = 1
		Me.chkGlobal.Text = "Global Responder"
		Me.chkGlobal.UseVisualStyleBackColor = False
		'
		'fraAvail
		'
		Me.fraAvail.BackColor = System.Drawing.SystemColors.Control
		Me.fraAvail.Controls.Add(Me.chkSetTime_006)
		Me.fraAvail.Controls.Add(Me.chkSetTime_005)
		Me.fraAvail.Controls.Add(Me.chkSetTime_004)
		Me.fraAvail.Controls.Add(Me.chkSetTime_003)
		Me.fraAvail.Controls.Add(Me.chkSetTime_002)
		Me.fraAvail.Controls.Add(Me.chkSetTime_001)
		Me.fraAvail.Controls.Add(Me.chkSetTime_000)
		Me.fraAvail.Controls.Add(Me.chkAllDay_000)
		Me.fraAvail.Controls.Add(Me.chkAllDay_001)
		Me.fraAvail.Controls.Add(Me.chkAllDay_002)
		Me.fraAvail.Controls.Add(Me.chkAllDay_003)
		Me.fraAvail.Controls.Add(Me.chkAllDay_004)
		Me.fraAvail.Controls.Add(Me.chkAllDay_005)
		Me.fraAvail.Controls.Add(Me.chkAllDay_006)
		Me.fraAvail.Controls.Add(Me.cmdChkAllDay)
		Me.fraAvail.Controls.Add(Me.cmdChkAllTimes)
		Me.fraAvail.Controls.Add(Me.txtToTime_004)
		Me.fraAvail.Controls.Add(Me.txtToTime_006)
		Me.fraAvail.Controls.Add(Me.txtFromTime_006)
		Me.fraAvail.Controls.Add(Me.txtToTime_005)
		Me.fraAvail.Controls.Add(Me.txtFromTime_005)
		Me.fraAvail.Controls.Add(Me.txtFromTime_004)
		Me.fraAvail.Controls.Add(Me.txtToTime_003)
		Me.fraAvail.Controls.Add(Me.txtFromTime_003)
		Me.fraAvail.Controls.Add(Me.txtToTime_002)
		Me.fraAvail.Controls.Add(Me.txtFromTime_002)
		Me.fraAvail.Controls.Add(Me.txtToTime_001)
		Me.fraAvail.Controls.Add(Me.txtFromTime_001)
		Me.fraAvail.Controls.Add(Me.txtToTime_000)
		Me.fraAvail.Controls.Add(Me.txtFromTime_000)
		Me.fraAvail.Controls.Add(Me.cmbFromTime_000)
		Me.fraAvail.Controls.Add(Me.cmbToTime_000)
		Me.fraAvail.Controls.Add(Me.cmbFromTime_001)
		Me.fraAvail.Controls.Add(Me.cmbToTime_001)
		Me.fraAvail.Controls.Add(Me.cmbFromTime_002)
		Me.fraAvail.Controls.Add(Me.cmbToTime_002)
		Me.fraAvail.Controls.Add(Me.cmbFromTime_003)
		Me.fraAvail.Controls.Add(Me.cmbToTime_004)
		Me.fraAvail.Controls.Add(Me.cmbToTime_003)
		Me.fraAvail.Controls.Add(Me.cmbFromTime_004)
		Me.fraAvail.Controls.Add(Me.cmbFromTime_005)
		Me.fraAvail.Controls.Add(Me.cmbToTime_005)
		Me.fraAvail.Controls.Add(Me.cmbFromTime_006)
		Me.fraAvail.Controls.Add(Me.cmbToTime_006)
		Me.fraAvail.Controls.Add(Me.Label15)
		Me.fraAvail.Controls.Add(Me.Label16)
		Me.fraAvail.Controls.Add(Me.Label17)
		Me.fraAvail.Controls.Add(Me.lblNotAvail_006)
		Me.fraAvail.Controls.Add(Me.lblNotAvail_001)
		Me.fraAvail.Controls.Add(Me.lblNotAvail_002)
		Me.fraAvail.Controls.Add(Me.lblNotAvail_003)
		Me.fraAvail.Controls.Add(Me.lblNotAvail_004)
		Me.fraAvail.Controls.Add(Me.lblNotAvail_005)
		Me.fraAvail.Controls.Add(Me.lblNotAvail_000)
		Me.fraAvail.Controls.Add(Me.lblDayAfter_000)
		Me.fraAvail.Controls.Add(Me.lblDayAfter_001)
		Me.fraAvail.Controls.Add(Me.lblDayAfter_002)
		Me.fraAvail.Controls.Add(Me.lblDayAfter_003)
		Me.fraAvail.Controls.Add(Me.lblDayAfter_004)
		Me.fraAvail.Controls.Add(Me.lblDayAfter_005)
		Me.fraAvail.Controls.Add(Me.lblDayAfter_006)
		Me.fraAvail.Controls.Add(Me.Label1_000)
		Me.fraAvail.Controls.Add(Me.fraAvail_ShapeContainer)
		Me.fraAvail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAvail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAvail.Location = New System.Drawing.Point(480, 99)
		Me.fraAvail.Name = "fraAvail"
		Me.fraAvail.Size = New System.Drawing.Size(417, 299)
		Me.fraAvail.TabIndex = 3
		Me.fraAvail.TabStop = False
		Me.fraAvail.Visible = False
		'
		'chkSetTime_006
		'
		Me.chkSetTime_006.BackColor = System.Drawing.SystemColors.Control
		Me.chkSetTime_006.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSetTime_006.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSetTime_006.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSetTime_006.Location = New System.Drawing.Point(16, 240)
		Me.chkSetTime_006.Name = "chkSetTime_006"
		Me.chkSetTime_006.Size = New System.Drawing.Size(114, 23)
		Me.chkSetTime_006.TabIndex = 45
		Me.chkSetTime_006.Text = "Saturday"
		Me.chkSetTime_006.UseVisualStyleBackColor = False
		'
		'chkSetTime_005
		'
		Me.chkSetTime_005.BackColor = System.Drawing.SystemColors.Control
		Me.chkSetTime_005.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSetTime_005.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSetTime_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSetTime_005.Location = New System.Drawing.Point(16, 208)
		Me.chkSetTime_005.Name = "chkSetTime_005"
		Me.chkSetTime_005.Size = New System.Drawing.Size(114, 23)
		Me.chkSetTime_005.TabIndex = 42
		Me.chkSetTime_005.Text = "Friday"
		Me.chkSetTime_005.UseVisualStyleBackColor = False
		'
		'chkSetTime_004
		'
		Me.chkSetTime_004.BackColor = System.Drawing.SystemColors.Control
		Me.chkSetTime_004.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSetTime_004.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSetTime_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSetTime_004.Location = New System.Drawing.Point(16, 176)
		Me.chkSetTime_004.Name = "chkSetTime_004"
		Me.chkSetTime_004.Size = New System.Drawing.Size(114, 23)
		Me.chkSetTime_004.TabIndex = 40
		Me.chkSetTime_004.Text = "Thursday"
		Me.chkSetTime_004.UseVisualStyleBackColor = False
		'
		'chkSetTime_003
		'
		Me.chkSetTime_003.BackColor = System.Drawing.SystemColors.Control
		Me.chkSetTime_003.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSetTime_003.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSetTime_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSetTime_003.Location = New System.Drawing.Point(16, 144)
		Me.chkSetTime_003.Name = "chkSetTime_003"
		Me.chkSetTime_003.Size = New System.Drawing.Size(114, 23)
		Me.chkSetTime_003.TabIndex = 37
		Me.chkSetTime_003.Text = "Wednesday"
		Me.chkSetTime_003.UseVisualStyleBackColor = False
		'
		'chkSetTime_002
		'
		Me.chkSetTime_002.BackColor = System.Drawing.SystemColors.Control
		Me.chkSetTime_002.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSetTime_002.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSetTime_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSetTime_002.Location = New System.Drawing.Point(16, 112)
		Me.chkSetTime_002.Name = "chkSetTime_002"
		Me.chkSetTime_002.Size = New System.Drawing.Size(114, 23)
		Me.chkSetTime_002.TabIndex = 34
		Me.chkSetTime_002.Text = "Tuesday"
		Me.chkSetTime_002.UseVisualStyleBackColor = False
		'
		'chkSetTime_001
		'
		Me.chkSetTime_001.BackColor = System.Drawing.SystemColors.Control
		Me.chkSetTime_001.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSetTime_001.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSetTime_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSetTime_001.Location = New System.Drawing.Point(16, 80)
		Me.chkSetTime_001.Name = "chkSetTime_001"
		Me.chkSetTime_001.Size = New System.Drawing.Size(114, 23)
		Me.chkSetTime_001.TabIndex = 31
		Me.chkSetTime_001.Text = "Monday"
		Me.chkSetTime_001.UseVisualStyleBackColor = False
		'
		'chkSetTime_000
		'
		Me.chkSetTime_000.BackColor = System.Drawing.SystemColors.Control
		Me.chkSetTime_000.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSetTime_000.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSetTime_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSetTime_000.Location = New System.Drawing.Point(16, 48)
		Me.chkSetTime_000.Name = "chkSetTime_000"
		Me.chkSetTime_000.Size = New System.Drawing.Size(114, 23)
		Me.chkSetTime_000.TabIndex = 28
		Me.chkSetTime_000.Text = "Sunday"
		Me.chkSetTime_000.UseVisualStyleBackColor = False
		'
		'chkAllDay_000
		'
		Me.chkAllDay_000.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllDay_000.Checked = True
		Me.chkAllDay_000.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAllDay_000.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllDay_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllDay_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllDay_000.Location = New System.Drawing.Point(366, 52)
		Me.chkAllDay_000.Name = "chkAllDay_000"
		Me.chkAllDay_000.Size = New System.Drawing.Size(15, 15)
		Me.chkAllDay_000.TabIndex = 12
		Me.chkAllDay_000.UseVisualStyleBackColor = False
		'
		'chkAllDay_001
		'
		Me.chkAllDay_001.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllDay_001.Checked = True
		Me.chkAllDay_001.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAllDay_001.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllDay_001.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllDay_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllDay_001.Location = New System.Drawing.Point(366, 84)
		Me.chkAllDay_001.Name = "chkAllDay_001"
		Me.chkAllDay_001.Size = New System.Drawing.Size(15, 15)
		Me.chkAllDay_001.TabIndex = 11
		Me.chkAllDay_001.UseVisualStyleBackColor = False
		'
		'chkAllDay_002
		'
		Me.chkAllDay_002.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllDay_002.Checked = True
		Me.chkAllDay_002.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAllDay_002.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllDay_002.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllDay_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllDay_002.Location = New System.Drawing.Point(366, 116)
		Me.chkAllDay_002.Name = "chkAllDay_002"
		Me.chkAllDay_002.Size = New System.Drawing.Size(15, 15)
		Me.chkAllDay_002.TabIndex = 10
		Me.chkAllDay_002.UseVisualStyleBackColor = False
		'
		'chkAllDay_003
		'
		Me.chkAllDay_003.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllDay_003.Checked = True
		Me.chkAllDay_003.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAllDay_003.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllDay_003.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllDay_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllDay_003.Location = New System.Drawing.Point(366, 148)
		Me.chkAllDay_003.Name = "chkAllDay_003"
		Me.chkAllDay_003.Size = New System.Drawing.Size(15, 15)
		Me.chkAllDay_003.TabIndex = 9
		Me.chkAllDay_003.UseVisualStyleBackColor = False
		'
		'chkAllDay_004
		'
		Me.chkAllDay_004.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllDay_004.Checked = True
		Me.chkAllDay_004.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAllDay_004.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllDay_004.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllDay_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllDay_004.Location = New System.Drawing.Point(366, 180)
		Me.chkAllDay_004.Name = "chkAllDay_004"
		Me.chkAllDay_004.Size = New System.Drawing.Size(15, 15)
		Me.chkAllDay_004.TabIndex = 8
		Me.chkAllDay_004.UseVisualStyleBackColor = False
		'
		'chkAllDay_005
		'
		Me.chkAllDay_005.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllDay_005.Checked = True
		Me.chkAllDay_005.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAllDay_005.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllDay_005.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllDay_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllDay_005.Location = New System.Drawing.Point(366, 212)
		Me.chkAllDay_005.Name = "chkAllDay_005"
		Me.chkAllDay_005.Size = New System.Drawing.Size(15, 15)
		Me.chkAllDay_005.TabIndex = 7
		Me.chkAllDay_005.UseVisualStyleBackColor = False
		'
		'chkAllDay_006
		'
		Me.chkAllDay_006.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllDay_006.Checked = True
		Me.chkAllDay_006.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAllDay_006.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAllDay_006.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllDay_006.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllDay_006.Location = New System.Drawing.Point(366, 244)
		Me.chkAllDay_006.Name = "chkAllDay_006"
		Me.chkAllDay_006.Size = New System.Drawing.Size(15, 15)
		Me.chkAllDay_006.TabIndex = 6
		Me.chkAllDay_006.UseVisualStyleBackColor = False
		'
		'cmdChkAllDay
		'
		Me.cmdChkAllDay.BackColor = System.Drawing.SystemColors.Control
		Me.cmdChkAllDay.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdChkAllDay.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdChkAllDay.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdChkAllDay.Location = New System.Drawing.Point(308, 274)
		Me.cmdChkAllDay.Name = "cmdChkAllDay"
		Me.cmdChkAllDay.Size = New System.Drawing.Size(101, 16)
		Me.cmdChkAllDay.TabIndex = 5
		Me.cmdChkAllDay.Text = "Select / Clear All"
		Me.cmdChkAllDay.UseVisualStyleBackColor = False
		'
		'cmdChkAllTimes
		'
		Me.cmdChkAllTimes.BackColor = System.Drawing.SystemColors.Control
		Me.cmdChkAllTimes.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdChkAllTimes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdChkAllTimes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdChkAllTimes.Location = New System.Drawing.Point(8, 274)
		Me.cmdChkAllTimes.Name = "cmdChkAllTimes"
		Me.cmdChkAllTimes.Size = New System.Drawing.Size(101, 16)
		Me.cmdChkAllTimes.TabIndex = 4
		Me.cmdChkAllTimes.Text = "Select / Clear All"
		Me.cmdChkAllTimes.UseVisualStyleBackColor = False
		'
		'txtToTime_004
		'
		Me.txtToTime_004.AllowPromptAsInput = False
		Me.txtToTime_004.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtToTime_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToTime_004.Format = "hh:mm AM/PM"
		Me.txtToTime_004.HideSelection = False
		Me.txtToTime_004.Location = New System.Drawing.Point(227, 179)
		Me.txtToTime_004.Mask = "##:## ??"
		Me.txtToTime_004.Name = "txtToTime_004"
		Me.txtToTime_004.ResetOnPrompt = False
		Me.txtToTime_004.ResetOnSpace = False
		Me.txtToTime_004.Size = New System.Drawing.Size(59, 14)
		Me.txtToTime_004.TabIndex = 13
		Me.txtToTime_004.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtToTime_004.Visible = False
		'
		'txtToTime_006
		'
		Me.txtToTime_006.AllowPromptAsInput = False
		Me.txtToTime_006.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtToTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToTime_006.Format = "hh:mm AM/PM"
		Me.txtToTime_006.HideSelection = False
		Me.txtToTime_006.Location = New System.Drawing.Point(227, 243)
		Me.txtToTime_006.Mask = "##:## ??"
		Me.txtToTime_006.Name = "txtToTime_006"
		Me.txtToTime_006.ResetOnPrompt = False
		Me.txtToTime_006.ResetOnSpace = False
		Me.txtToTime_006.Size = New System.Drawing.Size(59, 14)
		Me.txtToTime_006.TabIndex = 15
		Me.txtToTime_006.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtToTime_006.Visible = False
		'
		'txtFromTime_006
		'
		Me.txtFromTime_006.AllowPromptAsInput = False
		Me.txtFromTime_006.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtFromTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromTime_006.Format = "hh:mm AM/PM"
		Me.txtFromTime_006.HideSelection = False
		Me.txtFromTime_006.Location = New System.Drawing.Point(139, 243)
		Me.txtFromTime_006.Mask = "##:## ??"
		Me.txtFromTime_006.Name = "txtFromTime_006"
		Me.txtFromTime_006.ResetOnPrompt = False
		Me.txtFromTime_006.ResetOnSpace = False
		Me.txtFromTime_006.Size = New System.Drawing.Size(59, 14)
		Me.txtFromTime_006.TabIndex = 16
		Me.txtFromTime_006.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtFromTime_006.Visible = False
		'
		'txtToTime_005
		'
		Me.txtToTime_005.AllowPromptAsInput = False
		Me.txtToTime_005.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtToTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToTime_005.Format = "hh:mm AM/PM"
		Me.txtToTime_005.HideSelection = False
		Me.txtToTime_005.Location = New System.Drawing.Point(227, 211)
		Me.txtToTime_005.Mask = "##:## ??"
		Me.txtToTime_005.Name = "txtToTime_005"
		Me.txtToTime_005.ResetOnPrompt = False
		Me.txtToTime_005.ResetOnSpace = False
		Me.txtToTime_005.Size = New System.Drawing.Size(59, 14)
		Me.txtToTime_005.TabIndex = 17
		Me.txtToTime_005.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtToTime_005.Visible = False
		'
		'txtFromTime_005
		'
		Me.txtFromTime_005.AllowPromptAsInput = False
		Me.txtFromTime_005.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtFromTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromTime_005.Format = "hh:mm AM/PM"
		Me.txtFromTime_005.HideSelection = False
		Me.txtFromTime_005.Location = New System.Drawing.Point(139, 211)
		Me.txtFromTime_005.Mask = "##:## ??"
		Me.txtFromTime_005.Name = "txtFromTime_005"
		Me.txtFromTime_005.ResetOnPrompt = False
		Me.txtFromTime_005.ResetOnSpace = False
		Me.txtFromTime_005.Size = New System.Drawing.Size(59, 14)
		Me.txtFromTime_005.TabIndex = 18
		Me.txtFromTime_005.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtFromTime_005.Visible = False
		'
		'txtFromTime_004
		'
		Me.txtFromTime_004.AllowPromptAsInput = False
		Me.txtFromTime_004.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtFromTime_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromTime_004.Format = "hh:mm AM/PM"
		Me.txtFromTime_004.HideSelection = False
		Me.txtFromTime_004.Location = New System.Drawing.Point(139, 179)
		Me.txtFromTime_004.Mask = "##:## ??"
		Me.txtFromTime_004.Name = "txtFromTime_004"
		Me.txtFromTime_004.ResetOnPrompt = False
		Me.txtFromTime_004.ResetOnSpace = False
		Me.txtFromTime_004.Size = New System.Drawing.Size(59, 14)
		Me.txtFromTime_004.TabIndex = 19
		Me.txtFromTime_004.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtFromTime_004.Visible = False
		'
		'txtToTime_003
		'
		Me.txtToTime_003.AllowPromptAsInput = False
		Me.txtToTime_003.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtToTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToTime_003.Format = "hh:mm AM/PM"
		Me.txtToTime_003.HideSelection = False
		Me.txtToTime_003.Location = New System.Drawing.Point(227, 147)
		Me.txtToTime_003.Mask = "##:## ??"
		Me.txtToTime_003.Name = "txtToTime_003"
		Me.txtToTime_003.ResetOnPrompt = False
		Me.txtToTime_003.ResetOnSpace = False
		Me.txtToTime_003.Size = New System.Drawing.Size(59, 14)
		Me.txtToTime_003.TabIndex = 20
		Me.txtToTime_003.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtToTime_003.Visible = False
		'
		'txtFromTime_003
		'
		Me.txtFromTime_003.AllowPromptAsInput = False
		Me.txtFromTime_003.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtFromTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromTime_003.Format = "hh:mm AM/PM"
		Me.txtFromTime_003.HideSelection = False
		Me.txtFromTime_003.Location = New System.Drawing.Point(139, 147)
		Me.txtFromTime_003.Mask = "##:## ??"
		Me.txtFromTime_003.Name = "txtFromTime_003"
		Me.txtFromTime_003.ResetOnPrompt = False
		Me.txtFromTime_003.ResetOnSpace = False
		Me.txtFromTime_003.Size = New System.Drawing.Size(59, 14)
		Me.txtFromTime_003.TabIndex = 21
		Me.txtFromTime_003.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtFromTime_003.Visible = False
		'
		'txtToTime_002
		'
		Me.txtToTime_002.AllowPromptAsInput = False
		Me.txtToTime_002.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtToTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToTime_002.Format = "hh:mm AM/PM"
		Me.txtToTime_002.HideSelection = False
		Me.txtToTime_002.Location = New System.Drawing.Point(227, 115)
		Me.txtToTime_002.Mask = "##:## ??"
		Me.txtToTime_002.Name = "txtToTime_002"
		Me.txtToTime_002.ResetOnPrompt = False
		Me.txtToTime_002.ResetOnSpace = False
		Me.txtToTime_002.Size = New System.Drawing.Size(59, 14)
		Me.txtToTime_002.TabIndex = 22
		Me.txtToTime_002.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtToTime_002.Visible = False
		'
		'txtFromTime_002
		'
		Me.txtFromTime_002.AllowPromptAsInput = False
		Me.txtFromTime_002.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtFromTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromTime_002.Format = "hh:mm AM/PM"
		Me.txtFromTime_002.HideSelection = False
		Me.txtFromTime_002.Location = New System.Drawing.Point(139, 115)
		Me.txtFromTime_002.Mask = "##:## ??"
		Me.txtFromTime_002.Name = "txtFromTime_002"
		Me.txtFromTime_002.ResetOnPrompt = False
		Me.txtFromTime_002.ResetOnSpace = False
		Me.txtFromTime_002.Size = New System.Drawing.Size(59, 14)
		Me.txtFromTime_002.TabIndex = 23
		Me.txtFromTime_002.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtFromTime_002.Visible = False
		'
		'txtToTime_001
		'
		Me.txtToTime_001.AllowPromptAsInput = False
		Me.txtToTime_001.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtToTime_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToTime_001.Format = "hh:mm AM/PM"
		Me.txtToTime_001.HideSelection = False
		Me.txtToTime_001.Location = New System.Drawing.Point(227, 83)
		Me.txtToTime_001.Mask = "##:## ??"
		Me.txtToTime_001.Name = "txtToTime_001"
		Me.txtToTime_001.ResetOnPrompt = False
		Me.txtToTime_001.ResetOnSpace = False
		Me.txtToTime_001.Size = New System.Drawing.Size(59, 14)
		Me.txtToTime_001.TabIndex = 24
		Me.txtToTime_001.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtToTime_001.Visible = False
		'
		'txtFromTime_001
		'
		Me.txtFromTime_001.AllowPromptAsInput = False
		Me.txtFromTime_001.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtFromTime_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromTime_001.Format = "hh:mm AM/PM"
		Me.txtFromTime_001.HideSelection = False
		Me.txtFromTime_001.Location = New System.Drawing.Point(139, 83)
		Me.txtFromTime_001.Mask = "##:## ??"
		Me.txtFromTime_001.Name = "txtFromTime_001"
		Me.txtFromTime_001.ResetOnPrompt = False
		Me.txtFromTime_001.ResetOnSpace = False
		Me.txtFromTime_001.Size = New System.Drawing.Size(59, 14)
		Me.txtFromTime_001.TabIndex = 25
		Me.txtFromTime_001.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtFromTime_001.Visible = False
		'
		'txtToTime_000
		'
		Me.txtToTime_000.AllowPromptAsInput = False
		Me.txtToTime_000.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtToTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtToTime_000.Format = "hh:mm AM/PM"
		Me.txtToTime_000.HideSelection = False
		Me.txtToTime_000.Location = New System.Drawing.Point(227, 51)
		Me.txtToTime_000.Mask = "##:## ??"
		Me.txtToTime_000.Name = "txtToTime_000"
		Me.txtToTime_000.ResetOnPrompt = False
		Me.txtToTime_000.ResetOnSpace = False
		Me.txtToTime_000.Size = New System.Drawing.Size(59, 14)
		Me.txtToTime_000.TabIndex = 26
		Me.txtToTime_000.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtToTime_000.Visible = False
		'
		'txtFromTime_000
		'
		Me.txtFromTime_000.AllowPromptAsInput = False
		Me.txtFromTime_000.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbBSNone
		Me.txtFromTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFromTime_000.Format = "hh:mm AM/PM"
		Me.txtFromTime_000.HideSelection = False
		Me.txtFromTime_000.Location = New System.Drawing.Point(139, 51)
		Me.txtFromTime_000.Mask = "##:## ??"
		Me.txtFromTime_000.Name = "txtFromTime_000"
		Me.txtFromTime_000.ResetOnPrompt = False
		Me.txtFromTime_000.ResetOnSpace = False
		Me.txtFromTime_000.Size = New System.Drawing.Size(59, 14)
		Me.txtFromTime_000.TabIndex = 27
		Me.txtFromTime_000.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
		Me.txtFromTime_000.Visible = False
		'
		'cmbFromTime_000
		'
		Me.cmbFromTime_000.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFromTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFromTime_000.ItemDataValues = resources.GetString("cmbFromTime_000.ItemDataValues")
		Me.cmbFromTime_000.Location = New System.Drawing.Point(136, 48)
		Me.cmbFromTime_000.Name = "cmbFromTime_000"
		Me.cmbFromTime_000.Size = New System.Drawing.Size(81, 21)
		Me.cmbFromTime_000.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbFromTime_000.TabIndex = 29
		Me.cmbFromTime_000.TabStop = False
		Me.cmbFromTime_000.Visible = False
		'
		'cmbToTime_000
		'
		Me.cmbToTime_000.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbToTime_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbToTime_000.ItemDataValues = resources.GetString("cmbToTime_000.ItemDataValues")
		Me.cmbToTime_000.Location = New System.Drawing.Point(224, 48)
		Me.cmbToTime_000.Name = "cmbToTime_000"
		Me.cmbToTime_000.Size = New System.Drawing.Size(81, 21)
		Me.cmbToTime_000.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbToTime_000.TabIndex = 30
		Me.cmbToTime_000.TabStop = False
		Me.cmbToTime_000.Visible = False
		'
		'cmbFromTime_001
		'
		Me.cmbFromTime_001.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFromTime_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFromTime_001.ItemDataValues = resources.GetString("cmbFromTime_001.ItemDataValues")
		Me.cmbFromTime_001.Location = New System.Drawing.Point(136, 80)
		Me.cmbFromTime_001.Name = "cmbFromTime_001"
		Me.cmbFromTime_001.Size = New System.Drawing.Size(81, 21)
		Me.cmbFromTime_001.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbFromTime_001.TabIndex = 32
		Me.cmbFromTime_001.TabStop = False
		Me.cmbFromTime_001.Visible = False
		'
		'cmbToTime_001
		'
		Me.cmbToTime_001.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbToTime_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbToTime_001.ItemDataValues = resources.GetString("cmbToTime_001.ItemDataValues")
		Me.cmbToTime_001.Location = New System.Drawing.Point(224, 80)
		Me.cmbToTime_001.Name = "cmbToTime_001"
		Me.cmbToTime_001.Size = New System.Drawing.Size(81, 21)
		Me.cmbToTime_001.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbToTime_001.TabIndex = 33
		Me.cmbToTime_001.TabStop = False
		Me.cmbToTime_001.Visible = False
		'
		'cmbFromTime_002
		'
		Me.cmbFromTime_002.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFromTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFromTime_002.ItemDataValues = resources.GetString("cmbFromTime_002.ItemDataValues")
		Me.cmbFromTime_002.Location = New System.Drawing.Point(136, 112)
		Me.cmbFromTime_002.Name = "cmbFromTime_002"
		Me.cmbFromTime_002.Size = New System.Drawing.Size(81, 21)
		Me.cmbFromTime_002.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbFromTime_002.TabIndex = 35
		Me.cmbFromTime_002.TabStop = False
		Me.cmbFromTime_002.Visible = False
		'
		'cmbToTime_002
		'
		Me.cmbToTime_002.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbToTime_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbToTime_002.ItemDataValues = resources.GetString("cmbToTime_002.ItemDataValues")
		Me.cmbToTime_002.Location = New System.Drawing.Point(224, 112)
		Me.cmbToTime_002.Name = "cmbToTime_002"
		Me.cmbToTime_002.Size = New System.Drawing.Size(81, 21)
		Me.cmbToTime_002.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbToTime_002.TabIndex = 36
		Me.cmbToTime_002.TabStop = False
		Me.cmbToTime_002.Visible = False
		'
		'cmbFromTime_003
		'
		Me.cmbFromTime_003.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFromTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFromTime_003.ItemDataValues = resources.GetString("cmbFromTime_003.ItemDataValues")
		Me.cmbFromTime_003.Location = New System.Drawing.Point(136, 144)
		Me.cmbFromTime_003.Name = "cmbFromTime_003"
		Me.cmbFromTime_003.Size = New System.Drawing.Size(81, 21)
		Me.cmbFromTime_003.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbFromTime_003.TabIndex = 38
		Me.cmbFromTime_003.TabStop = False
		Me.cmbFromTime_003.Visible = False
		'
		'cmbToTime_004
		'
		Me.cmbToTime_004.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbToTime_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbToTime_004.ItemDataValues = resources.GetString("cmbToTime_004.ItemDataValues")
		Me.cmbToTime_004.Location = New System.Drawing.Point(224, 176)
		Me.cmbToTime_004.Name = "cmbToTime_004"
		Me.cmbToTime_004.Size = New System.Drawing.Size(81, 21)
		Me.cmbToTime_004.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbToTime_004.TabIndex = 14
		Me.cmbToTime_004.TabStop = False
		Me.cmbToTime_004.Visible = False
		'
		'cmbToTime_003
		'
		Me.cmbToTime_003.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbToTime_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbToTime_003.ItemDataValues = resources.GetString("cmbToTime_003.ItemDataValues")
		Me.cmbToTime_003.Location = New System.Drawing.Point(224, 144)
		Me.cmbToTime_003.Name = "cmbToTime_003"
		Me.cmbToTime_003.Size = New System.Drawing.Size(81, 21)
		Me.cmbToTime_003.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbToTime_003.TabIndex = 39
		Me.cmbToTime_003.TabStop = False
		Me.cmbToTime_003.Visible = False
		'
		'cmbFromTime_004
		'
		Me.cmbFromTime_004.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFromTime_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFromTime_004.ItemDataValues = resources.GetString("cmbFromTime_004.ItemDataValues")
		Me.cmbFromTime_004.Location = New System.Drawing.Point(136, 176)
		Me.cmbFromTime_004.Name = "cmbFromTime_004"
		Me.cmbFromTime_004.Size = New System.Drawing.Size(81, 21)
		Me.cmbFromTime_004.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbFromTime_004.TabIndex = 41
		Me.cmbFromTime_004.TabStop = False
		Me.cmbFromTime_004.Visible = False
		'
		'cmbFromTime_005
		'
		Me.cmbFromTime_005.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFromTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFromTime_005.ItemDataValues = resources.GetString("cmbFromTime_005.ItemDataValues")
		Me.cmbFromTime_005.Location = New System.Drawing.Point(136, 208)
		Me.cmbFromTime_005.Name = "cmbFromTime_005"
		Me.cmbFromTime_005.Size = New System.Drawing.Size(81, 21)
		Me.cmbFromTime_005.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbFromTime_005.TabIndex = 43
		Me.cmbFromTime_005.TabStop = False
		Me.cmbFromTime_005.Visible = False
		'
		'cmbToTime_005
		'
		Me.cmbToTime_005.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbToTime_005.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbToTime_005.ItemDataValues = resources.GetString("cmbToTime_005.ItemDataValues")
		Me.cmbToTime_005.Location = New System.Drawing.Point(224, 208)
		Me.cmbToTime_005.Name = "cmbToTime_005"
		Me.cmbToTime_005.Size = New System.Drawing.Size(81, 21)
		Me.cmbToTime_005.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbToTime_005.TabIndex = 44
		Me.cmbToTime_005.TabStop = False
		Me.cmbToTime_005.Visible = False
		'
		'cmbFromTime_006
		'
		Me.cmbFromTime_006.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbFromTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbFromTime_006.ItemDataValues = resources.GetString("cmbFromTime_006.ItemDataValues")
		Me.cmbFromTime_006.Location = New System.Drawing.Point(136, 240)
		Me.cmbFromTime_006.Name = "cmbFromTime_006"
		Me.cmbFromTime_006.Size = New System.Drawing.Size(81, 21)
		Me.cmbFromTime_006.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbFromTime_006.TabIndex = 46
		Me.cmbFromTime_006.TabStop = False
		Me.cmbFromTime_006.Visible = False
		'
		'cmbToTime_006
		'
		Me.cmbToTime_006.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbToTime_006.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbToTime_006.ItemDataValues = resources.GetString("cmbToTime_006.ItemDataValues")
		Me.cmbToTime_006.Location = New System.Drawing.Point(224, 240)
		Me.cmbToTime_006.Name = "cmbToTime_006"
		Me.cmbToTime_006.Size = New System.Drawing.Size(81, 21)
		Me.cmbToTime_006.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
		Me.cmbToTime_006.TabIndex = 47
		Me.cmbToTime_006.TabStop = False
		Me.cmbToTime_006.Visible = False
		'
		'Label15
		'
		Me.Label15.BackColor = System.Drawing.SystemColors.Control
		Me.Label15.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label15.Location = New System.Drawing.Point(12, 16)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(101, 29)
		Me.Label15.TabIndex = 65
		Me.Label15.Text = "Available These Times"
		Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label16
		'
		Me.Label16.BackColor = System.Drawing.SystemColors.Control
		Me.Label16.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label16.Location = New System.Drawing.Point(136, 24)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(81, 17)
		Me.Label16.TabIndex = 64
		Me.Label16.Text = "From"
		Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label17
		'
		Me.Label17.BackColor = System.Drawing.SystemColors.Control
		Me.Label17.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label17.Location = New System.Drawing.Point(224, 24)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(81, 17)
		Me.Label17.TabIndex = 63
		Me.Label17.Text = "To"
		Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNotAvail_006
		'
		Me.lblNotAvail_006.BackColor = System.Drawing.SystemColors.Control
		Me.lblNotAvail_006.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNotAvail_006.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotAvail_006.Location = New System.Drawing.Point(136, 240)
		Me.lblNotAvail_006.Name = "lblNotAvail_006"
		Me.lblNotAvail_006.Size = New System.Drawing.Size(169, 25)
		Me.lblNotAvail_006.TabIndex = 62
		Me.lblNotAvail_006.Text = "Available All Day"
		Me.lblNotAvail_006.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNotAvail_001
		'
		Me.lblNotAvail_001.BackColor = System.Drawing.SystemColors.Control
		Me.lblNotAvail_001.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNotAvail_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotAvail_001.Location = New System.Drawing.Point(136, 80)
		Me.lblNotAvail_001.Name = "lblNotAvail_001"
		Me.lblNotAvail_001.Size = New System.Drawing.Size(169, 25)
		Me.lblNotAvail_001.TabIndex = 61
		Me.lblNotAvail_001.Text = "Available All Day"
		Me.lblNotAvail_001.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNotAvail_002
		'
		Me.lblNotAvail_002.BackColor = System.Drawing.SystemColors.Control
		Me.lblNotAvail_002.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNotAvail_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotAvail_002.Location = New System.Drawing.Point(136, 112)
		Me.lblNotAvail_002.Name = "lblNotAvail_002"
		Me.lblNotAvail_002.Size = New System.Drawing.Size(169, 25)
		Me.lblNotAvail_002.TabIndex = 60
		Me.lblNotAvail_002.Text = "Available All Day"
		Me.lblNotAvail_002.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNotAvail_003
		'
		Me.lblNotAvail_003.BackColor = System.Drawing.SystemColors.Control
		Me.lblNotAvail_003.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNotAvail_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotAvail_003.Location = New System.Drawing.Point(136, 144)
		Me.lblNotAvail_003.Name = "lblNotAvail_003"
		Me.lblNotAvail_003.Size = New System.Drawing.Size(169, 25)
		Me.lblNotAvail_003.TabIndex = 59
		Me.lblNotAvail_003.Text = "Available All Day"
		Me.lblNotAvail_003.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNotAvail_004
		'
		Me.lblNotAvail_004.BackColor = System.Drawing.SystemColors.Control
		Me.lblNotAvail_004.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNotAvail_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotAvail_004.Location = New System.Drawing.Point(136, 176)
		Me.lblNotAvail_004.Name = "lblNotAvail_004"
		Me.lblNotAvail_004.Size = New System.Drawing.Size(169, 25)
		Me.lblNotAvail_004.TabIndex = 58
		Me.lblNotAvail_004.Text = "Available All Day"
		Me.lblNotAvail_004.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNotAvail_005
		'
		Me.lblNotAvail_005.BackColor = System.Drawing.SystemColors.Control
		Me.lblNotAvail_005.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNotAvail_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotAvail_005.Location = New System.Drawing.Point(136, 208)
		Me.lblNotAvail_005.Name = "lblNotAvail_005"
		Me.lblNotAvail_005.Size = New System.Drawing.Size(169, 25)
		Me.lblNotAvail_005.TabIndex = 57
		Me.lblNotAvail_005.Text = "Available All Day"
		Me.lblNotAvail_005.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNotAvail_000
		'
		Me.lblNotAvail_000.BackColor = System.Drawing.SystemColors.Control
		Me.lblNotAvail_000.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNotAvail_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNotAvail_000.Location = New System.Drawing.Point(136, 48)
		Me.lblNotAvail_000.Name = "lblNotAvail_000"
		Me.lblNotAvail_000.Size = New System.Drawing.Size(169, 25)
		Me.lblNotAvail_000.TabIndex = 56
		Me.lblNotAvail_000.Text = "Available All Day"
		Me.lblNotAvail_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblDayAfter_000
		'
		Me.lblDayAfter_000.BackColor = System.Drawing.SystemColors.Control
		Me.lblDayAfter_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDayAfter_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDayAfter_000.Location = New System.Drawing.Point(304, 51)
		Me.lblDayAfter_000.Name = "lblDayAfter_000"
		Me.lblDayAfter_000.Size = New System.Drawing.Size(41, 17)
		Me.lblDayAfter_000.TabIndex = 55
		Me.lblDayAfter_000.Text = "(MON)"
		Me.lblDayAfter_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblDayAfter_000.Visible = False
		'
		'lblDayAfter_001
		'
		Me.lblDayAfter_001.BackColor = System.Drawing.SystemColors.Control
		Me.lblDayAfter_001.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDayAfter_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDayAfter_001.Location = New System.Drawing.Point(304, 83)
		Me.lblDayAfter_001.Name = "lblDayAfter_001"
		Me.lblDayAfter_001.Size = New System.Drawing.Size(41, 17)
		Me.lblDayAfter_001.TabIndex = 54
		Me.lblDayAfter_001.Text = "(TUE)"
		Me.lblDayAfter_001.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblDayAfter_001.Visible = False
		'
		'lblDayAfter_002
		'
		Me.lblDayAfter_002.BackColor = System.Drawing.SystemColors.Control
		Me.lblDayAfter_002.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDayAfter_002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDayAfter_002.Location = New System.Drawing.Point(304, 115)
		Me.lblDayAfter_002.Name = "lblDayAfter_002"
		Me.lblDayAfter_002.Size = New System.Drawing.Size(41, 17)
		Me.lblDayAfter_002.TabIndex = 53
		Me.lblDayAfter_002.Text = "(WED)"
		Me.lblDayAfter_002.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblDayAfter_002.Visible = False
		'
		'lblDayAfter_003
		'
		Me.lblDayAfter_003.BackColor = System.Drawing.SystemColors.Control
		Me.lblDayAfter_003.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDayAfter_003.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDayAfter_003.Location = New System.Drawing.Point(304, 147)
		Me.lblDayAfter_003.Name = "lblDayAfter_003"
		Me.lblDayAfter_003.Size = New System.Drawing.Size(41, 17)
		Me.lblDayAfter_003.TabIndex = 52
		Me.lblDayAfter_003.Text = "(THU)"
		Me.lblDayAfter_003.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblDayAfter_003.Visible = False
		'
		'lblDayAfter_004
		'
		Me.lblDayAfter_004.BackColor = System.Drawing.SystemColors.Control
		Me.lblDayAfter_004.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDayAfter_004.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDayAfter_004.Location = New System.Drawing.Point(304, 180)
		Me.lblDayAfter_004.Name = "lblDayAfter_004"
		Me.lblDayAfter_004.Size = New System.Drawing.Size(41, 17)
		Me.lblDayAfter_004.TabIndex = 51
		Me.lblDayAfter_004.Text = "(FRI)"
		Me.lblDayAfter_004.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblDayAfter_004.Visible = False
		'
		'lblDayAfter_005
		'
		Me.lblDayAfter_005.BackColor = System.Drawing.SystemColors.Control
		Me.lblDayAfter_005.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDayAfter_005.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDayAfter_005.Location = New System.Drawing.Point(306, 211)
		Me.lblDayAfter_005.Name = "lblDayAfter_005"
		Me.lblDayAfter_005.Size = New System.Drawing.Size(41, 17)
		Me.lblDayAfter_005.TabIndex = 50
		Me.lblDayAfter_005.Text = "(SAT)"
		Me.lblDayAfter_005.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblDayAfter_005.Visible = False
		'
		'lblDayAfter_006
		'
		Me.lblDayAfter_006.BackColor = System.Drawing.SystemColors.Control
		Me.lblDayAfter_006.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDayAfter_006.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDayAfter_006.Location = New System.Drawing.Point(304, 243)
		Me.lblDayAfter_006.Name = "lblDayAfter_006"
		Me.lblDayAfter_006.Size = New System.Drawing.Size(41, 17)
		Me.lblDayAfter_006.TabIndex = 49
		Me.lblDayAfter_006.Text = "(SUN)"
		Me.lblDayAfter_006.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblDayAfter_006.Visible = False
		'
		'Label1_000
		'
		Me.Label1_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label1_000.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_000.Location = New System.Drawing.Point(330, 14)
		Me.Label1_000.Name = "Label1_000"
		Me.Label1_000.Size = New System.Drawing.Size(81, 31)
		Me.Label1_000.TabIndex = 48
		Me.Label1_000.Text = "Available All Day"
		Me.Label1_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'fraAvail_ShapeContainer
		'
		Me.fraAvail_ShapeContainer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAvail_ShapeContainer.Location = New System.Drawing.Point(3, 16)
		Me.fraAvail_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
		Me.fraAvail_ShapeContainer.Name = "fraAvail_ShapeContainer"
		Me.fraAvail_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line5, Me.Line8, Me.Line9, Me.Line10, Me.Line11, Me.Line12})
		Me.fraAvail_ShapeContainer.Size = New System.Drawing.Size(411, 280)
		Me.fraAvail_ShapeContainer.TabIndex = 66
		Me.fraAvail_ShapeContainer.TabStop = False
		'
		'Line5
		'
		Me.Line5.BorderColor = System.Drawing.Color.Gray
		Me.Line5.Name = "Line5"
		Me.Line5.X1_ = 16
		Me.Line5.X2_ = 376
		Me.Line5.Y1_ = 188
		Me.Line5.Y2_ = 188
		'
		'Line8
		'
		Me.Line8.BorderColor = System.Drawing.Color.Gray
		Me.Line8.Name = "Line8"
		Me.Line8.X1_ = 16
		Me.Line8.X2_ = 376
		Me.Line8.Y1_ = 220
		Me.Line8.Y2_ = 220
		'
		'Line9
		'
		Me.Line9.BorderColor = System.Drawing.Color.Gray
		Me.Line9.Name = "Line9"
		Me.Line9.X1_ = 16
		Me.Line9.X2_ = 376
		Me.Line9.Y1_ = 156
		Me.Line9.Y2_ = 156
		'
		'Line10
		'
		Me.Line10.BorderColor = System.Drawing.Color.Gray
		Me.Line10.Name = "Line10"
		Me.Line10.X1_ = 16
		Me.Line10.X2_ = 376
		Me.Line10.Y1_ = 124
		Me.Line10.Y2_ = 124
		'
		'Line11
		'
		Me.Line11.BorderColor = System.Drawing.Color.Gray
		Me.Line11.Name = "Line11"
		Me.Line11.X1_ = 16
		Me.Line11.X2_ = 376
		Me.Line11.Y1_ = 92
		Me.Line11.Y2_ = 92
		'
		'Line12
		'
		Me.Line12.BorderColor = System.Drawing.Color.Gray
		Me.Line12.Name = "Line12"
		Me.Line12.X1_ = 16
		Me.Line12.X2_ = 376
		Me.Line12.Y1_ = 60
		Me.Line12.Y2_ = 60
		'
		'cmdAvail
		'
		Me.cmdAvail.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAvail.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAvail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAvail.Location = New System.Drawing.Point(642, 167)
		Me.cmdAvail.Name = "cmdAvail"
		Me.cmdAvail.Size = New System.Drawing.Size(87, 37)
		Me.cmdAvail.TabIndex = 68
		Me.cmdAvail.Text = "Modify Availability"
		Me.cmdAvail.UseVisualStyleBackColor = False
		'
		'fraRcvNotifyType
		'
		Me.fraRcvNotifyType.BackColor = System.Drawing.SystemColors.Control
		Me.fraRcvNotifyType.Controls.Add(Me.spinDaysNotice)
		Me.fraRcvNotifyType.Controls.Add(Me.chkUnaccountedFor)
		Me.fraRcvNotifyType.Controls.Add(Me.lblDaysNotice)
		Me.fraRcvNotifyType.Controls.Add(Me.chkUnusualNarcUse)
		Me.fraRcvNotifyType.Controls.Add(Me.chkExpiredNarcs)
		Me.fraRcvNotifyType.Controls.Add(Me.chkWantEFI)
		Me.fraRcvNotifyType.Controls.Add(Me.chkWantNetwork)
		Me.fraRcvNotifyType.Controls.Add(Me.chkWantBattery)
		Me.fraRcvNotifyType.Controls.Add(Me.chkWantDoor)
		Me.fraRcvNotifyType.Controls.Add(Me.chkWantTemp)
		Me.fraRcvNotifyType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraRcvNotifyType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraRcvNotifyType.Location = New System.Drawing.Point(4, 419)
		Me.fraRcvNotifyType.Name = "fraRcvNotifyType"
		Me.fraRcvNotifyType.Size = New System.Drawing.Size(457, 123)
		Me.fraRcvNotifyType.TabIndex = 90
		Me.fraRcvNotifyType.TabStop = False
		Me.fraRcvNotifyType.Text = "Notifications Desired"
		'
		'spinDaysNotice
		'
		Me.spinDaysNotice.EditValue = New Decimal(New Integer() {5, 0, 0, 0})
		Me.spinDaysNotice.Location = New System.Drawing.Point(322, 12)
		Me.spinDaysNotice.Name = "spinDaysNotice"
		Me.spinDaysNotice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.spinDaysNotice.Properties.IsFloatValue = False
		Me.spinDaysNotice.Properties.Mask.EditMask = "D2"
		Me.spinDaysNotice.Properties.Mask.UseMaskAsDisplayFormat = True
		Me.spinDaysNotice.Properties.MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
		Me.spinDaysNotice.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
		Me.spinDaysNotice.Size = New System.Drawing.Size(36, 20)
		Me.spinDaysNotice.TabIndex = 128
		'
		'chkUnaccountedFor
		'
		Me.chkUnaccountedFor.BackColor = System.Drawing.SystemColors.Control
		Me.chkUnaccountedFor.Checked = True
		Me.chkUnaccountedFor.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkUnaccountedFor.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkUnaccountedFor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkUnaccountedFor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkUnaccountedFor.Location = New System.Drawing.Point(224, 86)
		Me.chkUnaccountedFor.Name = "chkUnaccountedFor"
		Me.chkUnaccountedFor.Size = New System.Drawing.Size(233, 16)
		Me.chkUnaccountedFor.TabIndex = 127
		Me.chkUnaccountedFor.Text = "Narcs Unaccounted For"
		Me.chkUnaccountedFor.UseVisualStyleBackColor = False
		Me.chkUnaccountedFor.Visible = False
		'
		'lblDaysNotice
		'
		Me.lblDaysNotice.Location = New System.Drawing.Point(361, 15)
		Me.lblDaysNotice.Name = "lblDaysNotice"
		Me.lblDaysNotice.Size = New System.Drawing.Size(70, 13)
		Me.lblDaysNotice.TabIndex = 126
		Me.lblDaysNotice.Text = "Days of Notice"
		Me.lblDaysNotice.Visible = False
		'
		'chkUnusualNarcUse
		'
		Me.chkUnusualNarcUse.BackColor = System.Drawing.SystemColors.Control
		Me.chkUnusualNarcUse.Checked = True
		Me.chkUnusualNarcUse.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkUnusualNarcUse.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkUnusualNarcUse.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkUnusualNarcUse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkUnusualNarcUse.Location = New System.Drawing.Point(224, 63)
		Me.chkUnusualNarcUse.Name = "chkUnusualNarcUse"
		Me.chkUnusualNarcUse.Size = New System.Drawing.Size(233, 17)
		Me.chkUnusualNarcUse.TabIndex = 124
		Me.chkUnusualNarcUse.Text = "Unusual Narc Use"
		Me.chkUnusualNarcUse.UseVisualStyleBackColor = False
		Me.chkUnusualNarcUse.Visible = False
		'
		'chkExpiredNarcs
		'
		Me.chkExpiredNarcs.BackColor = System.Drawing.SystemColors.Control
		Me.chkExpiredNarcs.Checked = True
		Me.chkExpiredNarcs.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkExpiredNarcs.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkExpiredNarcs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkExpiredNarcs.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkExpiredNarcs.Location = New System.Drawing.Point(224, 15)
		Me.chkExpiredNarcs.Name = "chkExpiredNarcs"
		Me.chkExpiredNarcs.Size = New System.Drawing.Size(101, 14)
		Me.chkExpiredNarcs.TabIndex = 123
		Me.chkExpiredNarcs.Text = "Expired Narcs:"
		Me.chkExpiredNarcs.UseVisualStyleBackColor = False
		Me.chkExpiredNarcs.Visible = False
		'
		'chkWantEFI
		'
		Me.chkWantEFI.BackColor = System.Drawing.SystemColors.Control
		Me.chkWantEFI.Checked = True
		Me.chkWantEFI.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkWantEFI.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkWantEFI.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWantEFI.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWantEFI.Location = New System.Drawing.Point(224, 32)
		Me.chkWantEFI.Name = "chkWantEFI"
		Me.chkWantEFI.Size = New System.Drawing.Size(233, 25)
		Me.chkWantEFI.TabIndex = 122
		Me.chkWantEFI.Text = "Employee File Import Issue"
		Me.ToolTip1.SetToolTip(Me.chkWantEFI, "Responder Level and Lock Assignment  irrelevant to EFI Issue notification")
		Me.chkWantEFI.UseVisualStyleBackColor = False
		'
		'chkWantNetwork
		'
		Me.chkWantNetwork.BackColor = System.Drawing.SystemColors.Control
		Me.chkWantNetwork.Checked = True
		Me.chkWantNetwork.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkWantNetwork.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkWantNetwork.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWantNetwork.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWantNetwork.Location = New System.Drawing.Point(114, 48)
		Me.chkWantNetwork.Name = "chkWantNetwork"
		Me.chkWantNetwork.Size = New System.Drawing.Size(87, 14)
		Me.chkWantNetwork.TabIndex = 94
		Me.chkWantNetwork.Text = "No Network"
		Me.chkWantNetwork.UseVisualStyleBackColor = False
		'
		'chkWantBattery
		'
		Me.chkWantBattery.BackColor = System.Drawing.SystemColors.Control
		Me.chkWantBattery.Checked = True
		Me.chkWantBattery.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkWantBattery.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkWantBattery.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWantBattery.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWantBattery.Location = New System.Drawing.Point(11, 48)
		Me.chkWantBattery.Name = "chkWantBattery"
		Me.chkWantBattery.Size = New System.Drawing.Size(61, 14)
		Me.chkWantBattery.TabIndex = 93
		Me.chkWantBattery.Text = "Battery"
		Me.chkWantBattery.UseVisualStyleBackColor = False
		'
		'chkWantDoor
		'
		Me.chkWantDoor.BackColor = System.Drawing.SystemColors.Control
		Me.chkWantDoor.Checked = True
		Me.chkWantDoor.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkWantDoor.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkWantDoor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWantDoor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWantDoor.Location = New System.Drawing.Point(114, 26)
		Me.chkWantDoor.Name = "chkWantDoor"
		Me.chkWantDoor.Size = New System.Drawing.Size(101, 14)
		Me.chkWantDoor.TabIndex = 92
		Me.chkWantDoor.Text = "Break in / Ajar"
		Me.chkWantDoor.UseVisualStyleBackColor = False
		'
		'chkWantTemp
		'
		Me.chkWantTemp.BackColor = System.Drawing.SystemColors.Control
		Me.chkWantTemp.Checked = True
		Me.chkWantTemp.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkWantTemp.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkWantTemp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWantTemp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWantTemp.Location = New System.Drawing.Point(11, 26)
		Me.chkWantTemp.Name = "chkWantTemp"
		Me.chkWantTemp.Size = New System.Drawing.Size(95, 14)
		Me.chkWantTemp.TabIndex = 91
		Me.chkWantTemp.Text = "Temperature"
		Me.chkWantTemp.UseVisualStyleBackColor = False
		'
		'Label1_006
		'
		Me.Label1_006.AutoSize = True
		Me.Label1_006.BackColor = System.Drawing.SystemColors.Control
		Me.Label1_006.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1_006.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1_006.Location = New System.Drawing.Point(38, 15)
		Me.Label1_006.Name = "Label1_006"
		Me.Label1_006.Size = New System.Drawing.Size(102, 14)
		Me.Label1_006.TabIndex = 72
		Me.Label1_006.Text = "Responder Name"
		Me.Label1_006.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label2_000
		'
		Me.Label2_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label2_000.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2_000.Location = New System.Drawing.Point(586, 51)
		Me.Label2_000.Name = "Label2_000"
		Me.Label2_000.Size = New System.Drawing.Size(195, 25)
		Me.Label2_000.TabIndex = 71
		Me.Label2_000.Text = "Notification Availability"
		Me.Label2_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label3_000
		'
		Me.Label3_000.BackColor = System.Drawing.SystemColors.Control
		Me.Label3_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3_000.Location = New System.Drawing.Point(498, 439)
		Me.Label3_000.Name = "Label3_000"
		Me.Label3_000.Size = New System.Drawing.Size(47, 15)
		Me.Label3_000.TabIndex = 70
		Me.Label3_000.Text = "Notes:"
		'
		'lbl247
		'
		Me.lbl247.BackColor = System.Drawing.SystemColors.Control
		Me.lbl247.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl247.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbl247.Location = New System.Drawing.Point(570, 119)
		Me.lbl247.Name = "lbl247"
		Me.lbl247.Size = New System.Drawing.Size(227, 37)
		Me.lbl247.TabIndex = 69
		Me.lbl247.Text = "This Responder is currently set for 24/7 notification availability."
		Me.lbl247.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'SSTab1_TabPage0_ShapeContainer
		'
		Me.SSTab1_TabPage0_ShapeContainer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage0_ShapeContainer.Location = New System.Drawing.Point(0, 0)
		Me.SSTab1_TabPage0_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
		Me.SSTab1_TabPage0_ShapeContainer.Name = "SSTab1_TabPage0_ShapeContainer"
		Me.SSTab1_TabPage0_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
		Me.SSTab1_TabPage0_ShapeContainer.Size = New System.Drawing.Size(901, 602)
		Me.SSTab1_TabPage0_ShapeContainer.TabIndex = 97
		Me.SSTab1_TabPage0_ShapeContainer.TabStop = False
		'
		'Line1
		'
		Me.Line1.Name = "Line1"
		Me.Line1.X1_ = 468
		Me.Line1.X2_ = 468
		Me.Line1.Y1_ = 5
		Me.Line1.Y2_ = 549
		'
		'SSTab1_TabPage1
		'
		Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage1.Controls.Add(Me.fraLockRecipAssign)
		Me.SSTab1_TabPage1.Controls.Add(Me.cmdReturn)
		Me.SSTab1_TabPage1.Controls.Add(Me.optLockRecip_000)
		Me.SSTab1_TabPage1.Controls.Add(Me.optLockRecip_001)
		Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 26)
		Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
		Me.SSTab1_TabPage1.Size = New System.Drawing.Size(901, 602)
		Me.SSTab1_TabPage1.TabIndex = 1
		Me.SSTab1_TabPage1.Text = "Responder Lock Assignments"
		'
		'fraLockRecipAssign
		'
		Me.fraLockRecipAssign.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb3D
		Me.fraLockRecipAssign.BackColor = System.Drawing.SystemColors.Control
		Me.fraLockRecipAssign.Controls.Add(Me.cmdAddLockRecip)
		Me.fraLockRecipAssign.Controls.Add(Me.cmdAddAll)
		Me.fraLockRecipAssign.Controls.Add(Me.cmdRemoveLockRecip)
		Me.fraLockRecipAssign.Controls.Add(Me.cmdRemoveAll)
		Me.fraLockRecipAssign.Controls.Add(Me.lvAlert)
		Me.fraLockRecipAssign.Controls.Add(Me.lvNoAlert)
		Me.fraLockRecipAssign.Controls.Add(Me.lvLeft)
		Me.fraLockRecipAssign.Controls.Add(Me.lblParenNote)
		Me.fraLockRecipAssign.Controls.Add(Me.Label6)
		Me.fraLockRecipAssign.Controls.Add(Me.lblLHList)
		Me.fraLockRecipAssign.Controls.Add(Me.lblNoAlert)
		Me.fraLockRecipAssign.Controls.Add(Me.lblAlert)
		Me.fraLockRecipAssign.Controls.Add(Me.lvAlert_Control)
		Me.fraLockRecipAssign.Controls.Add(Me.lvNoAlert_Control)
		Me.fraLockRecipAssign.Controls.Add(Me.lvLeft_Control)
		Me.fraLockRecipAssign.Controls.Add(Me.fraLockRecipAssign_ShapeContainer)
		Me.fraLockRecipAssign.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraLockRecipAssign.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraLockRecipAssign.Location = New System.Drawing.Point(8, 9)
		Me.fraLockRecipAssign.Name = "fraLockRecipAssign"
		Me.fraLockRecipAssign.Size = New System.Drawing.Size(883, 481)
		Me.fraLockRecipAssign.TabIndex = 73
		'
		'cmdAddLockRecip
		'
		Me.cmdAddLockRecip.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddLockRecip.CausesValidation = False
		Me.cmdAddLockRecip.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddLockRecip.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddLockRecip.Location = New System.Drawing.Point(498, 64)
		Me.cmdAddLockRecip.Name = "cmdAddLockRecip"
		Me.cmdAddLockRecip.Size = New System.Drawing.Size(41, 25)
		Me.cmdAddLockRecip.TabIndex = 77
		Me.cmdAddLockRecip.Text = ">"
		Me.ToolTip1.SetToolTip(Me.cmdAddLockRecip, "Add Selected")
		Me.cmdAddLockRecip.UseVisualStyleBackColor = False
		'
		'cmdAddAll
		'
		Me.cmdAddAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddAll.CausesValidation = False
		Me.cmdAddAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddAll.Location = New System.Drawing.Point(498, 104)
		Me.cmdAddAll.Name = "cmdAddAll"
		Me.cmdAddAll.Size = New System.Drawing.Size(41, 25)
		Me.cmdAddAll.TabIndex = 76
		Me.cmdAddAll.Text = "> >"
		Me.ToolTip1.SetToolTip(Me.cmdAddAll, "Add All")
		Me.cmdAddAll.UseVisualStyleBackColor = False
		'
		'cmdRemoveLockRecip
		'
		Me.cmdRemoveLockRecip.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRemoveLockRecip.CausesValidation = False
		Me.cmdRemoveLockRecip.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRemoveLockRecip.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRemoveLockRecip.Location = New System.Drawing.Point(498, 144)
		Me.cmdRemoveLockRecip.Name = "cmdRemoveLockRecip"
		Me.cmdRemoveLockRecip.Size = New System.Drawing.Size(41, 25)
		Me.cmdRemoveLockRecip.TabIndex = 75
		Me.cmdRemoveLockRecip.Text = "<"
		Me.ToolTip1.SetToolTip(Me.cmdRemoveLockRecip, "Remove Selected")
		Me.cmdRemoveLockRecip.UseVisualStyleBackColor = False
		'
		'cmdRemoveAll
		'
		Me.cmdRemoveAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRemoveAll.CausesValidation = False
		Me.cmdRemoveAll.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRemoveAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRemoveAll.Location = New System.Drawing.Point(498, 184)
		Me.cmdRemoveAll.Name = "cmdRemoveAll"
		Me.cmdRemoveAll.Size = New System.Drawing.Size(41, 25)
		Me.cmdRemoveAll.TabIndex = 74
		Me.cmdRemoveAll.Text = "< <"
		Me.ToolTip1.SetToolTip(Me.cmdRemoveAll, "Remove All")
		Me.cmdRemoveAll.UseVisualStyleBackColor = False
		'
		'lvAlert
		'
		Me.lvAlert.ListView = Me.lvAlert_Control
		Me.lvAlert.Location = New System.Drawing.Point(556, 56)
		Me.lvAlert.Name = "lvAlert"
		Me.lvAlert.Size = New System.Drawing.Size(2, 2)
		Me.lvAlert.SmallIcons = Me.imgLstRecip
		'
		'lvAlert_Control
		'
		Me.lvAlert_Control.Alignment = System.Windows.Forms.ListViewAlignment.Default
		Me.lvAlert_Control.BackColor = System.Drawing.SystemColors.Window
		Me.lvAlert_Control.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.lvAlert_Control.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvAlert_Column1, Me.lvAlert_Column2})
		Me.lvAlert_Control.Cursor = System.Windows.Forms.Cursors.Default
		Me.lvAlert_Control.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lvAlert_Control.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvAlert_Control.FullRowSelect = True
		Me.lvAlert_Control.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.lvAlert_Control.HideSelection = False
		Me.lvAlert_Control.LabelWrap = False
		Me.lvAlert_Control.Location = New System.Drawing.Point(556, 56)
		Me.lvAlert_Control.Name = "lvAlert_Control"
		Me.lvAlert_Control.ShowItemToolTips = True
		Me.lvAlert_Control.Size = New System.Drawing.Size(189, 371)
		Me.lvAlert_Control.SmallImageList = Me.imgLstRecip.ImageList
		Me.lvAlert_Control.TabIndex = 78
		Me.lvAlert_Control.UseCompatibleStateImageBehavior = False
		Me.lvAlert_Control.View = System.Windows.Forms.View.Details
		'
		'lvAlert_Column1
		'
		Me.lvAlert_Column1.Name = "lvAlert_Column1"
		Me.lvAlert_Column1.Width = 147
		'
		'lvAlert_Column2
		'
		Me.lvAlert_Column2.Name = "lvAlert_Column2"
		Me.lvAlert_Column2.Width = 0
		'
		'lvNoAlert
		'
		Me.lvNoAlert.ListView = Me.lvNoAlert_Control
		Me.lvNoAlert.Location = New System.Drawing.Point(292, 56)
		Me.lvNoAlert.Name = "lvNoAlert"
		Me.lvNoAlert.Size = New System.Drawing.Size(2, 2)
		Me.lvNoAlert.SmallIcons = Me.imgLstRecip
		'
		'lvNoAlert_Control
		'
		Me.lvNoAlert_Control.Alignment = System.Windows.Forms.ListViewAlignment.Default
		Me.lvNoAlert_Control.BackColor = System.Drawing.SystemColors.Window
		Me.lvNoAlert_Control.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.lvNoAlert_Control.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvNoAlert_Column1, Me.lvNoAlert_Column2})
		Me.lvNoAlert_Control.Cursor = System.Windows.Forms.Cursors.Default
		Me.lvNoAlert_Control.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lvNoAlert_Control.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvNoAlert_Control.FullRowSelect = True
		Me.lvNoAlert_Control.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.lvNoAlert_Control.HideSelection = False
		Me.lvNoAlert_Control.LabelWrap = False
		Me.lvNoAlert_Control.Location = New System.Drawing.Point(292, 56)
		Me.lvNoAlert_Control.Name = "lvNoAlert_Control"
		Me.lvNoAlert_Control.ShowItemToolTips = True
		Me.lvNoAlert_Control.Size = New System.Drawing.Size(189, 371)
		Me.lvNoAlert_Control.SmallImageList = Me.imgLstRecip.ImageList
		Me.lvNoAlert_Control.TabIndex = 79
		Me.lvNoAlert_Control.UseCompatibleStateImageBehavior = False
		Me.lvNoAlert_Control.View = System.Windows.Forms.View.Details
		'
		'lvNoAlert_Column1
		'
		Me.lvNoAlert_Column1.Name = "lvNoAlert_Column1"
		Me.lvNoAlert_Column1.Width = 147
		'
		'lvNoAlert_Column2
		'
		Me.lvNoAlert_Column2.Name = "lvNoAlert_Column2"
		Me.lvNoAlert_Column2.Width = 0
		'
		'lvLeft
		'
		Me.lvLeft.ListView = Me.lvLeft_Control
		Me.lvLeft.Location = New System.Drawing.Point(114, 56)
		Me.lvLeft.Name = "lvLeft"
		Me.lvLeft.Size = New System.Drawing.Size(2, 2)
		Me.lvLeft.SmallIcons = Me.imgLstRecip
		'
		'lvLeft_Control
		'
		Me.lvLeft_Control.Alignment = System.Windows.Forms.ListViewAlignment.Default
		Me.lvLeft_Control.BackColor = System.Drawing.SystemColors.Window
		Me.lvLeft_Control.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.lvLeft_Control.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvLeft_Column1, Me.lvLeft_Column2})
		Me.lvLeft_Control.Cursor = System.Windows.Forms.Cursors.Default
		Me.lvLeft_Control.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lvLeft_Control.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvLeft_Control.FullRowSelect = True
		Me.lvLeft_Control.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.lvLeft_Control.HideSelection = False
		Me.lvLeft_Control.LabelWrap = False
		Me.lvLeft_Control.Location = New System.Drawing.Point(114, 56)
		Me.lvLeft_Control.Name = "lvLeft_Control"
		Me.lvLeft_Control.ShowItemToolTips = True
		Me.lvLeft_Control.Size = New System.Drawing.Size(153, 372)
		Me.lvLeft_Control.SmallImageList = Me.imgLstRecip.ImageList
		Me.lvLeft_Control.TabIndex = 121
		Me.lvLeft_Control.UseCompatibleStateImageBehavior = False
		Me.lvLeft_Control.View = System.Windows.Forms.View.Details
		'
		'lvLeft_Column1
		'
		Me.lvLeft_Column1.Name = "lvLeft_Column1"
		Me.lvLeft_Column1.Width = 147
		'
		'lvLeft_Column2
		'
		Me.lvLeft_Column2.Name = "lvLeft_Column2"
		Me.lvLeft_Column2.Width = 0
		'
		'lblParenNote
		'
		Me.lblParenNote.BackColor = System.Drawing.SystemColors.Control
		Me.lblParenNote.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblParenNote.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblParenNote.Location = New System.Drawing.Point(224, 4)
		Me.lblParenNote.Name = "lblParenNote"
		Me.lblParenNote.Size = New System.Drawing.Size(197, 15)
		Me.lblParenNote.TabIndex = 88
		Me.lblParenNote.Text = "(Responder Level is in parenthesis)"
		Me.lblParenNote.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(88, 446)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(731, 27)
		Me.Label6.TabIndex = 87
		Me.Label6.Text = "You cannot remove Global responders in this screen. You must edit a responder in " & _
	"the 'Responder Details' screen and uncheck 'Global Responder' if you wish to remo" & _
	"ve a Global responder from a lock."
		'
		'lblLHList
		'
		Me.lblLHList.BackColor = System.Drawing.SystemColors.Control
		Me.lblLHList.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.lblLHList.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLHList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLHList.Location = New System.Drawing.Point(114, 34)
		Me.lblLHList.Name = "lblLHList"
		Me.lblLHList.Size = New System.Drawing.Size(145, 17)
		Me.lblLHList.TabIndex = 82
		Me.lblLHList.Text = "Lock Name:"
		Me.lblLHList.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblNoAlert
		'
		Me.lblNoAlert.BackColor = System.Drawing.SystemColors.Control
		Me.lblNoAlert.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.lblNoAlert.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNoAlert.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNoAlert.Location = New System.Drawing.Point(294, 24)
		Me.lblNoAlert.Name = "lblNoAlert"
		Me.lblNoAlert.Size = New System.Drawing.Size(189, 30)
		Me.lblNoAlert.TabIndex = 81
		Me.lblNoAlert.Text = "Responder(s) to whom Lock will not send alert(s):"
		Me.lblNoAlert.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblAlert
		'
		Me.lblAlert.BackColor = System.Drawing.SystemColors.Control
		Me.lblAlert.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.lblAlert.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAlert.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAlert.Location = New System.Drawing.Point(556, 24)
		Me.lblAlert.Name = "lblAlert"
		Me.lblAlert.Size = New System.Drawing.Size(189, 30)
		Me.lblAlert.TabIndex = 80
		Me.lblAlert.Text = "Responder(s) to whom Lock will send alert(s):"
		Me.lblAlert.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'fraLockRecipAssign_ShapeContainer
		'
		Me.fraLockRecipAssign_ShapeContainer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraLockRecipAssign_ShapeContainer.Location = New System.Drawing.Point(0, 0)
		Me.fraLockRecipAssign_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
		Me.fraLockRecipAssign_ShapeContainer.Name = "fraLockRecipAssign_ShapeContainer"
		Me.fraLockRecipAssign_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Shape2, Me.Shape1})
		Me.fraLockRecipAssign_ShapeContainer.Size = New System.Drawing.Size(883, 481)
		Me.fraLockRecipAssign_ShapeContainer.TabIndex = 122
		Me.fraLockRecipAssign_ShapeContainer.TabStop = False
		'
		'Shape2
		'
		Me.Shape2.BackColor = System.Drawing.SystemColors.Window
		Me.Shape2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Shape2.BorderWidth = 4
		Me.Shape2.Location = New System.Drawing.Point(556, 56)
		Me.Shape2.Name = "Shape2"
		Me.Shape2.Size = New System.Drawing.Size(191, 373)
		'
		'Shape1
		'
		Me.Shape1.BackColor = System.Drawing.SystemColors.Window
		Me.Shape1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.Shape1.BorderWidth = 4
		Me.Shape1.Location = New System.Drawing.Point(292, 56)
		Me.Shape1.Name = "Shape1"
		Me.Shape1.Size = New System.Drawing.Size(191, 373)
		'
		'cmdReturn
		'
		Me.cmdReturn.BackColor = System.Drawing.SystemColors.Control
		Me.cmdReturn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdReturn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReturn.Location = New System.Drawing.Point(490, 511)
		Me.cmdReturn.Name = "cmdReturn"
		Me.cmdReturn.Size = New System.Drawing.Size(87, 33)
		Me.cmdReturn.TabIndex = 89
		Me.cmdReturn.Text = "Return"
		Me.cmdReturn.UseVisualStyleBackColor = False
		'
		'optLockRecip_000
		'
		Me.optLockRecip_000.BackColor = System.Drawing.SystemColors.Control
		Me.optLockRecip_000.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optLockRecip_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLockRecip_000.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLockRecip_000.Location = New System.Drawing.Point(140, 505)
		Me.optLockRecip_000.Name = "optLockRecip_000"
		Me.optLockRecip_000.Size = New System.Drawing.Size(111, 21)
		Me.optLockRecip_000.TabIndex = 119
		Me.optLockRecip_000.TabStop = True
		Me.optLockRecip_000.Text = "List by Locks"
		Me.optLockRecip_000.UseVisualStyleBackColor = False
		'
		'optLockRecip_001
		'
		Me.optLockRecip_001.BackColor = System.Drawing.SystemColors.Control
		Me.optLockRecip_001.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optLockRecip_001.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optLockRecip_001.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optLockRecip_001.Location = New System.Drawing.Point(140, 531)
		Me.optLockRecip_001.Name = "optLockRecip_001"
		Me.optLockRecip_001.Size = New System.Drawing.Size(111, 21)
		Me.optLockRecip_001.TabIndex = 120
		Me.optLockRecip_001.TabStop = True
		Me.optLockRecip_001.Text = "List by Recipient"
		Me.optLockRecip_001.UseVisualStyleBackColor = False
		'
		'frmMsgRecipConfig
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
		Me.ClientSize = New System.Drawing.Size(908, 629)
		Me.Controls.Add(Me.SSTab1)
		Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(0, -3)
		Me.MaxButton = False
		Me.MinButton = False
		Me.MinimizeBox = False
		Me.Name = "frmMsgRecipConfig"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Responder Configuration"
		CType(Me.imgLstRecip, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab1.ResumeLayout(False)
		Me.SSTab1_TabPage0.ResumeLayout(False)
		Me.SSTab1_TabPage0.PerformLayout()
		Me.fraDevices.ResumeLayout(False)
		Me.fraVoice1.ResumeLayout(False)
		Me.fraVoice1.PerformLayout()
		Me.fraVoice2.ResumeLayout(False)
		Me.fraVoice2.PerformLayout()
		Me.fraText.ResumeLayout(False)
		Me.fraText.PerformLayout()
		Me.fraEmail.ResumeLayout(False)
		Me.fraEmail.PerformLayout()
		CType(Me.rtbNotes, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraLevel.ResumeLayout(False)
		Me.fraAvail.ResumeLayout(False)
		Me.fraAvail.PerformLayout()
		Me.fraRcvNotifyType.ResumeLayout(False)
		Me.fraRcvNotifyType.PerformLayout()
		CType(Me.spinDaysNotice.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab1_TabPage1.ResumeLayout(False)
		Me.fraLockRecipAssign.ResumeLayout(False)
		CType(Me.lvAlert, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lvNoAlert, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lvLeft, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
