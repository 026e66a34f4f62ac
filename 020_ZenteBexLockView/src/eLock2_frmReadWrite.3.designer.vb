Partial Class eLock2_frmReadWrite
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(eLock2_frmReadWrite))
        Me.imgSmall = New DorteTia.VB6Library.VB6ImageList()
        Me.imgSmall_Control = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrDelayRebuildSlots = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.cmdUpdateNow = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdPrint = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Label27 = New DorteTia.VB6Library.VB6Label()
        Me.Label19 = New DorteTia.VB6Library.VB6Label()
        Me.lvLocks_Control = New System.Windows.Forms.ListView()
        Me.lvLocks_Column1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.lvLocks_Column2 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.lvLocks = New DorteTia.VB6Library.VB6ListView()
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.fraSlots = New DorteTia.VB6Library.VB6Frame()
        Me.vsbSlots = New DevExpress.XtraEditors.VScrollBar()
        Me.lblGp_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblSlotGroupHdr = New DorteTia.VB6Library.VB6Label()
        Me.lblRSuper_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblSuper_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblRU_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblDBslot_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockSlot_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label6 = New DorteTia.VB6Library.VB6Label()
        Me.Label18 = New DorteTia.VB6Library.VB6Label()
        Me.lblU_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.lblRAT_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblAT_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraHeader = New DorteTia.VB6Library.VB6Frame()
        Me.lblTotalUsers = New DorteTia.VB6Library.VB6Label()
        Me.lblTotalUsersDB = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.fraAutoArchive = New DorteTia.VB6Library.VB6Frame()
        Me.cmdArchiveNow = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtAutoArchive = New DorteTia.VB6Library.VB6TextBox()
        Me.chkAutoArchive = New DorteTia.VB6Library.VB6CheckBox()
        Me.lblLastArchive = New DorteTia.VB6Library.VB6Label()
        Me.Label14 = New DorteTia.VB6Library.VB6Label()
        Me.Label9 = New DorteTia.VB6Library.VB6Label()
        Me.fraATType = New DorteTia.VB6Library.VB6Frame()
        Me.optLock = New DorteTia.VB6Library.VB6OptionButton()
        Me.optUser = New DorteTia.VB6Library.VB6OptionButton()
        Me.cmdEReport = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdViewTempLogs = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraLogList = New DorteTia.VB6Library.VB6Frame()
        Me.cmdViewArchive = New DorteTia.VB6Library.VB6CommandButton()
        Me.lstEntryLog = New DorteTia.VB6Library.VB6ListBox()
        Me.cmdViewAuditTrail = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDeleteLockLog = New DorteTia.VB6Library.VB6CommandButton()
        Me.Label8 = New DorteTia.VB6Library.VB6Label()
        Me.lblListHeader = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.VB6Label1 = New DorteTia.VB6Library.VB6Label()
        Me.lblDLT = New DorteTia.VB6Library.VB6Label()
        Me.Frame2 = New DorteTia.VB6Library.VB6Frame()
        Me.fraNotArmSettings = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.lblNP = New DorteTia.VB6Library.VB6Label()
        Me.Label28 = New DorteTia.VB6Library.VB6Label()
        Me.lblDNP = New DorteTia.VB6Library.VB6Label()
        Me.lblDPM = New DorteTia.VB6Library.VB6Label()
        Me.Label23 = New DorteTia.VB6Library.VB6Label()
        Me.lblPM = New DorteTia.VB6Library.VB6Label()
        Me.fraUelock = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.lbl8 = New DorteTia.VB6Library.VB6Label()
        Me.lblSwAlarm = New DorteTia.VB6Library.VB6Label()
        Me.lblDSwAlarm = New DorteTia.VB6Library.VB6Label()
        Me.lblDoorSw = New DorteTia.VB6Library.VB6Label()
        Me.lblSwitchYN = New DorteTia.VB6Library.VB6Label()
        Me.lblDSwitchYN = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.lblLatch = New DorteTia.VB6Library.VB6Label()
        Me.lblDLatch = New DorteTia.VB6Library.VB6Label()
        Me.lblDLV = New DorteTia.VB6Library.VB6Label()
        Me.Label11 = New DorteTia.VB6Library.VB6Label()
        Me.lblLV = New DorteTia.VB6Library.VB6Label()
        Me.lblStarIfLocked = New DorteTia.VB6Library.VB6Label()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.lblPwrSave = New DorteTia.VB6Library.VB6Label()
        Me.lblDPwrSave = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.lblLowBatt = New DorteTia.VB6Library.VB6Label()
        Me.lblDLowBatt = New DorteTia.VB6Library.VB6Label()
        Me.fraWLANTimes = New DorteTia.VB6Library.VB6Frame()
        Me.lblMAC = New DorteTia.VB6Library.VB6Label()
        Me.lbl43 = New DorteTia.VB6Library.VB6Label()
        Me.lblDLANTimes = New DorteTia.VB6Library.VB6Label()
        Me.lblLLANTimes = New DorteTia.VB6Library.VB6Label()
        Me.fraSnap = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.lblLCAC = New DorteTia.VB6Library.VB6Label()
        Me.lblDCAC = New DorteTia.VB6Library.VB6Label()
        Me.lblCAC = New DorteTia.VB6Library.VB6Label()
        Me.lblDTilt = New DorteTia.VB6Library.VB6Label()
        Me.lblTiltSensitivity = New DorteTia.VB6Library.VB6Label()
        Me.lblLTilt = New DorteTia.VB6Library.VB6Label()
        Me.lblLTiltAlarmTime = New DorteTia.VB6Library.VB6Label()
        Me.Label5 = New DorteTia.VB6Library.VB6Label()
        Me.lblDTiltAlarmTime = New DorteTia.VB6Library.VB6Label()
        Me.lblLLockOnShake = New DorteTia.VB6Library.VB6Label()
        Me.Labl5 = New DorteTia.VB6Library.VB6Label()
        Me.lblDLockOnShake = New DorteTia.VB6Library.VB6Label()
        Me.lblDrawerAlarm = New DorteTia.VB6Library.VB6Label()
        Me.lblDAlarm = New DorteTia.VB6Library.VB6Label()
        Me.lblLAlarm = New DorteTia.VB6Library.VB6Label()
        Me.lblDVolume = New DorteTia.VB6Library.VB6Label()
        Me.lblAudioVolume = New DorteTia.VB6Library.VB6Label()
        Me.lblLVolume = New DorteTia.VB6Library.VB6Label()
        Me.lblDLK = New DorteTia.VB6Library.VB6Label()
        Me.lblLK = New DorteTia.VB6Library.VB6Label()
        Me.Label12 = New DorteTia.VB6Library.VB6Label()
        Me.lblCT = New DorteTia.VB6Library.VB6Label()
        Me.Label24 = New DorteTia.VB6Library.VB6Label()
        Me.lblDCT = New DorteTia.VB6Library.VB6Label()
        Me.lblDOT = New DorteTia.VB6Library.VB6Label()
        Me.Label25 = New DorteTia.VB6Library.VB6Label()
        Me.lblOT = New DorteTia.VB6Library.VB6Label()
        Me.Label21 = New DorteTia.VB6Library.VB6Label()
        Me.Label20 = New DorteTia.VB6Library.VB6Label()
        Me.lblLT = New DorteTia.VB6Library.VB6Label()
        Me.LabelLockNameTab3 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockType = New DorteTia.VB6Library.VB6Label()
        Me.lblLockNameTab3 = New DorteTia.VB6Library.VB6Label()
        Me.lblVersion = New DorteTia.VB6Library.VB6Label()
        Me.Label7 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockDate = New DorteTia.VB6Library.VB6Label()
        Me.lblFwType = New DorteTia.VB6Library.VB6Label()
        Me.Label13 = New DorteTia.VB6Library.VB6Label()
        Me.Label10 = New DorteTia.VB6Library.VB6Label()
        Me.lblFwDate = New DorteTia.VB6Library.VB6Label()
        Me.Label15 = New DorteTia.VB6Library.VB6Label()
        Me.Label16 = New DorteTia.VB6Library.VB6Label()
        Me.lblSystemDate = New DorteTia.VB6Library.VB6Label()
        Me.lblLockSN = New DorteTia.VB6Library.VB6Label()
        Me.Label17 = New DorteTia.VB6Library.VB6Label()
        Me.lblFb = New DorteTia.VB6Library.VB6Label()
        Me.VB6Label3 = New DorteTia.VB6Library.VB6Label()
        CType(Me.imgSmall,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SSTab1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SSTab1.SuspendLayout
        Me.SSTab1_TabPage0.SuspendLayout
        CType(Me.lvLocks,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SSTab1_TabPage1.SuspendLayout
        Me.fraSlots.SuspendLayout
        Me.fraHeader.SuspendLayout
        Me.SSTab1_TabPage2.SuspendLayout
        Me.fraAutoArchive.SuspendLayout
        Me.fraATType.SuspendLayout
        Me.fraLogList.SuspendLayout
        Me.SSTab1_TabPage3.SuspendLayout
        Me.Frame2.SuspendLayout
        Me.fraNotArmSettings.SuspendLayout
        Me.fraUelock.SuspendLayout
        Me.fraWLANTimes.SuspendLayout
        Me.fraSnap.SuspendLayout
        Me.SuspendLayout
        '
        'imgSmall
        '
        Me.imgSmall.ImageList = Me.imgSmall_Control
        Me.imgSmall.MaskColor = System.Drawing.Color.Silver
        Me.imgSmall.Name = "imgSmall"
        Me.imgSmall.Name6 = "imgSmall"
        Me.imgSmall.ParentForm = Me
        '
        'imgSmall_Control
        '
        Me.imgSmall_Control.ImageStream = CType(resources.GetObject("imgSmall_Control.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.imgSmall_Control.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSmall_Control.Images.SetKeyName(0, "")
        Me.imgSmall_Control.Images.SetKeyName(1, "")
        '
        'tmrDelayRebuildSlots
        '
        Me.tmrDelayRebuildSlots.Enabled = false
        Me.tmrDelayRebuildSlots.Name6 = "tmrDelayRebuildSlots"
        Me.tmrDelayRebuildSlots.ParentForm = Me
        '
        'cmdUpdateNow
        '
        Me.cmdUpdateNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdUpdateNow.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpdateNow.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdUpdateNow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpdateNow.Location = New System.Drawing.Point(249, 544)
        Me.cmdUpdateNow.Name = "cmdUpdateNow"
        Me.cmdUpdateNow.Size = New System.Drawing.Size(96, 25)
        Me.cmdUpdateNow.TabIndex = 55
        Me.cmdUpdateNow.Text = "Refresh"
        Me.cmdUpdateNow.UseVisualStyleBackColor = false
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"),System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(470, 544)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Picture = CType(resources.GetObject("cmdPrint.Picture"),System.Drawing.Image)
        Me.cmdPrint.Size = New System.Drawing.Size(25, 25)
        Me.cmdPrint.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdPrint.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.cmdPrint,"Print Current Screen")
        Me.cmdPrint.UseVisualStyleBackColor = false
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(512, 544)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(73, 25)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = false
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage3)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.Multiline = true
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = true
        Me.SSTab1.Size = New System.Drawing.Size(585, 533)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = CType(0,Short)
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 1
        Me.SSTab1.TabMaxWidth = 0!
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.Label27)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label19)
        Me.SSTab1_TabPage0.Controls.Add(Me.lvLocks_Control)
        Me.SSTab1_TabPage0.Controls.Add(Me.lvLocks)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(577, 503)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "Connection"
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.Label27.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(44, 124)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(119, 45)
        Me.Label27.TabIndex = 62
        Me.Label27.Text = "Select a lock before switching tabs to view its settings"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(40, 54)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(131, 49)
        Me.Label19.TabIndex = 63
        Me.Label19.Text = "Check-marked locks are physically connected to LockView"
        '
        'lvLocks_Control
        '
        Me.lvLocks_Control.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.lvLocks_Control.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lvLocks_Control.BackColor = System.Drawing.SystemColors.Window
        Me.lvLocks_Control.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.lvLocks_Control.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvLocks_Column1, Me.lvLocks_Column2})
        Me.lvLocks_Control.Cursor = System.Windows.Forms.Cursors.Default
        Me.lvLocks_Control.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lvLocks_Control.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvLocks_Control.FullRowSelect = true
        Me.lvLocks_Control.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvLocks_Control.HideSelection = false
        Me.lvLocks_Control.LabelWrap = false
        Me.lvLocks_Control.Location = New System.Drawing.Point(196, 16)
        Me.lvLocks_Control.MultiSelect = false
        Me.lvLocks_Control.Name = "lvLocks_Control"
        Me.lvLocks_Control.ShowItemToolTips = true
        Me.lvLocks_Control.Size = New System.Drawing.Size(193, 473)
        Me.lvLocks_Control.TabIndex = 61
        Me.lvLocks_Control.UseCompatibleStateImageBehavior = false
        Me.lvLocks_Control.View = System.Windows.Forms.View.Details
        '
        'lvLocks_Column1
        '
        Me.lvLocks_Column1.Name = "lvLocks_Column1"
        Me.lvLocks_Column1.Width = 147
        '
        'lvLocks_Column2
        '
        Me.lvLocks_Column2.Name = "lvLocks_Column2"
        Me.lvLocks_Column2.Width = 0
        '
        'lvLocks
        '
        Me.lvLocks.ListView = Me.lvLocks_Control
        Me.lvLocks.Location = New System.Drawing.Point(196, 16)
        Me.lvLocks.Name = "lvLocks"
        Me.lvLocks.Size = New System.Drawing.Size(2, 2)
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.fraSlots)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraHeader)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(577, 503)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Read Slots"
        '
        'fraSlots
        '
        Me.fraSlots.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.fraSlots.BackColor = System.Drawing.SystemColors.Control
        Me.fraSlots.Controls.Add(Me.vsbSlots)
        Me.fraSlots.Controls.Add(Me.lblGp_000)
        Me.fraSlots.Controls.Add(Me.lblSlotGroupHdr)
        Me.fraSlots.Controls.Add(Me.lblRSuper_000)
        Me.fraSlots.Controls.Add(Me.lblSuper_000)
        Me.fraSlots.Controls.Add(Me.lblRU_000)
        Me.fraSlots.Controls.Add(Me.lblDBslot_000)
        Me.fraSlots.Controls.Add(Me.lblLockSlot_000)
        Me.fraSlots.Controls.Add(Me.Label6)
        Me.fraSlots.Controls.Add(Me.Label18)
        Me.fraSlots.Controls.Add(Me.lblU_000)
        Me.fraSlots.Controls.Add(Me.Label3)
        Me.fraSlots.Controls.Add(Me.lblRAT_000)
        Me.fraSlots.Controls.Add(Me.lblAT_000)
        Me.fraSlots.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraSlots.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSlots.Location = New System.Drawing.Point(10, 56)
        Me.fraSlots.Name = "fraSlots"
        Me.fraSlots.Size = New System.Drawing.Size(557, 436)
        Me.fraSlots.TabIndex = 44
        Me.fraSlots.TabStop = false
        Me.fraSlots.Text = "Slots for lock: "
        '
        'vsbSlots
        '
        Me.vsbSlots.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.vsbSlots.CausesValidation = false
        Me.vsbSlots.LargeChange = 5
        Me.vsbSlots.Location = New System.Drawing.Point(537, 10)
        Me.vsbSlots.Maximum = 123
        Me.vsbSlots.Name = "vsbSlots"
        Me.vsbSlots.Size = New System.Drawing.Size(17, 420)
        Me.vsbSlots.TabIndex = 61
        '
        'lblGp_000
        '
        Me.lblGp_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblGp_000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGp_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblGp_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGp_000.Location = New System.Drawing.Point(418, 37)
        Me.lblGp_000.Name = "lblGp_000"
        Me.lblGp_000.Size = New System.Drawing.Size(113, 17)
        Me.lblGp_000.TabIndex = 60
        Me.lblGp_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSlotGroupHdr
        '
        Me.lblSlotGroupHdr.BackColor = System.Drawing.SystemColors.Control
        Me.lblSlotGroupHdr.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblSlotGroupHdr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSlotGroupHdr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSlotGroupHdr.Location = New System.Drawing.Point(416, 14)
        Me.lblSlotGroupHdr.Name = "lblSlotGroupHdr"
        Me.lblSlotGroupHdr.Size = New System.Drawing.Size(113, 17)
        Me.lblSlotGroupHdr.TabIndex = 59
        Me.lblSlotGroupHdr.Text = "Group"
        Me.lblSlotGroupHdr.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblRSuper_000
        '
        Me.lblRSuper_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblRSuper_000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRSuper_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblRSuper_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRSuper_000.Location = New System.Drawing.Point(368, 46)
        Me.lblRSuper_000.Name = "lblRSuper_000"
        Me.lblRSuper_000.Size = New System.Drawing.Size(29, 17)
        Me.lblRSuper_000.TabIndex = 57
        Me.lblRSuper_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSuper_000
        '
        Me.lblSuper_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblSuper_000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSuper_000.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSuper_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSuper_000.Location = New System.Drawing.Point(368, 28)
        Me.lblSuper_000.Name = "lblSuper_000"
        Me.lblSuper_000.Size = New System.Drawing.Size(29, 17)
        Me.lblSuper_000.TabIndex = 56
        Me.lblSuper_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblRU_000
        '
        Me.lblRU_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblRU_000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRU_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblRU_000.ForeColor = System.Drawing.Color.Black
        Me.lblRU_000.Location = New System.Drawing.Point(116, 46)
        Me.lblRU_000.Name = "lblRU_000"
        Me.lblRU_000.Size = New System.Drawing.Size(144, 17)
        Me.lblRU_000.TabIndex = 54
        '
        'lblDBslot_000
        '
        Me.lblDBslot_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblDBslot_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblDBslot_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDBslot_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDBslot_000.Location = New System.Drawing.Point(10, 46)
        Me.lblDBslot_000.Name = "lblDBslot_000"
        Me.lblDBslot_000.Size = New System.Drawing.Size(100, 17)
        Me.lblDBslot_000.TabIndex = 53
        Me.lblDBslot_000.Text = "Slot 000 Db:"
        Me.lblDBslot_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLockSlot_000
        '
        Me.lblLockSlot_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockSlot_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLockSlot_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLockSlot_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockSlot_000.Location = New System.Drawing.Point(10, 28)
        Me.lblLockSlot_000.Name = "lblLockSlot_000"
        Me.lblLockSlot_000.Size = New System.Drawing.Size(100, 17)
        Me.lblLockSlot_000.TabIndex = 52
        Me.lblLockSlot_000.Text = "Slot 000 Lock:"
        Me.lblLockSlot_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(116, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(113, 14)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "Username"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label18
        '
        Me.Label18.AutoSize = true
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(352, 13)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(68, 13)
        Me.Label18.TabIndex = 50
        Me.Label18.Text = "Supervisor"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblU_000
        '
        Me.lblU_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblU_000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblU_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblU_000.ForeColor = System.Drawing.Color.Black
        Me.lblU_000.Location = New System.Drawing.Point(116, 28)
        Me.lblU_000.Name = "lblU_000"
        Me.lblU_000.Size = New System.Drawing.Size(144, 17)
        Me.lblU_000.TabIndex = 49
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(266, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 14)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Access Type"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblRAT_000
        '
        Me.lblRAT_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblRAT_000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRAT_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblRAT_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRAT_000.Location = New System.Drawing.Point(266, 46)
        Me.lblRAT_000.Name = "lblRAT_000"
        Me.lblRAT_000.Size = New System.Drawing.Size(81, 17)
        Me.lblRAT_000.TabIndex = 47
        '
        'lblAT_000
        '
        Me.lblAT_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblAT_000.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAT_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblAT_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAT_000.Location = New System.Drawing.Point(266, 28)
        Me.lblAT_000.Name = "lblAT_000"
        Me.lblAT_000.Size = New System.Drawing.Size(81, 17)
        Me.lblAT_000.TabIndex = 46
        '
        'fraHeader
        '
        Me.fraHeader.BackColor = System.Drawing.SystemColors.Control
        Me.fraHeader.Controls.Add(Me.lblTotalUsers)
        Me.fraHeader.Controls.Add(Me.lblTotalUsersDB)
        Me.fraHeader.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraHeader.Location = New System.Drawing.Point(10, 2)
        Me.fraHeader.Name = "fraHeader"
        Me.fraHeader.Size = New System.Drawing.Size(533, 49)
        Me.fraHeader.TabIndex = 41
        Me.fraHeader.TabStop = false
        '
        'lblTotalUsers
        '
        Me.lblTotalUsers.BackColor = System.Drawing.SystemColors.Control
        Me.lblTotalUsers.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblTotalUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTotalUsers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTotalUsers.Location = New System.Drawing.Point(4, 10)
        Me.lblTotalUsers.Name = "lblTotalUsers"
        Me.lblTotalUsers.Size = New System.Drawing.Size(521, 17)
        Me.lblTotalUsers.TabIndex = 43
        '
        'lblTotalUsersDB
        '
        Me.lblTotalUsersDB.BackColor = System.Drawing.SystemColors.Control
        Me.lblTotalUsersDB.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblTotalUsersDB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTotalUsersDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTotalUsersDB.Location = New System.Drawing.Point(4, 26)
        Me.lblTotalUsersDB.Name = "lblTotalUsersDB"
        Me.lblTotalUsersDB.Size = New System.Drawing.Size(521, 17)
        Me.lblTotalUsersDB.TabIndex = 42
        '
        'SSTab1_TabPage2
        '
        Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage2.Controls.Add(Me.fraAutoArchive)
        Me.SSTab1_TabPage2.Controls.Add(Me.fraATType)
        Me.SSTab1_TabPage2.Controls.Add(Me.cmdEReport)
        Me.SSTab1_TabPage2.Controls.Add(Me.cmdViewTempLogs)
        Me.SSTab1_TabPage2.Controls.Add(Me.fraLogList)
        Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
        Me.SSTab1_TabPage2.Size = New System.Drawing.Size(577, 503)
        Me.SSTab1_TabPage2.TabIndex = 2
        Me.SSTab1_TabPage2.Text = "Audit Trail"
        '
        'fraAutoArchive
        '
        Me.fraAutoArchive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.fraAutoArchive.BackColor = System.Drawing.SystemColors.Control
        Me.fraAutoArchive.Controls.Add(Me.cmdArchiveNow)
        Me.fraAutoArchive.Controls.Add(Me.txtAutoArchive)
        Me.fraAutoArchive.Controls.Add(Me.chkAutoArchive)
        Me.fraAutoArchive.Controls.Add(Me.lblLastArchive)
        Me.fraAutoArchive.Controls.Add(Me.Label14)
        Me.fraAutoArchive.Controls.Add(Me.Label9)
        Me.fraAutoArchive.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraAutoArchive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAutoArchive.Location = New System.Drawing.Point(144, 13)
        Me.fraAutoArchive.Name = "fraAutoArchive"
        Me.fraAutoArchive.Size = New System.Drawing.Size(419, 93)
        Me.fraAutoArchive.TabIndex = 118
        Me.fraAutoArchive.TabStop = false
        Me.fraAutoArchive.Text = "Archive"
        '
        'cmdArchiveNow
        '
        Me.cmdArchiveNow.BackColor = System.Drawing.SystemColors.Control
        Me.cmdArchiveNow.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdArchiveNow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdArchiveNow.Location = New System.Drawing.Point(150, 18)
        Me.cmdArchiveNow.Name = "cmdArchiveNow"
        Me.cmdArchiveNow.Size = New System.Drawing.Size(109, 21)
        Me.cmdArchiveNow.TabIndex = 122
        Me.cmdArchiveNow.Text = "Archive Now"
        Me.cmdArchiveNow.UseVisualStyleBackColor = false
        '
        'txtAutoArchive
        '
        Me.txtAutoArchive.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtAutoArchive.Location = New System.Drawing.Point(57, 52)
        Me.txtAutoArchive.MaxLength = 3
        Me.txtAutoArchive.Name = "txtAutoArchive"
        Me.txtAutoArchive.Size = New System.Drawing.Size(27, 20)
        Me.txtAutoArchive.TabIndex = 121
        Me.txtAutoArchive.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkAutoArchive
        '
        Me.chkAutoArchive.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoArchive.Checked = true
        Me.chkAutoArchive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoArchive.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.chkAutoArchive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoArchive.Location = New System.Drawing.Point(12, 22)
        Me.chkAutoArchive.Name = "chkAutoArchive"
        Me.chkAutoArchive.Size = New System.Drawing.Size(129, 17)
        Me.chkAutoArchive.TabIndex = 119
        Me.chkAutoArchive.Text = "Auto-Archive ON"
        Me.chkAutoArchive.UseVisualStyleBackColor = false
        '
        'lblLastArchive
        '
        Me.lblLastArchive.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastArchive.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLastArchive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLastArchive.Location = New System.Drawing.Point(156, 66)
        Me.lblLastArchive.Name = "lblLastArchive"
        Me.lblLastArchive.Size = New System.Drawing.Size(107, 19)
        Me.lblLastArchive.TabIndex = 124
        Me.lblLastArchive.Text = "October 13, 2013"
        Me.lblLastArchive.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(162, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(99, 11)
        Me.Label14.TabIndex = 123
        Me.Label14.Text = "Last Archive Date:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(18, 54)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(121, 15)
        Me.Label9.TabIndex = 120
        Me.Label9.Text = "Every             days"
        '
        'fraATType
        '
        Me.fraATType.BackColor = System.Drawing.SystemColors.Control
        Me.fraATType.Controls.Add(Me.optLock)
        Me.fraATType.Controls.Add(Me.optUser)
        Me.fraATType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraATType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraATType.Location = New System.Drawing.Point(8, 13)
        Me.fraATType.Name = "fraATType"
        Me.fraATType.Size = New System.Drawing.Size(123, 93)
        Me.fraATType.TabIndex = 107
        Me.fraATType.TabStop = false
        Me.fraATType.Text = "List By:"
        '
        'optLock
        '
        Me.optLock.BackColor = System.Drawing.SystemColors.Control
        Me.optLock.Checked = true
        Me.optLock.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.optLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLock.Location = New System.Drawing.Point(28, 20)
        Me.optLock.Name = "optLock"
        Me.optLock.Size = New System.Drawing.Size(62, 19)
        Me.optLock.TabIndex = 109
        Me.optLock.TabStop = true
        Me.optLock.Text = "Locks"
        Me.optLock.UseVisualStyleBackColor = false
        '
        'optUser
        '
        Me.optUser.BackColor = System.Drawing.SystemColors.Control
        Me.optUser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.optUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optUser.Location = New System.Drawing.Point(28, 40)
        Me.optUser.Name = "optUser"
        Me.optUser.Size = New System.Drawing.Size(56, 19)
        Me.optUser.TabIndex = 108
        Me.optUser.TabStop = true
        Me.optUser.Text = "Users"
        Me.optUser.UseVisualStyleBackColor = false
        '
        'cmdEReport
        '
        Me.cmdEReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.cmdEReport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEReport.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdEReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEReport.Location = New System.Drawing.Point(298, 455)
        Me.cmdEReport.Name = "cmdEReport"
        Me.cmdEReport.Size = New System.Drawing.Size(121, 37)
        Me.cmdEReport.TabIndex = 103
        Me.cmdEReport.Text = "eReport Editor"
        Me.cmdEReport.UseVisualStyleBackColor = false
        Me.cmdEReport.Visible = false
        '
        'cmdViewTempLogs
        '
        Me.cmdViewTempLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.cmdViewTempLogs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewTempLogs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdViewTempLogs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewTempLogs.Location = New System.Drawing.Point(24, 455)
        Me.cmdViewTempLogs.Name = "cmdViewTempLogs"
        Me.cmdViewTempLogs.Size = New System.Drawing.Size(122, 37)
        Me.cmdViewTempLogs.TabIndex = 58
        Me.cmdViewTempLogs.Text = "View Temperature Graphs"
        Me.cmdViewTempLogs.UseVisualStyleBackColor = false
        '
        'fraLogList
        '
        Me.fraLogList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.fraLogList.BackColor = System.Drawing.SystemColors.Control
        Me.fraLogList.Controls.Add(Me.cmdViewArchive)
        Me.fraLogList.Controls.Add(Me.lstEntryLog)
        Me.fraLogList.Controls.Add(Me.cmdViewAuditTrail)
        Me.fraLogList.Controls.Add(Me.cmdDeleteLockLog)
        Me.fraLogList.Controls.Add(Me.Label8)
        Me.fraLogList.Controls.Add(Me.lblListHeader)
        Me.fraLogList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraLogList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLogList.Location = New System.Drawing.Point(8, 119)
        Me.fraLogList.Name = "fraLogList"
        Me.fraLogList.Size = New System.Drawing.Size(555, 325)
        Me.fraLogList.TabIndex = 6
        Me.fraLogList.TabStop = false
        Me.fraLogList.Text = "Historical Log"
        '
        'cmdViewArchive
        '
        Me.cmdViewArchive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdViewArchive.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewArchive.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdViewArchive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewArchive.Location = New System.Drawing.Point(442, 178)
        Me.cmdViewArchive.Name = "cmdViewArchive"
        Me.cmdViewArchive.Size = New System.Drawing.Size(105, 25)
        Me.cmdViewArchive.TabIndex = 5
        Me.cmdViewArchive.Text = "Archive Viewer"
        Me.cmdViewArchive.UseVisualStyleBackColor = false
        '
        'lstEntryLog
        '
        Me.lstEntryLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lstEntryLog.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lstEntryLog.ItemHeight = 14
        Me.lstEntryLog.Location = New System.Drawing.Point(16, 40)
        Me.lstEntryLog.Name = "lstEntryLog"
        Me.lstEntryLog.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstEntryLog.Size = New System.Drawing.Size(419, 270)
        Me.lstEntryLog.TabIndex = 2
        '
        'cmdViewAuditTrail
        '
        Me.cmdViewAuditTrail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdViewAuditTrail.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewAuditTrail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdViewAuditTrail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewAuditTrail.Location = New System.Drawing.Point(442, 40)
        Me.cmdViewAuditTrail.Name = "cmdViewAuditTrail"
        Me.cmdViewAuditTrail.Size = New System.Drawing.Size(105, 25)
        Me.cmdViewAuditTrail.TabIndex = 3
        Me.cmdViewAuditTrail.Text = "View Log"
        Me.cmdViewAuditTrail.UseVisualStyleBackColor = false
        '
        'cmdDeleteLockLog
        '
        Me.cmdDeleteLockLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteLockLog.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteLockLog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdDeleteLockLog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteLockLog.Location = New System.Drawing.Point(442, 86)
        Me.cmdDeleteLockLog.Name = "cmdDeleteLockLog"
        Me.cmdDeleteLockLog.Size = New System.Drawing.Size(105, 25)
        Me.cmdDeleteLockLog.TabIndex = 4
        Me.cmdDeleteLockLog.Text = "Delete Log(s)"
        Me.cmdDeleteLockLog.UseVisualStyleBackColor = false
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(176, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(117, 17)
        Me.Label8.TabIndex = 110
        Me.Label8.Text = "Date && Time of Read"
        '
        'lblListHeader
        '
        Me.lblListHeader.BackColor = System.Drawing.SystemColors.Control
        Me.lblListHeader.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblListHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblListHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblListHeader.Location = New System.Drawing.Point(16, 24)
        Me.lblListHeader.Name = "lblListHeader"
        Me.lblListHeader.Size = New System.Drawing.Size(77, 17)
        Me.lblListHeader.TabIndex = 14
        Me.lblListHeader.Text = " Lock Name"
        '
        'SSTab1_TabPage3
        '
        Me.SSTab1_TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage3.Controls.Add(Me.VB6Label3)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblFb)
        Me.SSTab1_TabPage3.Controls.Add(Me.VB6Label1)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblDLT)
        Me.SSTab1_TabPage3.Controls.Add(Me.Frame2)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblLT)
        Me.SSTab1_TabPage3.Controls.Add(Me.LabelLockNameTab3)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblLockType)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblLockNameTab3)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblVersion)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label7)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblLockDate)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblFwType)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label13)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label10)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblFwDate)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label15)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label16)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblSystemDate)
        Me.SSTab1_TabPage3.Controls.Add(Me.lblLockSN)
        Me.SSTab1_TabPage3.Controls.Add(Me.Label17)
        Me.SSTab1_TabPage3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SSTab1_TabPage3.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage3.Name = "SSTab1_TabPage3"
        Me.SSTab1_TabPage3.Size = New System.Drawing.Size(577, 503)
        Me.SSTab1_TabPage3.TabIndex = 3
        Me.SSTab1_TabPage3.Text = "Lock Settings"
        '
        'VB6Label1
        '
        Me.VB6Label1.AutoSize = true
        Me.VB6Label1.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label1.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.VB6Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VB6Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label1.Location = New System.Drawing.Point(28, 257)
        Me.VB6Label1.Name = "VB6Label1"
        Me.VB6Label1.Size = New System.Drawing.Size(134, 13)
        Me.VB6Label1.TabIndex = 103
        Me.VB6Label1.Text = "Lock Type (Database):"
        '
        'lblDLT
        '
        Me.lblDLT.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDLT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDLT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLT.Location = New System.Drawing.Point(168, 253)
        Me.lblDLT.Name = "lblDLT"
        Me.lblDLT.Size = New System.Drawing.Size(162, 17)
        Me.lblDLT.TabIndex = 102
        '
        'Frame2
        '
        Me.Frame2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.fraNotArmSettings)
        Me.Frame2.Controls.Add(Me.fraUelock)
        Me.Frame2.Controls.Add(Me.fraWLANTimes)
        Me.Frame2.Controls.Add(Me.fraSnap)
        Me.Frame2.Controls.Add(Me.lblDVolume)
        Me.Frame2.Controls.Add(Me.lblAudioVolume)
        Me.Frame2.Controls.Add(Me.lblLVolume)
        Me.Frame2.Controls.Add(Me.lblDLK)
        Me.Frame2.Controls.Add(Me.lblLK)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.lblCT)
        Me.Frame2.Controls.Add(Me.Label24)
        Me.Frame2.Controls.Add(Me.lblDCT)
        Me.Frame2.Controls.Add(Me.lblDOT)
        Me.Frame2.Controls.Add(Me.Label25)
        Me.Frame2.Controls.Add(Me.lblOT)
        Me.Frame2.Controls.Add(Me.Label21)
        Me.Frame2.Controls.Add(Me.Label20)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(337, 6)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(231, 479)
        Me.Frame2.TabIndex = 46
        Me.Frame2.TabStop = false
        Me.Frame2.Text = "Lock Parameters"
        '
        'fraNotArmSettings
        '
        Me.fraNotArmSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.fraNotArmSettings.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb3D
        Me.fraNotArmSettings.BackColor = System.Drawing.SystemColors.Control
        Me.fraNotArmSettings.Controls.Add(Me.lblNP)
        Me.fraNotArmSettings.Controls.Add(Me.Label28)
        Me.fraNotArmSettings.Controls.Add(Me.lblDNP)
        Me.fraNotArmSettings.Controls.Add(Me.lblDPM)
        Me.fraNotArmSettings.Controls.Add(Me.Label23)
        Me.fraNotArmSettings.Controls.Add(Me.lblPM)
        Me.fraNotArmSettings.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraNotArmSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraNotArmSettings.Location = New System.Drawing.Point(8, 126)
        Me.fraNotArmSettings.Name = "fraNotArmSettings"
        Me.fraNotArmSettings.Size = New System.Drawing.Size(216, 45)
        Me.fraNotArmSettings.TabIndex = 111
        '
        'lblNP
        '
        Me.lblNP.BackColor = System.Drawing.SystemColors.Control
        Me.lblNP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblNP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNP.Location = New System.Drawing.Point(98, 24)
        Me.lblNP.Name = "lblNP"
        Me.lblNP.Size = New System.Drawing.Size(38, 17)
        Me.lblNP.TabIndex = 117
        '
        'Label28
        '
        Me.Label28.AutoSize = true
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(4, 24)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(81, 13)
        Me.Label28.TabIndex = 116
        Me.Label28.Text = "No PIN Req'd:"
        '
        'lblDNP
        '
        Me.lblDNP.BackColor = System.Drawing.SystemColors.Control
        Me.lblDNP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDNP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDNP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDNP.Location = New System.Drawing.Point(146, 24)
        Me.lblDNP.Name = "lblDNP"
        Me.lblDNP.Size = New System.Drawing.Size(38, 17)
        Me.lblDNP.TabIndex = 115
        '
        'lblDPM
        '
        Me.lblDPM.BackColor = System.Drawing.SystemColors.Control
        Me.lblDPM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDPM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDPM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDPM.Location = New System.Drawing.Point(146, 0)
        Me.lblDPM.Name = "lblDPM"
        Me.lblDPM.Size = New System.Drawing.Size(38, 17)
        Me.lblDPM.TabIndex = 114
        '
        'Label23
        '
        Me.Label23.AutoSize = true
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(91, 13)
        Me.Label23.TabIndex = 113
        Me.Label23.Text = "Passage Mode:"
        '
        'lblPM
        '
        Me.lblPM.BackColor = System.Drawing.SystemColors.Control
        Me.lblPM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblPM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPM.Location = New System.Drawing.Point(98, 0)
        Me.lblPM.Name = "lblPM"
        Me.lblPM.Size = New System.Drawing.Size(38, 17)
        Me.lblPM.TabIndex = 112
        '
        'fraUelock
        '
        Me.fraUelock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.fraUelock.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb3D
        Me.fraUelock.BackColor = System.Drawing.SystemColors.Control
        Me.fraUelock.Controls.Add(Me.lbl8)
        Me.fraUelock.Controls.Add(Me.lblSwAlarm)
        Me.fraUelock.Controls.Add(Me.lblDSwAlarm)
        Me.fraUelock.Controls.Add(Me.lblDoorSw)
        Me.fraUelock.Controls.Add(Me.lblSwitchYN)
        Me.fraUelock.Controls.Add(Me.lblDSwitchYN)
        Me.fraUelock.Controls.Add(Me.Label1)
        Me.fraUelock.Controls.Add(Me.lblLatch)
        Me.fraUelock.Controls.Add(Me.lblDLatch)
        Me.fraUelock.Controls.Add(Me.lblDLV)
        Me.fraUelock.Controls.Add(Me.Label11)
        Me.fraUelock.Controls.Add(Me.lblLV)
        Me.fraUelock.Controls.Add(Me.lblStarIfLocked)
        Me.fraUelock.Controls.Add(Me.Label4)
        Me.fraUelock.Controls.Add(Me.lblPwrSave)
        Me.fraUelock.Controls.Add(Me.lblDPwrSave)
        Me.fraUelock.Controls.Add(Me.Label2)
        Me.fraUelock.Controls.Add(Me.lblLowBatt)
        Me.fraUelock.Controls.Add(Me.lblDLowBatt)
        Me.fraUelock.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraUelock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraUelock.Location = New System.Drawing.Point(8, 174)
        Me.fraUelock.Name = "fraUelock"
        Me.fraUelock.Size = New System.Drawing.Size(216, 175)
        Me.fraUelock.TabIndex = 64
        '
        'lbl8
        '
        Me.lbl8.AutoSize = true
        Me.lbl8.BackColor = System.Drawing.SystemColors.Control
        Me.lbl8.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl8.Location = New System.Drawing.Point(4, 94)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.Size = New System.Drawing.Size(84, 13)
        Me.lbl8.TabIndex = 99
        Me.lbl8.Text = "Switch Alarm:"
        '
        'lblSwAlarm
        '
        Me.lblSwAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.lblSwAlarm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSwAlarm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSwAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSwAlarm.Location = New System.Drawing.Point(88, 94)
        Me.lblSwAlarm.Name = "lblSwAlarm"
        Me.lblSwAlarm.Size = New System.Drawing.Size(50, 17)
        Me.lblSwAlarm.TabIndex = 98
        '
        'lblDSwAlarm
        '
        Me.lblDSwAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.lblDSwAlarm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDSwAlarm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDSwAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDSwAlarm.Location = New System.Drawing.Point(138, 94)
        Me.lblDSwAlarm.Name = "lblDSwAlarm"
        Me.lblDSwAlarm.Size = New System.Drawing.Size(50, 17)
        Me.lblDSwAlarm.TabIndex = 97
        '
        'lblDoorSw
        '
        Me.lblDoorSw.AutoSize = true
        Me.lblDoorSw.BackColor = System.Drawing.SystemColors.Control
        Me.lblDoorSw.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblDoorSw.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDoorSw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDoorSw.Location = New System.Drawing.Point(4, 72)
        Me.lblDoorSw.Name = "lblDoorSw"
        Me.lblDoorSw.Size = New System.Drawing.Size(77, 13)
        Me.lblDoorSw.TabIndex = 96
        Me.lblDoorSw.Text = "Door Switch:"
        '
        'lblSwitchYN
        '
        Me.lblSwitchYN.BackColor = System.Drawing.SystemColors.Control
        Me.lblSwitchYN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSwitchYN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSwitchYN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSwitchYN.Location = New System.Drawing.Point(98, 72)
        Me.lblSwitchYN.Name = "lblSwitchYN"
        Me.lblSwitchYN.Size = New System.Drawing.Size(38, 17)
        Me.lblSwitchYN.TabIndex = 95
        '
        'lblDSwitchYN
        '
        Me.lblDSwitchYN.BackColor = System.Drawing.SystemColors.Control
        Me.lblDSwitchYN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDSwitchYN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDSwitchYN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDSwitchYN.Location = New System.Drawing.Point(146, 72)
        Me.lblDSwitchYN.Name = "lblDSwitchYN"
        Me.lblDSwitchYN.Size = New System.Drawing.Size(38, 17)
        Me.lblDSwitchYN.TabIndex = 94
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(4, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 80
        Me.Label1.Text = "Latches:"
        '
        'lblLatch
        '
        Me.lblLatch.BackColor = System.Drawing.SystemColors.Control
        Me.lblLatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLatch.Font = New System.Drawing.Font("Tahoma", 8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLatch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLatch.Location = New System.Drawing.Point(60, 116)
        Me.lblLatch.Name = "lblLatch"
        Me.lblLatch.Size = New System.Drawing.Size(68, 17)
        Me.lblLatch.TabIndex = 79
        '
        'lblDLatch
        '
        Me.lblDLatch.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDLatch.Font = New System.Drawing.Font("Tahoma", 8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDLatch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLatch.Location = New System.Drawing.Point(128, 116)
        Me.lblDLatch.Name = "lblDLatch"
        Me.lblDLatch.Size = New System.Drawing.Size(68, 17)
        Me.lblDLatch.TabIndex = 78
        '
        'lblDLV
        '
        Me.lblDLV.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDLV.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDLV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLV.Location = New System.Drawing.Point(146, 50)
        Me.lblDLV.Name = "lblDLV"
        Me.lblDLV.Size = New System.Drawing.Size(38, 17)
        Me.lblDLV.TabIndex = 74
        '
        'Label11
        '
        Me.Label11.AutoSize = true
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(4, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 13)
        Me.Label11.TabIndex = 73
        Me.Label11.Text = "Lock Voltage:"
        '
        'lblLV
        '
        Me.lblLV.BackColor = System.Drawing.SystemColors.Control
        Me.lblLV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLV.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLV.Location = New System.Drawing.Point(98, 50)
        Me.lblLV.Name = "lblLV"
        Me.lblLV.Size = New System.Drawing.Size(38, 17)
        Me.lblLV.TabIndex = 72
        '
        'lblStarIfLocked
        '
        Me.lblStarIfLocked.AutoSize = true
        Me.lblStarIfLocked.BackColor = System.Drawing.SystemColors.Control
        Me.lblStarIfLocked.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStarIfLocked.Font = New System.Drawing.Font("Microsoft Sans Serif", 6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblStarIfLocked.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStarIfLocked.Location = New System.Drawing.Point(30, 65)
        Me.lblStarIfLocked.Name = "lblStarIfLocked"
        Me.lblStarIfLocked.Size = New System.Drawing.Size(63, 9)
        Me.lblStarIfLocked.TabIndex = 71
        Me.lblStarIfLocked.Text = "*Permanently set"
        Me.lblStarIfLocked.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblStarIfLocked.Visible = false
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(4, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 70
        Me.Label4.Text = "LCD Shutoff:"
        '
        'lblPwrSave
        '
        Me.lblPwrSave.BackColor = System.Drawing.SystemColors.Control
        Me.lblPwrSave.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPwrSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblPwrSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPwrSave.Location = New System.Drawing.Point(98, 6)
        Me.lblPwrSave.Name = "lblPwrSave"
        Me.lblPwrSave.Size = New System.Drawing.Size(38, 17)
        Me.lblPwrSave.TabIndex = 69
        '
        'lblDPwrSave
        '
        Me.lblDPwrSave.BackColor = System.Drawing.SystemColors.Control
        Me.lblDPwrSave.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDPwrSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDPwrSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDPwrSave.Location = New System.Drawing.Point(146, 6)
        Me.lblDPwrSave.Name = "lblDPwrSave"
        Me.lblDPwrSave.Size = New System.Drawing.Size(38, 17)
        Me.lblDPwrSave.TabIndex = 68
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(4, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 67
        Me.Label2.Text = "Lock Secure:"
        '
        'lblLowBatt
        '
        Me.lblLowBatt.BackColor = System.Drawing.SystemColors.Control
        Me.lblLowBatt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLowBatt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLowBatt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLowBatt.Location = New System.Drawing.Point(98, 28)
        Me.lblLowBatt.Name = "lblLowBatt"
        Me.lblLowBatt.Size = New System.Drawing.Size(38, 17)
        Me.lblLowBatt.TabIndex = 66
        '
        'lblDLowBatt
        '
        Me.lblDLowBatt.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLowBatt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDLowBatt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDLowBatt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLowBatt.Location = New System.Drawing.Point(146, 28)
        Me.lblDLowBatt.Name = "lblDLowBatt"
        Me.lblDLowBatt.Size = New System.Drawing.Size(38, 17)
        Me.lblDLowBatt.TabIndex = 65
        '
        'fraWLANTimes
        '
        Me.fraWLANTimes.BackColor = System.Drawing.SystemColors.Control
        Me.fraWLANTimes.Controls.Add(Me.lblMAC)
        Me.fraWLANTimes.Controls.Add(Me.lbl43)
        Me.fraWLANTimes.Controls.Add(Me.lblDLANTimes)
        Me.fraWLANTimes.Controls.Add(Me.lblLLANTimes)
        Me.fraWLANTimes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraWLANTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWLANTimes.Location = New System.Drawing.Point(9, 359)
        Me.fraWLANTimes.Name = "fraWLANTimes"
        Me.fraWLANTimes.Size = New System.Drawing.Size(195, 57)
        Me.fraWLANTimes.TabIndex = 38
        Me.fraWLANTimes.TabStop = false
        Me.fraWLANTimes.Text = "Networked eLock Scheduler:"
        Me.fraWLANTimes.Visible = false
        '
        'lblMAC
        '
        Me.lblMAC.BackColor = System.Drawing.SystemColors.Control
        Me.lblMAC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMAC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblMAC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMAC.Location = New System.Drawing.Point(45, 35)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(138, 17)
        Me.lblMAC.TabIndex = 42
        Me.lblMAC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl43
        '
        Me.lbl43.BackColor = System.Drawing.SystemColors.Control
        Me.lbl43.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lbl43.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl43.Location = New System.Drawing.Point(8, 37)
        Me.lbl43.Name = "lbl43"
        Me.lbl43.Size = New System.Drawing.Size(35, 17)
        Me.lbl43.TabIndex = 41
        Me.lbl43.Text = "MAC:"
        '
        'lblDLANTimes
        '
        Me.lblDLANTimes.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLANTimes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDLANTimes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDLANTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLANTimes.Location = New System.Drawing.Point(100, 14)
        Me.lblDLANTimes.Name = "lblDLANTimes"
        Me.lblDLANTimes.Size = New System.Drawing.Size(90, 17)
        Me.lblDLANTimes.TabIndex = 40
        Me.lblDLANTimes.Text = " "
        '
        'lblLLANTimes
        '
        Me.lblLLANTimes.BackColor = System.Drawing.SystemColors.Control
        Me.lblLLANTimes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLLANTimes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLLANTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLLANTimes.Location = New System.Drawing.Point(5, 14)
        Me.lblLLANTimes.Name = "lblLLANTimes"
        Me.lblLLANTimes.Size = New System.Drawing.Size(90, 17)
        Me.lblLLANTimes.TabIndex = 39
        Me.lblLLANTimes.Text = " "
        '
        'fraSnap
        '
        Me.fraSnap.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vb3D
        Me.fraSnap.BackColor = System.Drawing.SystemColors.Control
        Me.fraSnap.Controls.Add(Me.lblLCAC)
        Me.fraSnap.Controls.Add(Me.lblDCAC)
        Me.fraSnap.Controls.Add(Me.lblCAC)
        Me.fraSnap.Controls.Add(Me.lblDTilt)
        Me.fraSnap.Controls.Add(Me.lblTiltSensitivity)
        Me.fraSnap.Controls.Add(Me.lblLTilt)
        Me.fraSnap.Controls.Add(Me.lblLTiltAlarmTime)
        Me.fraSnap.Controls.Add(Me.Label5)
        Me.fraSnap.Controls.Add(Me.lblDTiltAlarmTime)
        Me.fraSnap.Controls.Add(Me.lblLLockOnShake)
        Me.fraSnap.Controls.Add(Me.Labl5)
        Me.fraSnap.Controls.Add(Me.lblDLockOnShake)
        Me.fraSnap.Controls.Add(Me.lblDrawerAlarm)
        Me.fraSnap.Controls.Add(Me.lblDAlarm)
        Me.fraSnap.Controls.Add(Me.lblLAlarm)
        Me.fraSnap.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraSnap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSnap.Location = New System.Drawing.Point(8, 174)
        Me.fraSnap.Name = "fraSnap"
        Me.fraSnap.Size = New System.Drawing.Size(197, 119)
        Me.fraSnap.TabIndex = 81
        Me.fraSnap.Visible = false
        '
        'lblLCAC
        '
        Me.lblLCAC.BackColor = System.Drawing.SystemColors.Control
        Me.lblLCAC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLCAC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLCAC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLCAC.Location = New System.Drawing.Point(104, 88)
        Me.lblLCAC.Name = "lblLCAC"
        Me.lblLCAC.Size = New System.Drawing.Size(33, 17)
        Me.lblLCAC.TabIndex = 106
        '
        'lblDCAC
        '
        Me.lblDCAC.BackColor = System.Drawing.SystemColors.Control
        Me.lblDCAC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDCAC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDCAC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDCAC.Location = New System.Drawing.Point(152, 88)
        Me.lblDCAC.Name = "lblDCAC"
        Me.lblDCAC.Size = New System.Drawing.Size(33, 17)
        Me.lblDCAC.TabIndex = 105
        '
        'lblCAC
        '
        Me.lblCAC.BackColor = System.Drawing.SystemColors.Control
        Me.lblCAC.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblCAC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblCAC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCAC.Location = New System.Drawing.Point(4, 88)
        Me.lblCAC.Name = "lblCAC"
        Me.lblCAC.Size = New System.Drawing.Size(85, 17)
        Me.lblCAC.TabIndex = 104
        Me.lblCAC.Text = "CAC:"
        '
        'lblDTilt
        '
        Me.lblDTilt.BackColor = System.Drawing.SystemColors.Control
        Me.lblDTilt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDTilt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDTilt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDTilt.Location = New System.Drawing.Point(152, 0)
        Me.lblDTilt.Name = "lblDTilt"
        Me.lblDTilt.Size = New System.Drawing.Size(33, 17)
        Me.lblDTilt.TabIndex = 93
        '
        'lblTiltSensitivity
        '
        Me.lblTiltSensitivity.AutoSize = true
        Me.lblTiltSensitivity.BackColor = System.Drawing.SystemColors.Control
        Me.lblTiltSensitivity.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblTiltSensitivity.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTiltSensitivity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTiltSensitivity.Location = New System.Drawing.Point(4, 0)
        Me.lblTiltSensitivity.Name = "lblTiltSensitivity"
        Me.lblTiltSensitivity.Size = New System.Drawing.Size(91, 13)
        Me.lblTiltSensitivity.TabIndex = 92
        Me.lblTiltSensitivity.Text = "Tilt Sensitivity:"
        '
        'lblLTilt
        '
        Me.lblLTilt.BackColor = System.Drawing.SystemColors.Control
        Me.lblLTilt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLTilt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLTilt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLTilt.Location = New System.Drawing.Point(104, 0)
        Me.lblLTilt.Name = "lblLTilt"
        Me.lblLTilt.Size = New System.Drawing.Size(33, 17)
        Me.lblLTilt.TabIndex = 91
        '
        'lblLTiltAlarmTime
        '
        Me.lblLTiltAlarmTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblLTiltAlarmTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLTiltAlarmTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLTiltAlarmTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLTiltAlarmTime.Location = New System.Drawing.Point(104, 24)
        Me.lblLTiltAlarmTime.Name = "lblLTiltAlarmTime"
        Me.lblLTiltAlarmTime.Size = New System.Drawing.Size(33, 17)
        Me.lblLTiltAlarmTime.TabIndex = 90
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(4, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 13)
        Me.Label5.TabIndex = 89
        Me.Label5.Text = "Tilt Alarm Time:"
        '
        'lblDTiltAlarmTime
        '
        Me.lblDTiltAlarmTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblDTiltAlarmTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDTiltAlarmTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDTiltAlarmTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDTiltAlarmTime.Location = New System.Drawing.Point(152, 24)
        Me.lblDTiltAlarmTime.Name = "lblDTiltAlarmTime"
        Me.lblDTiltAlarmTime.Size = New System.Drawing.Size(33, 17)
        Me.lblDTiltAlarmTime.TabIndex = 88
        '
        'lblLLockOnShake
        '
        Me.lblLLockOnShake.BackColor = System.Drawing.SystemColors.Control
        Me.lblLLockOnShake.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLLockOnShake.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLLockOnShake.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLLockOnShake.Location = New System.Drawing.Point(104, 46)
        Me.lblLLockOnShake.Name = "lblLLockOnShake"
        Me.lblLLockOnShake.Size = New System.Drawing.Size(33, 17)
        Me.lblLLockOnShake.TabIndex = 87
        '
        'Labl5
        '
        Me.Labl5.BackColor = System.Drawing.SystemColors.Control
        Me.Labl5.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Labl5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Labl5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Labl5.Location = New System.Drawing.Point(4, 46)
        Me.Labl5.Name = "Labl5"
        Me.Labl5.Size = New System.Drawing.Size(93, 17)
        Me.Labl5.TabIndex = 86
        Me.Labl5.Text = "Lock On Shake:"
        '
        'lblDLockOnShake
        '
        Me.lblDLockOnShake.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLockOnShake.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDLockOnShake.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDLockOnShake.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLockOnShake.Location = New System.Drawing.Point(152, 46)
        Me.lblDLockOnShake.Name = "lblDLockOnShake"
        Me.lblDLockOnShake.Size = New System.Drawing.Size(33, 17)
        Me.lblDLockOnShake.TabIndex = 85
        '
        'lblDrawerAlarm
        '
        Me.lblDrawerAlarm.AutoSize = true
        Me.lblDrawerAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.lblDrawerAlarm.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblDrawerAlarm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDrawerAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDrawerAlarm.Location = New System.Drawing.Point(4, 68)
        Me.lblDrawerAlarm.Name = "lblDrawerAlarm"
        Me.lblDrawerAlarm.Size = New System.Drawing.Size(88, 13)
        Me.lblDrawerAlarm.TabIndex = 84
        Me.lblDrawerAlarm.Text = "Drawer Alarm:"
        '
        'lblDAlarm
        '
        Me.lblDAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.lblDAlarm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDAlarm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDAlarm.Location = New System.Drawing.Point(152, 68)
        Me.lblDAlarm.Name = "lblDAlarm"
        Me.lblDAlarm.Size = New System.Drawing.Size(33, 17)
        Me.lblDAlarm.TabIndex = 83
        '
        'lblLAlarm
        '
        Me.lblLAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.lblLAlarm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLAlarm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLAlarm.Location = New System.Drawing.Point(104, 68)
        Me.lblLAlarm.Name = "lblLAlarm"
        Me.lblLAlarm.Size = New System.Drawing.Size(33, 17)
        Me.lblLAlarm.TabIndex = 82
        '
        'lblDVolume
        '
        Me.lblDVolume.BackColor = System.Drawing.SystemColors.Control
        Me.lblDVolume.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDVolume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDVolume.Location = New System.Drawing.Point(154, 76)
        Me.lblDVolume.Name = "lblDVolume"
        Me.lblDVolume.Size = New System.Drawing.Size(38, 17)
        Me.lblDVolume.TabIndex = 77
        '
        'lblAudioVolume
        '
        Me.lblAudioVolume.BackColor = System.Drawing.SystemColors.Control
        Me.lblAudioVolume.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblAudioVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblAudioVolume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAudioVolume.Location = New System.Drawing.Point(12, 76)
        Me.lblAudioVolume.Name = "lblAudioVolume"
        Me.lblAudioVolume.Size = New System.Drawing.Size(91, 17)
        Me.lblAudioVolume.TabIndex = 76
        Me.lblAudioVolume.Text = "Audio Volume:"
        '
        'lblLVolume
        '
        Me.lblLVolume.BackColor = System.Drawing.SystemColors.Control
        Me.lblLVolume.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLVolume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLVolume.Location = New System.Drawing.Point(106, 76)
        Me.lblLVolume.Name = "lblLVolume"
        Me.lblLVolume.Size = New System.Drawing.Size(38, 17)
        Me.lblLVolume.TabIndex = 75
        '
        'lblDLK
        '
        Me.lblDLK.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDLK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDLK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLK.Location = New System.Drawing.Point(134, 100)
        Me.lblDLK.Name = "lblDLK"
        Me.lblDLK.Size = New System.Drawing.Size(64, 17)
        Me.lblDLK.TabIndex = 34
        '
        'lblLK
        '
        Me.lblLK.BackColor = System.Drawing.SystemColors.Control
        Me.lblLK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLK.Location = New System.Drawing.Point(69, 100)
        Me.lblLK.Name = "lblLK"
        Me.lblLK.Size = New System.Drawing.Size(64, 17)
        Me.lblLK.TabIndex = 33
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(12, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(57, 17)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Lockout:"
        '
        'lblCT
        '
        Me.lblCT.BackColor = System.Drawing.SystemColors.Control
        Me.lblCT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCT.Font = New System.Drawing.Font("Tahoma", 7!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblCT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCT.Location = New System.Drawing.Point(106, 32)
        Me.lblCT.Name = "lblCT"
        Me.lblCT.Size = New System.Drawing.Size(38, 17)
        Me.lblCT.TabIndex = 28
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(12, 32)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(89, 17)
        Me.Label24.TabIndex = 27
        Me.Label24.Text = "Access Type:"
        '
        'lblDCT
        '
        Me.lblDCT.BackColor = System.Drawing.SystemColors.Control
        Me.lblDCT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDCT.Font = New System.Drawing.Font("Tahoma", 7!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDCT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDCT.Location = New System.Drawing.Point(154, 32)
        Me.lblDCT.Name = "lblDCT"
        Me.lblDCT.Size = New System.Drawing.Size(38, 17)
        Me.lblDCT.TabIndex = 26
        '
        'lblDOT
        '
        Me.lblDOT.BackColor = System.Drawing.SystemColors.Control
        Me.lblDOT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDOT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDOT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDOT.Location = New System.Drawing.Point(154, 54)
        Me.lblDOT.Name = "lblDOT"
        Me.lblDOT.Size = New System.Drawing.Size(38, 17)
        Me.lblDOT.TabIndex = 25
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(12, 54)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(89, 17)
        Me.Label25.TabIndex = 24
        Me.Label25.Text = "Open Time:"
        '
        'lblOT
        '
        Me.lblOT.BackColor = System.Drawing.SystemColors.Control
        Me.lblOT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblOT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOT.Location = New System.Drawing.Point(106, 54)
        Me.lblOT.Name = "lblOT"
        Me.lblOT.Size = New System.Drawing.Size(38, 17)
        Me.lblOT.TabIndex = 23
        '
        'Label21
        '
        Me.Label21.AutoSize = true
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline),System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(144, 16)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(61, 13)
        Me.Label21.TabIndex = 22
        Me.Label21.Text = "Database"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline),System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(104, 16)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(33, 17)
        Me.Label20.TabIndex = 21
        Me.Label20.Text = "Lock"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLT
        '
        Me.lblLT.BackColor = System.Drawing.SystemColors.Control
        Me.lblLT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLT.Location = New System.Drawing.Point(168, 229)
        Me.lblLT.Name = "lblLT"
        Me.lblLT.Size = New System.Drawing.Size(162, 17)
        Me.lblLT.TabIndex = 101
        '
        'LabelLockNameTab3
        '
        Me.LabelLockNameTab3.BackColor = System.Drawing.SystemColors.Control
        Me.LabelLockNameTab3.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.LabelLockNameTab3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.LabelLockNameTab3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelLockNameTab3.Location = New System.Drawing.Point(19, 14)
        Me.LabelLockNameTab3.Name = "LabelLockNameTab3"
        Me.LabelLockNameTab3.Size = New System.Drawing.Size(119, 17)
        Me.LabelLockNameTab3.TabIndex = 51
        Me.LabelLockNameTab3.Text = "Lock Name:"
        Me.LabelLockNameTab3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLockType
        '
        Me.lblLockType.AutoSize = true
        Me.lblLockType.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockType.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLockType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLockType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockType.Location = New System.Drawing.Point(56, 234)
        Me.lblLockType.Name = "lblLockType"
        Me.lblLockType.Size = New System.Drawing.Size(106, 13)
        Me.lblLockType.TabIndex = 100
        Me.lblLockType.Text = "Lock Type (Lock):"
        '
        'lblLockNameTab3
        '
        Me.lblLockNameTab3.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockNameTab3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLockNameTab3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLockNameTab3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockNameTab3.Location = New System.Drawing.Point(143, 14)
        Me.lblLockNameTab3.Name = "lblLockNameTab3"
        Me.lblLockNameTab3.Size = New System.Drawing.Size(180, 17)
        Me.lblLockNameTab3.TabIndex = 50
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Location = New System.Drawing.Point(143, 62)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(180, 17)
        Me.lblVersion.TabIndex = 49
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(19, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(119, 17)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "Firmware Date:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLockDate
        '
        Me.lblLockDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLockDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLockDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockDate.Location = New System.Drawing.Point(169, 182)
        Me.lblLockDate.Name = "lblLockDate"
        Me.lblLockDate.Size = New System.Drawing.Size(161, 17)
        Me.lblLockDate.TabIndex = 47
        '
        'lblFwType
        '
        Me.lblFwType.BackColor = System.Drawing.SystemColors.Control
        Me.lblFwType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFwType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblFwType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFwType.Location = New System.Drawing.Point(143, 110)
        Me.lblFwType.Name = "lblFwType"
        Me.lblFwType.Size = New System.Drawing.Size(180, 17)
        Me.lblFwType.TabIndex = 45
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(19, 110)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(119, 17)
        Me.Label13.TabIndex = 44
        Me.Label13.Text = "Firmware Type:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(19, 62)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(119, 17)
        Me.Label10.TabIndex = 43
        Me.Label10.Text = "Firmware Version:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFwDate
        '
        Me.lblFwDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblFwDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFwDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblFwDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFwDate.Location = New System.Drawing.Point(143, 86)
        Me.lblFwDate.Name = "lblFwDate"
        Me.lblFwDate.Size = New System.Drawing.Size(180, 17)
        Me.lblFwDate.TabIndex = 42
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(9, 182)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(153, 17)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "Last Lock Check-in:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(1, 206)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(161, 17)
        Me.Label16.TabIndex = 40
        Me.Label16.Text = "Current Server Date/Time:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSystemDate
        '
        Me.lblSystemDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblSystemDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSystemDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblSystemDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSystemDate.Location = New System.Drawing.Point(169, 206)
        Me.lblSystemDate.Name = "lblSystemDate"
        Me.lblSystemDate.Size = New System.Drawing.Size(161, 17)
        Me.lblSystemDate.TabIndex = 39
        '
        'lblLockSN
        '
        Me.lblLockSN.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockSN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLockSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLockSN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockSN.Location = New System.Drawing.Point(143, 38)
        Me.lblLockSN.Name = "lblLockSN"
        Me.lblLockSN.Size = New System.Drawing.Size(180, 17)
        Me.lblLockSN.TabIndex = 38
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(19, 38)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(119, 17)
        Me.Label17.TabIndex = 37
        Me.Label17.Text = "Lock Serial Number:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFb
        '
        Me.lblFb.BackColor = System.Drawing.SystemColors.Control
        Me.lblFb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblFb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFb.Location = New System.Drawing.Point(168, 277)
        Me.lblFb.Name = "lblFb"
        Me.lblFb.Size = New System.Drawing.Size(162, 17)
        Me.lblFb.TabIndex = 104
        '
        'VB6Label3
        '
        Me.VB6Label3.AutoSize = true
        Me.VB6Label3.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label3.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.VB6Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.VB6Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label3.Location = New System.Drawing.Point(79, 278)
        Me.VB6Label3.Name = "VB6Label3"
        Me.VB6Label3.Size = New System.Drawing.Size(83, 13)
        Me.VB6Label3.TabIndex = 105
        Me.VB6Label3.Text = "Feature Byte:"
        '
        'eLock2_frmReadWrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(590, 577)
        Me.Controls.Add(Me.cmdUpdateNow)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.SSTab1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MDIChild = true
        Me.MinimumSize = New System.Drawing.Size(606, 615)
        Me.Name = "eLock2_frmReadWrite"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Read / Write Lock"
        CType(Me.imgSmall,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SSTab1,System.ComponentModel.ISupportInitialize).EndInit
        Me.SSTab1.ResumeLayout(false)
        Me.SSTab1_TabPage0.ResumeLayout(false)
        CType(Me.lvLocks,System.ComponentModel.ISupportInitialize).EndInit
        Me.SSTab1_TabPage1.ResumeLayout(false)
        Me.fraSlots.ResumeLayout(false)
        Me.fraSlots.PerformLayout
        Me.fraHeader.ResumeLayout(false)
        Me.SSTab1_TabPage2.ResumeLayout(false)
        Me.fraAutoArchive.ResumeLayout(false)
        Me.fraAutoArchive.PerformLayout
        Me.fraATType.ResumeLayout(false)
        Me.fraLogList.ResumeLayout(false)
        Me.SSTab1_TabPage3.ResumeLayout(false)
        Me.SSTab1_TabPage3.PerformLayout
        Me.Frame2.ResumeLayout(false)
        Me.Frame2.PerformLayout
        Me.fraNotArmSettings.ResumeLayout(false)
        Me.fraNotArmSettings.PerformLayout
        Me.fraUelock.ResumeLayout(false)
        Me.fraUelock.PerformLayout
        Me.fraWLANTimes.ResumeLayout(false)
        Me.fraSnap.ResumeLayout(false)
        Me.fraSnap.PerformLayout
        Me.ResumeLayout(false)

End Sub
#End Region 
End Class
