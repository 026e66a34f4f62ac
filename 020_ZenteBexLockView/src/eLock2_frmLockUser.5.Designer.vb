Partial Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmdRefresh = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdReport = New DorteTia.VB6Library.VB6CommandButton()
        Me.tmrGetExclusive = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.chkFCUser = New DevExpress.XtraEditors.CheckEdit()
        Me.cmdPRIRALIXToolTip = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtSuperLabel = New DorteTia.VB6Library.VB6TextBox()
        Me.chkSuper = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmdSearch = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraAccessTypeUser = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chk33B = New DevExpress.XtraEditors.CheckEdit()
        Me.optCACUser = New DorteTia.VB6Library.VB6OptionButton()
        Me.optPCuser = New DorteTia.VB6Library.VB6OptionButton()
        Me.optPBuser = New DorteTia.VB6Library.VB6OptionButton()
        Me.optMSuser = New DorteTia.VB6Library.VB6OptionButton()
        Me.optBCuser = New DorteTia.VB6Library.VB6OptionButton()
        Me.cmdReportNewUsers = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraDual = New DorteTia.VB6Library.VB6Frame()
        Me.txtDual = New DorteTia.VB6Library.VB6TextBox()
        Me.txtDualRetype = New DorteTia.VB6Library.VB6TextBox()
        Me.Label11 = New DorteTia.VB6Library.VB6Label()
        Me.Label17 = New DorteTia.VB6Library.VB6Label()
        Me.txtSuper = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdMsgUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdProxEntry = New DorteTia.VB6Library.VB6CommandButton()
        Me.chkUserPassage = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkDual = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtPINRetype = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdDayTime = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdRecycleBinUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdGenerate = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdUserEditCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdUserEditOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEditUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDelUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtPIN = New DorteTia.VB6Library.VB6TextBox()
        Me.txtCompany = New DorteTia.VB6Library.VB6TextBox()
        Me.txtFullName = New DorteTia.VB6Library.VB6TextBox()
        Me.txtUserName = New DorteTia.VB6Library.VB6TextBox()
        Me.lstUserEdit = New DorteTia.VB6Library.VB6ListBox()
        Me.cmdAddUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblUserMsgTotal = New DorteTia.VB6Library.VB6Label()
        Me.Label33 = New DorteTia.VB6Library.VB6Label()
        Me.lblReType = New DorteTia.VB6Library.VB6Label()
        Me.Label9 = New DorteTia.VB6Library.VB6Label()
        Me.lblCredDescription = New DorteTia.VB6Library.VB6Label()
        Me.Label7 = New DorteTia.VB6Library.VB6Label()
        Me.Label6 = New DorteTia.VB6Library.VB6Label()
        Me.Label5 = New DorteTia.VB6Library.VB6Label()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnAdv = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraLockVolt = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.opt6V = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt12V = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt9V = New DorteTia.VB6Library.VB6OptionButton()
        Me.lbl18 = New DorteTia.VB6Library.VB6Label()
        Me.chkAutoDST = New DevExpress.XtraEditors.CheckEdit()
        Me.cmdLatchConfig = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraNoLowPwr = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chkNoLowBatUnlk = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkTempLock = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraCmd = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdEditLock = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDeleteLock = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdFindSN = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdMsgLock = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdNotSync = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraInSync = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdReSync = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdView = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblSyncYN = New DorteTia.VB6Library.VB6Label()
        Me.lblInSync = New DorteTia.VB6Library.VB6Label()
        Me.fraSnapCmb = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtTiltAlarmTime = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbTilt = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblTAsecs = New DorteTia.VB6Library.VB6Label()
        Me.lblTiltAlarm = New DorteTia.VB6Library.VB6Label()
        Me.lblAudVol = New DorteTia.VB6Library.VB6Label()
        Me.lblTiltSens = New DorteTia.VB6Library.VB6Label()
        Me.fraLockName = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtLockLocation = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLockSN = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLockName = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLockFRC = New DorteTia.VB6Library.VB6TextBox()
        Me.txtManuf = New DorteTia.VB6Library.VB6TextBox()
        Me.lblLockLoc = New DorteTia.VB6Library.VB6Label()
        Me.lblLockSN = New DorteTia.VB6Library.VB6Label()
        Me.lblLockName = New DorteTia.VB6Library.VB6Label()
        Me.lblLockFRC = New DorteTia.VB6Library.VB6Label()
        Me.lblManuf = New DorteTia.VB6Library.VB6Label()
        Me.fraTimeSpecific = New DorteTia.VB6Library.VB6Frame()
        Me.cmbAMPM = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtRelockWarn = New DorteTia.VB6Library.VB6TextBox()
        Me.txtTSALhrs = New DorteTia.VB6Library.VB6TextBox()
        Me.txtTSALmins = New DorteTia.VB6Library.VB6TextBox()
        Me.lbl10_002 = New DorteTia.VB6Library.VB6Label()
        Me.lbl10_001 = New DorteTia.VB6Library.VB6Label()
        Me.lbl10_000 = New DorteTia.VB6Library.VB6Label()
        Me.lbl10_004 = New DorteTia.VB6Library.VB6Label()
        Me.fraNugentOrSRVSpecific = New DorteTia.VB6Library.VB6Frame()
        Me.fraIxreraOrSRVSpecific = Me.fraNugentOrSRVSpecific
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNugentOrSRVRelockWarning = New DorteTia.VB6Library.VB6TextBox()
        Me.txtIxreraOrSRVRelockWarning = Me.txtNugentOrSRVRelockWarning
        Me.cmdDoorSwitch = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraCombo = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmbBeepVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbPwrSave = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblBeep = New DorteTia.VB6Library.VB6Label()
        Me.lblPwrSave = New DorteTia.VB6Library.VB6Label()
        Me.cmdBadCred = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdLanTimes = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbTZ = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmdTemp = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAlertSetup = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdLockOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdLockCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.lstLocks = New DorteTia.VB6Library.VB6ListBox()
        Me.cmdAddLock = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraAccessTypeLock = New DorteTia.VB6Library.VB6Frame()
        Me.chkCACLock = New DorteTia.VB6Library.VB6CheckBox()
        Me.optBClock = New DorteTia.VB6Library.VB6OptionButton()
        Me.optPClock = New DorteTia.VB6Library.VB6OptionButton()
        Me.optMSlock = New DorteTia.VB6Library.VB6OptionButton()
        Me.optPBlock = New DorteTia.VB6Library.VB6OptionButton()
        Me.cmdAddVTC = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblLockTZ = New DorteTia.VB6Library.VB6Label()
        Me.lblLockMsgTotal = New DorteTia.VB6Library.VB6Label()
        Me.Label16 = New DorteTia.VB6Library.VB6Label()
        Me.fraSOAlarmShake = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chkLockOnShake = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkDrawerAlarm = New DorteTia.VB6Library.VB6CheckBox()
        Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.tvAccess = New DorteTia.VB6Library.VB6TreeView()
        Me.tvNoAccess = New DorteTia.VB6Library.VB6TreeView()
        Me.fraARbottom = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.rtbARCompleted = New DorteTia.VB6Library.VB6RichTextBox()
        Me.cmdARlockFinder = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdARuserFinder = New DorteTia.VB6Library.VB6CommandButton()
        Me.optLocksLeft = New DorteTia.VB6Library.VB6OptionButton()
        Me.optUsersLeft = New DorteTia.VB6Library.VB6OptionButton()
        Me.lblGroup1 = New DorteTia.VB6Library.VB6Label()
        Me.Label20 = New DorteTia.VB6Library.VB6Label()
        Me.cmdAdd = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAddAll = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdRemove = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdRemoveAll = New DorteTia.VB6Library.VB6CommandButton()
        Me.tvLeft = New DorteTia.VB6Library.VB6TreeView()
        Me.lblAccessDescr = New DorteTia.VB6Library.VB6Label()
        Me.lblTotalLocks = New DorteTia.VB6Library.VB6Label()
        Me.lblTotalUsers = New DorteTia.VB6Library.VB6Label()
        Me.lbl12 = New DorteTia.VB6Library.VB6Label()
        Me.lbl11 = New DorteTia.VB6Library.VB6Label()
        Me.lblLeft = New DorteTia.VB6Library.VB6Label()
        Me.lblNoAccess = New DorteTia.VB6Library.VB6Label()
        Me.lblAccess = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage2_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Shape2 = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.Shape1 = New DorteTia.VBPowerPack.VB6ShapePP()
        Me.SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.optRes = New DorteTia.VB6Library.VB6OptionButton()
        Me.lblUsers = New DorteTia.VB6Library.VB6Label()
        Me.Label24 = New DorteTia.VB6Library.VB6Label()
        Me.Label23 = New DorteTia.VB6Library.VB6Label()
        Me.cmdShowGroupUsers = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtGroupname = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdGroupOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdGroupCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAddGroup = New DorteTia.VB6Library.VB6CommandButton()
        Me.lstGroupEdit = New DorteTia.VB6Library.VB6ListBox()
        Me.cmdDeleteGroup = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEditGroup = New DorteTia.VB6Library.VB6CommandButton()
        Me.optNoRes = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraGroupRestrict = New DorteTia.VB6Library.VB6Frame()
        Me.cmdChkAllDay = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdChkAllTimes = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtToTime_000 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.txtFromTime_000 = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.cmbFromTime_000 = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkSetTime_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbToTime_000 = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkAllDay_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.lblDayAfter_000 = New DorteTia.VB6Library.VB6Label()
        Me.lbl26 = New DorteTia.VB6Library.VB6Label()
        Me.lbl25 = New DorteTia.VB6Library.VB6Label()
        Me.lbl23 = New DorteTia.VB6Library.VB6Label()
        Me.lbl24 = New DorteTia.VB6Library.VB6Label()
        Me.lblNotAvail_000 = New DorteTia.VB6Library.VB6Label()
        Me.fraGroupRestrict_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LinePRIRALIX_000 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.cmdPrintGroupUsers = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdAssign = New DorteTia.VB6Library.VB6CommandButton()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        CType(Me.chkFCUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraAccessTypeUser.SuspendLayout()
        CType(Me.chk33B.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraDual.SuspendLayout()
        Me.SSTab1_TabPage1.SuspendLayout()
        Me.fraLockVolt.SuspendLayout()
        CType(Me.chkAutoDST.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraNoLowPwr.SuspendLayout()
        Me.fraCmd.SuspendLayout()
        Me.fraInSync.SuspendLayout()
        Me.fraSnapCmb.SuspendLayout()
        Me.fraLockName.SuspendLayout()
        Me.fraTimeSpecific.SuspendLayout()
        Me.fraNugentOrSRVSpecific.SuspendLayout()
        Me.fraCombo.SuspendLayout()
        Me.fraAccessTypeLock.SuspendLayout()
        Me.fraSOAlarmShake.SuspendLayout()
        Me.SSTab1_TabPage2.SuspendLayout()
        Me.fraARbottom.SuspendLayout()
        CType(Me.rtbARCompleted, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1_TabPage3.SuspendLayout()
        Me.fraGroupRestrict.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefresh.Location = New System.Drawing.Point(303, 615)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(68, 25)
        Me.cmdRefresh.TabIndex = 187
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = False
        '
        'cmdReport
        '
        Me.cmdReport.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdReport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReport.Location = New System.Drawing.Point(11, 615)
        Me.cmdReport.Name = "cmdReport"
        Me.cmdReport.Size = New System.Drawing.Size(98, 25)
        Me.cmdReport.TabIndex = 186
        Me.cmdReport.Text = "Create Report"
        Me.cmdReport.UseVisualStyleBackColor = False
        Me.cmdReport.Visible = False
        '
        'tmrGetExclusive
        '
        Me.tmrGetExclusive.Enabled = False
        Me.tmrGetExclusive.Interval = 1
        Me.tmrGetExclusive.Name6 = "tmrGetExclusive"
        Me.tmrGetExclusive.ParentForm = Me
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(587, 615)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(76, 25)
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage3)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(671, 609)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = 0
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 105
        Me.SSTab1.TabMaxWidth = 0
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.chkFCUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdPRIRALIXToolTip)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtSuperLabel)
        Me.SSTab1_TabPage0.Controls.Add(Me.chkSuper)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdSearch)
        Me.SSTab1_TabPage0.Controls.Add(Me.fraAccessTypeUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdReportNewUsers)
        Me.SSTab1_TabPage0.Controls.Add(Me.fraDual)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtSuper)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdMsgUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdProxEntry)
        Me.SSTab1_TabPage0.Controls.Add(Me.chkUserPassage)
        Me.SSTab1_TabPage0.Controls.Add(Me.chkDual)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtPINRetype)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdDayTime)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdRecycleBinUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdGenerate)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdUserEditCancel)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdUserEditOK)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdEditUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdDelUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtPIN)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtCompany)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtFullName)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtUserName)
        Me.SSTab1_TabPage0.Controls.Add(Me.lstUserEdit)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdAddUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblUserMsgTotal)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label33)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblReType)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label9)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblCredDescription)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label7)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label6)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label5)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label4)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(663, 579)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "User Editor"
        '
        'chkFCUser
        '
        Me.chkFCUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFCUser.Enabled = False
        Me.chkFCUser.Location = New System.Drawing.Point(380, 160)
        Me.chkFCUser.Name = "chkFCUser"
        Me.chkFCUser.Properties.Appearance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFCUser.Properties.Appearance.Options.UseFont = True
        Me.chkFCUser.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.Transparent
        Me.chkFCUser.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.Transparent
        Me.chkFCUser.Properties.AppearanceDisabled.BorderColor = System.Drawing.Color.Transparent
        Me.chkFCUser.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Black
        Me.chkFCUser.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.chkFCUser.Properties.AppearanceDisabled.Options.UseBorderColor = True
        Me.chkFCUser.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.chkFCUser.Properties.Caption = "FC User"
        Me.chkFCUser.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.chkFCUser.Size = New System.Drawing.Size(67, 19)
        Me.chkFCUser.TabIndex = 192
        Me.chkFCUser.Visible = False
        '
        'cmdPRIRALIXToolTip
        '
        Me.cmdPRIRALIXToolTip.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPRIRALIXToolTip.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPRIRALIXToolTip.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPRIRALIXToolTip.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPRIRALIXToolTip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPRIRALIXToolTip.Location = New System.Drawing.Point(592, 456)
        Me.cmdPRIRALIXToolTip.Name = "cmdPRIRALIXToolTip"
        Me.cmdPRIRALIXToolTip.Size = New System.Drawing.Size(25, 25)
        Me.cmdPRIRALIXToolTip.TabIndex = 190
        Me.cmdPRIRALIXToolTip.Text = ". . ."
        Me.cmdPRIRALIXToolTip.UseVisualStyleBackColor = False
        '
        'txtSuperLabel
        '
        Me.txtSuperLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSuperLabel.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_FLAT
        Me.txtSuperLabel.BackColor = System.Drawing.SystemColors.Control
        Me.txtSuperLabel.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.VB6_NONE
        Me.txtSuperLabel.Enabled = False
        Me.txtSuperLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSuperLabel.Location = New System.Drawing.Point(480, 290)
        Me.txtSuperLabel.Name = "txtSuperLabel"
        Me.txtSuperLabel.Size = New System.Drawing.Size(105, 14)
        Me.txtSuperLabel.TabIndex = 85
        Me.txtSuperLabel.Text = "Supervisor Level:"
        Me.txtSuperLabel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkSuper
        '
        Me.chkSuper.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSuper.BackColor = System.Drawing.SystemColors.Control
        Me.chkSuper.Enabled = False
        Me.chkSuper.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSuper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSuper.Location = New System.Drawing.Point(466, 290)
        Me.chkSuper.Name = "chkSuper"
        Me.chkSuper.Size = New System.Drawing.Size(109, 17)
        Me.chkSuper.TabIndex = 111
        Me.chkSuper.Text = "Supervisor"
        Me.chkSuper.UseVisualStyleBackColor = False
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(8, 214)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(91, 25)
        Me.cmdSearch.TabIndex = 12
        Me.cmdSearch.Text = "User Search"
        Me.cmdSearch.UseVisualStyleBackColor = False
        '
        'fraAccessTypeUser
        '
        Me.fraAccessTypeUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraAccessTypeUser.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fraAccessTypeUser.BackColor = System.Drawing.SystemColors.Control
        Me.fraAccessTypeUser.Controls.Add(Me.chk33B)
        Me.fraAccessTypeUser.Controls.Add(Me.optCACUser)
        Me.fraAccessTypeUser.Controls.Add(Me.optPCuser)
        Me.fraAccessTypeUser.Controls.Add(Me.optPBuser)
        Me.fraAccessTypeUser.Controls.Add(Me.optMSuser)
        Me.fraAccessTypeUser.Controls.Add(Me.optBCuser)
        Me.fraAccessTypeUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAccessTypeUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAccessTypeUser.Location = New System.Drawing.Point(462, 128)
        Me.fraAccessTypeUser.Name = "fraAccessTypeUser"
        Me.fraAccessTypeUser.Size = New System.Drawing.Size(160, 95)
        Me.fraAccessTypeUser.TabIndex = 98
        '
        'chk33B
        '
        Me.chk33B.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk33B.Enabled = False
        Me.chk33B.Location = New System.Drawing.Point(111, 73)
        Me.chk33B.Name = "chk33B"
        Me.chk33B.Properties.Appearance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk33B.Properties.Appearance.Options.UseFont = True
        Me.chk33B.Properties.AppearanceDisabled.BackColor = System.Drawing.Color.Transparent
        Me.chk33B.Properties.AppearanceDisabled.BackColor2 = System.Drawing.Color.Transparent
        Me.chk33B.Properties.AppearanceDisabled.BorderColor = System.Drawing.Color.Transparent
        Me.chk33B.Properties.AppearanceDisabled.ForeColor = System.Drawing.Color.Black
        Me.chk33B.Properties.AppearanceDisabled.Options.UseBackColor = True
        Me.chk33B.Properties.AppearanceDisabled.Options.UseBorderColor = True
        Me.chk33B.Properties.AppearanceDisabled.Options.UseForeColor = True
        Me.chk33B.Properties.Caption = "33B"
        Me.chk33B.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.chk33B.Size = New System.Drawing.Size(42, 19)
        Me.chk33B.TabIndex = 193
        Me.chk33B.Visible = False
        '
        'optCACUser
        '
        Me.optCACUser.BackColor = System.Drawing.SystemColors.Control
        Me.optCACUser.Enabled = False
        Me.optCACUser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCACUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCACUser.Location = New System.Drawing.Point(2, 76)
        Me.optCACUser.Name = "optCACUser"
        Me.optCACUser.Size = New System.Drawing.Size(89, 17)
        Me.optCACUser.TabIndex = 152
        Me.optCACUser.TabStop = True
        Me.optCACUser.Text = "CAC Card"
        Me.optCACUser.UseVisualStyleBackColor = False
        Me.optCACUser.Visible = False
        '
        'optPCuser
        '
        Me.optPCuser.BackColor = System.Drawing.SystemColors.Control
        Me.optPCuser.Enabled = False
        Me.optPCuser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPCuser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPCuser.Location = New System.Drawing.Point(2, 25)
        Me.optPCuser.Name = "optPCuser"
        Me.optPCuser.Size = New System.Drawing.Size(133, 17)
        Me.optPCuser.TabIndex = 102
        Me.optPCuser.TabStop = True
        Me.optPCuser.Text = "ProxCard / iCLASS"
        Me.optPCuser.UseVisualStyleBackColor = False
        '
        'optPBuser
        '
        Me.optPBuser.BackColor = System.Drawing.SystemColors.Control
        Me.optPBuser.Enabled = False
        Me.optPBuser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPBuser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPBuser.Location = New System.Drawing.Point(2, 8)
        Me.optPBuser.Name = "optPBuser"
        Me.optPBuser.Size = New System.Drawing.Size(89, 17)
        Me.optPBuser.TabIndex = 101
        Me.optPBuser.TabStop = True
        Me.optPBuser.Text = "Pushbutton"
        Me.optPBuser.UseVisualStyleBackColor = False
        '
        'optMSuser
        '
        Me.optMSuser.BackColor = System.Drawing.SystemColors.Control
        Me.optMSuser.Enabled = False
        Me.optMSuser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMSuser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMSuser.Location = New System.Drawing.Point(2, 42)
        Me.optMSuser.Name = "optMSuser"
        Me.optMSuser.Size = New System.Drawing.Size(81, 17)
        Me.optMSuser.TabIndex = 100
        Me.optMSuser.TabStop = True
        Me.optMSuser.Text = "Magstripe"
        Me.optMSuser.UseVisualStyleBackColor = False
        '
        'optBCuser
        '
        Me.optBCuser.BackColor = System.Drawing.SystemColors.Control
        Me.optBCuser.Enabled = False
        Me.optBCuser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBCuser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optBCuser.Location = New System.Drawing.Point(2, 59)
        Me.optBCuser.Name = "optBCuser"
        Me.optBCuser.Size = New System.Drawing.Size(78, 17)
        Me.optBCuser.TabIndex = 99
        Me.optBCuser.TabStop = True
        Me.optBCuser.Text = "Bar Code"
        Me.optBCuser.UseVisualStyleBackColor = False
        Me.optBCuser.Visible = False
        '
        'cmdReportNewUsers
        '
        Me.cmdReportNewUsers.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReportNewUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReportNewUsers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReportNewUsers.Location = New System.Drawing.Point(8, 247)
        Me.cmdReportNewUsers.Name = "cmdReportNewUsers"
        Me.cmdReportNewUsers.Size = New System.Drawing.Size(91, 34)
        Me.cmdReportNewUsers.TabIndex = 13
        Me.cmdReportNewUsers.Text = "Name New Users"
        Me.cmdReportNewUsers.UseVisualStyleBackColor = False
        '
        'fraDual
        '
        Me.fraDual.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraDual.BackColor = System.Drawing.SystemColors.Control
        Me.fraDual.Controls.Add(Me.txtDual)
        Me.fraDual.Controls.Add(Me.txtDualRetype)
        Me.fraDual.Controls.Add(Me.Label11)
        Me.fraDual.Controls.Add(Me.Label17)
        Me.fraDual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDual.ForeColor = System.Drawing.SystemColors.WindowText
        Me.fraDual.Location = New System.Drawing.Point(380, 368)
        Me.fraDual.Name = "fraDual"
        Me.fraDual.Size = New System.Drawing.Size(267, 61)
        Me.fraDual.TabIndex = 87
        Me.fraDual.TabStop = False
        Me.fraDual.Visible = False
        '
        'txtDual
        '
        Me.txtDual.Enabled = False
        Me.txtDual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDual.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDual.Location = New System.Drawing.Point(106, 12)
        Me.txtDual.MaxLength = 14
        Me.txtDual.Name = "txtDual"
        Me.txtDual.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDual.Size = New System.Drawing.Size(153, 21)
        Me.txtDual.TabIndex = 24
        '
        'txtDualRetype
        '
        Me.txtDualRetype.Enabled = False
        Me.txtDualRetype.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDualRetype.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDualRetype.Location = New System.Drawing.Point(106, 36)
        Me.txtDualRetype.MaxLength = 14
        Me.txtDualRetype.Name = "txtDualRetype"
        Me.txtDualRetype.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDualRetype.Size = New System.Drawing.Size(153, 21)
        Me.txtDualRetype.TabIndex = 25
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.VB6_TRANSPARENT
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(5, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(97, 13)
        Me.Label11.TabIndex = 89
        Me.Label11.Text = "Pushbutton PIN:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.VB6_TRANSPARENT
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(32, 38)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(73, 13)
        Me.Label17.TabIndex = 88
        Me.Label17.Text = "Retype PIN:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSuper
        '
        Me.txtSuper.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSuper.Enabled = False
        Me.txtSuper.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSuper.Location = New System.Drawing.Point(591, 286)
        Me.txtSuper.MaxLength = 1
        Me.txtSuper.Name = "txtSuper"
        Me.txtSuper.Size = New System.Drawing.Size(19, 21)
        Me.txtSuper.TabIndex = 21
        Me.txtSuper.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdMsgUser
        '
        Me.cmdMsgUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdMsgUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMsgUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMsgUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMsgUser.Location = New System.Drawing.Point(19, 537)
        Me.cmdMsgUser.Name = "cmdMsgUser"
        Me.cmdMsgUser.Size = New System.Drawing.Size(81, 25)
        Me.cmdMsgUser.TabIndex = 14
        Me.cmdMsgUser.Text = "Messages"
        Me.cmdMsgUser.UseVisualStyleBackColor = False
        Me.cmdMsgUser.Visible = False
        '
        'cmdProxEntry
        '
        Me.cmdProxEntry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdProxEntry.BackColor = System.Drawing.SystemColors.Control
        Me.cmdProxEntry.Enabled = False
        Me.cmdProxEntry.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdProxEntry.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProxEntry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdProxEntry.Location = New System.Drawing.Point(623, 228)
        Me.cmdProxEntry.Name = "cmdProxEntry"
        Me.cmdProxEntry.Size = New System.Drawing.Size(24, 21)
        Me.cmdProxEntry.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.VB6_BUTTON_GRAPHICAL
        Me.cmdProxEntry.TabIndex = 73
        Me.cmdProxEntry.TabStop = False
        Me.cmdProxEntry.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdProxEntry, "Generate a prox code using facility code and card number.")
        Me.cmdProxEntry.UseVisualStyleBackColor = False
        '
        'chkUserPassage
        '
        Me.chkUserPassage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUserPassage.BackColor = System.Drawing.SystemColors.Control
        Me.chkUserPassage.Enabled = False
        Me.chkUserPassage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUserPassage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUserPassage.Location = New System.Drawing.Point(466, 318)
        Me.chkUserPassage.Name = "chkUserPassage"
        Me.chkUserPassage.Size = New System.Drawing.Size(110, 17)
        Me.chkUserPassage.TabIndex = 22
        Me.chkUserPassage.Text = "Passage Mode"
        Me.chkUserPassage.UseVisualStyleBackColor = False
        '
        'chkDual
        '
        Me.chkDual.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDual.BackColor = System.Drawing.SystemColors.Control
        Me.chkDual.Enabled = False
        Me.chkDual.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDual.Location = New System.Drawing.Point(466, 346)
        Me.chkDual.Name = "chkDual"
        Me.chkDual.Size = New System.Drawing.Size(110, 17)
        Me.chkDual.TabIndex = 23
        Me.chkDual.Text = "Dual Credential"
        Me.chkDual.UseVisualStyleBackColor = False
        '
        'txtPINRetype
        '
        Me.txtPINRetype.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPINRetype.Enabled = False
        Me.txtPINRetype.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPINRetype.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPINRetype.Location = New System.Drawing.Point(464, 252)
        Me.txtPINRetype.MaxLength = 14
        Me.txtPINRetype.Name = "txtPINRetype"
        Me.txtPINRetype.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPINRetype.Size = New System.Drawing.Size(153, 21)
        Me.txtPINRetype.TabIndex = 19
        Me.txtPINRetype.Visible = False
        '
        'cmdDayTime
        '
        Me.cmdDayTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDayTime.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDayTime.Enabled = False
        Me.cmdDayTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDayTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDayTime.Location = New System.Drawing.Point(426, 448)
        Me.cmdDayTime.Name = "cmdDayTime"
        Me.cmdDayTime.Size = New System.Drawing.Size(153, 41)
        Me.cmdDayTime.TabIndex = 26
        Me.cmdDayTime.Text = "Time-based Restrictions / Groups"
        Me.cmdDayTime.UseVisualStyleBackColor = False
        '
        'cmdRecycleBinUser
        '
        Me.cmdRecycleBinUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRecycleBinUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRecycleBinUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRecycleBinUser.Location = New System.Drawing.Point(8, 178)
        Me.cmdRecycleBinUser.Name = "cmdRecycleBinUser"
        Me.cmdRecycleBinUser.Size = New System.Drawing.Size(91, 25)
        Me.cmdRecycleBinUser.TabIndex = 11
        Me.cmdRecycleBinUser.Text = "Recycle Bin"
        Me.cmdRecycleBinUser.UseVisualStyleBackColor = False
        '
        'cmdGenerate
        '
        Me.cmdGenerate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGenerate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGenerate.Enabled = False
        Me.cmdGenerate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGenerate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGenerate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGenerate.Location = New System.Drawing.Point(623, 228)
        Me.cmdGenerate.Name = "cmdGenerate"
        Me.cmdGenerate.Size = New System.Drawing.Size(17, 21)
        Me.cmdGenerate.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.VB6_BUTTON_GRAPHICAL
        Me.cmdGenerate.TabIndex = 20
        Me.cmdGenerate.TabStop = False
        Me.cmdGenerate.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdGenerate, "Generate a Unique Random Number")
        Me.cmdGenerate.UseVisualStyleBackColor = False
        '
        'cmdUserEditCancel
        '
        Me.cmdUserEditCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUserEditCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUserEditCancel.Enabled = False
        Me.cmdUserEditCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUserEditCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUserEditCancel.Location = New System.Drawing.Point(532, 535)
        Me.cmdUserEditCancel.Name = "cmdUserEditCancel"
        Me.cmdUserEditCancel.Size = New System.Drawing.Size(65, 25)
        Me.cmdUserEditCancel.TabIndex = 28
        Me.cmdUserEditCancel.Text = "Cancel"
        Me.cmdUserEditCancel.UseVisualStyleBackColor = False
        '
        'cmdUserEditOK
        '
        Me.cmdUserEditOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUserEditOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUserEditOK.Enabled = False
        Me.cmdUserEditOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUserEditOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUserEditOK.Location = New System.Drawing.Point(444, 535)
        Me.cmdUserEditOK.Name = "cmdUserEditOK"
        Me.cmdUserEditOK.Size = New System.Drawing.Size(65, 25)
        Me.cmdUserEditOK.TabIndex = 27
        Me.cmdUserEditOK.Text = "Save"
        Me.cmdUserEditOK.UseVisualStyleBackColor = False
        '
        'cmdEditUser
        '
        Me.cmdEditUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditUser.Location = New System.Drawing.Point(8, 106)
        Me.cmdEditUser.Name = "cmdEditUser"
        Me.cmdEditUser.Size = New System.Drawing.Size(91, 25)
        Me.cmdEditUser.TabIndex = 9
        Me.cmdEditUser.Text = "Edit User"
        Me.cmdEditUser.UseVisualStyleBackColor = False
        '
        'cmdDelUser
        '
        Me.cmdDelUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelUser.Location = New System.Drawing.Point(8, 142)
        Me.cmdDelUser.Name = "cmdDelUser"
        Me.cmdDelUser.Size = New System.Drawing.Size(91, 25)
        Me.cmdDelUser.TabIndex = 10
        Me.cmdDelUser.Text = "Delete User"
        Me.cmdDelUser.UseVisualStyleBackColor = False
        '
        'txtPIN
        '
        Me.txtPIN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPIN.Enabled = False
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub
#End Region
End Class
