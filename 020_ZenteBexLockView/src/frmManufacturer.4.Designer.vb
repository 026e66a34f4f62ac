Imports DorteTia.VB6Library

Partial Class frmManufacturer
    Inherits VB6Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManufacturer))
        Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.fmTab0 = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtManufPath = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdBrowse = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdNewDatabase = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdMerge = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtPresetPath = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdCreateNewPresetDb = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdBrowsePresets = New DorteTia.VB6Library.VB6CommandButton()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.lbl01 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkAllowDowngrade = New DevExpress.XtraEditors.CheckEdit()
        Me.cmdScanParams = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbLocks = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.chke150Prox = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraSnapChk = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtOpenTime = New DorteTia.VB6Library.VB6TextBox()
        Me.chkNoPIN = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkLockPassage = New DorteTia.VB6Library.VB6CheckBox()
        Me.lblOpenTime = New DorteTia.VB6Library.VB6Label()
        Me.cmdSaveRecord = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtFWFlag = New DorteTia.VB6Library.VB6TextBox()
        Me.fraFeatures = New DorteTia.VB6Library.VB6Frame()
        Me.cmbTempOnOff = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbNetOnOff = New DorteTia.VB6Library.VB6ComboBox()
        Me.fraElockCmb = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chkNoLowBatUnlk = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbPwrSave = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbBeepVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblLCD = New DorteTia.VB6Library.VB6Label()
        Me.lblBeep = New DorteTia.VB6Library.VB6Label()
        Me.fraLatchVolt = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdDoorSwitch = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdLatchConfig = New DorteTia.VB6Library.VB6CommandButton()
        Me.opt6V = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt12V = New DorteTia.VB6Library.VB6OptionButton()
        Me.opt9V = New DorteTia.VB6Library.VB6OptionButton()
        Me.lbl18 = New DorteTia.VB6Library.VB6Label()
        Me.fraLANTimes = New DorteTia.VB6Library.VB6Frame()
        Me.cmbRadioType = New DorteTia.VB6Library.VB6ComboBox()
        Me.lblRadioType = New DorteTia.VB6Library.VB6Label()
        Me.chkDisableLAN = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtSuccessRepeat = New DorteTia.VB6Library.VB6TextBox()
        Me.txtRetryRepeat = New DorteTia.VB6Library.VB6TextBox()
        Me.txtRetryCount = New DorteTia.VB6Library.VB6TextBox()
        Me.txtFailureRepeat = New DorteTia.VB6Library.VB6TextBox()
        Me.lblMAC = New DorteTia.VB6Library.VB6Label()
        Me.labelMAC = New DorteTia.VB6Library.VB6Label()
        Me.lblUpdateInterval = New DorteTia.VB6Library.VB6Label()
        Me.Label101 = New DorteTia.VB6Library.VB6Label()
        Me.lblRetryInterval = New DorteTia.VB6Library.VB6Label()
        Me.Label102_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblRetryCount = New DorteTia.VB6Library.VB6Label()
        Me.lblFailureInterval = New DorteTia.VB6Library.VB6Label()
        Me.Label104 = New DorteTia.VB6Library.VB6Label()
        Me.lblTimeS_001 = New DorteTia.VB6Library.VB6Label()
        Me.framPresets = New DorteTia.VB6Library.VB6Frame()
        Me.fraSnapCmb = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chkLockOnShake = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkDrawerAlarm = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraTiltAlarmTime = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtTiltAlarmTime = New DorteTia.VB6Library.VB6TextBox()
        Me.Label7 = New DorteTia.VB6Library.VB6Label()
        Me.Label5 = New DorteTia.VB6Library.VB6Label()
        Me.cmbTilt = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.Label21 = New DorteTia.VB6Library.VB6Label()
        Me.Label20 = New DorteTia.VB6Library.VB6Label()
        Me.cmdAdminUsers = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDelCanx = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSaveOrEditPreset = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbPresets = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtDateModified = New DorteTia.VB6Library.VB6TextBox()
        Me.txtDescription = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdAdminLogin = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblMode = New DorteTia.VB6Library.VB6Label()
        Me.lblDateModified = New DorteTia.VB6Library.VB6Label()
        Me.lblDescription = New DorteTia.VB6Library.VB6Label()
        Me.cmdAutoFetch = New DorteTia.VB6Library.VB6CommandButton()
        Me.mPrintName = New DorteTia.VB6Library.VB6ComboBox()
        Me.fraPrintMode = New DorteTia.VB6Library.VB6Frame()
        Me.pmHelp = New DorteTia.VB6Library.VB6CommandButton()
        Me.mpm_printWhat = New DorteTia.VB6Library.VB6TextBox()
        Me.mpm_custom = New DorteTia.VB6Library.VB6OptionButton()
        Me.mpm_newWay = New DorteTia.VB6Library.VB6OptionButton()
        Me.mpm_oldWay = New DorteTia.VB6Library.VB6OptionButton()
        Me.Label55 = New DorteTia.VB6Library.VB6Label()
        Me.Label54 = New DorteTia.VB6Library.VB6Label()
        Me.Label53 = New DorteTia.VB6Library.VB6Label()
        Me.Label51 = New DorteTia.VB6Library.VB6Label()
        Me.txtLockout = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbCustomer = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtSD = New DorteTia.VB6Library.VB6MaskEdBox()
        Me.cmbLabels = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmbTime = New DorteTia.VB6Library.VB6ComboBox()
        Me.chkAdjustTime = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmdEditUsers = New DorteTia.VB6Library.VB6CommandButton()
        Me.chkAddUsers = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkPrintLabel = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmbFRC = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtFRC = New DorteTia.VB6Library.VB6TextBox()
        Me.txtUC = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSN = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdAbort = New DorteTia.VB6Library.VB6CommandButton()
        Me.Label6 = New DorteTia.VB6Library.VB6Label()
        Me.Label12_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblFDafter = New DorteTia.VB6Library.VB6Label()
        Me.Label17 = New DorteTia.VB6Library.VB6Label()
        Me.Label44 = New DorteTia.VB6Library.VB6Label()
        Me.Label43 = New DorteTia.VB6Library.VB6Label()
        Me.Label42 = New DorteTia.VB6Library.VB6Label()
        Me.lblCurrentLock = New DorteTia.VB6Library.VB6Label()
        Me.Label25 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockOut = New DorteTia.VB6Library.VB6Label()
        Me.Label11 = New DorteTia.VB6Library.VB6Label()
        Me.lblStatus = New DorteTia.VB6Library.VB6Label()
        Me.Label16 = New DorteTia.VB6Library.VB6Label()
        Me.Label15 = New DorteTia.VB6Library.VB6Label()
        Me.Label14 = New DorteTia.VB6Library.VB6Label()
        Me.lblFD = New DorteTia.VB6Library.VB6Label()
        Me.Label12_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblMD = New DorteTia.VB6Library.VB6Label()
        Me.Label9 = New DorteTia.VB6Library.VB6Label()
        Me.lblFRC = New DorteTia.VB6Library.VB6Label()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage1_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line6 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line5 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line4 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line3 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line2 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line1 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.fmTab2 = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdViewPrintLabel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdViewAllConfig = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdViewLockConfig = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSaveGridToFile = New DorteTia.VB6Library.VB6CommandButton()
        Me.Combo4 = New DorteTia.VB6Library.VB6ComboBox()
        Me.Combo1 = New DorteTia.VB6Library.VB6ComboBox()
        Me.Combo2 = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmdGo = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDelete = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdPrint = New DorteTia.VB6Library.VB6CommandButton()
        Me.grdManuf = New ZenteBex.MSHFlexGrid.VB6MSHFlexGrid()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Combo3 = New DorteTia.VB6Library.VB6ComboBox()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label10 = New DorteTia.VB6Library.VB6Label()
        Me.Label8 = New DorteTia.VB6Library.VB6Label()
        Me.dlgDatabase = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.TALBarCd1 = New ZenteBex.TALBarCd.VB6TALBarCd()
        Me.txtConfigDSN = New DorteTia.VB6Library.VB6TextBox()
        Me.txtManufDSN = New DorteTia.VB6Library.VB6TextBox()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        Me.fmTab0.SuspendLayout()
        Me.SSTab1_TabPage1.SuspendLayout()
        CType(Me.chkAllowDowngrade.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbLocks.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSnapChk.SuspendLayout()
        Me.fraFeatures.SuspendLayout()
        Me.fraElockCmb.SuspendLayout()
        Me.fraLatchVolt.SuspendLayout()
        Me.fraLANTimes.SuspendLayout()
        Me.framPresets.SuspendLayout()
        Me.fraSnapCmb.SuspendLayout()
        Me.fraTiltAlarmTime.SuspendLayout()
        Me.fraPrintMode.SuspendLayout()
        Me.SSTab1_TabPage2.SuspendLayout()
        Me.fmTab2.SuspendLayout()
        CType(Me.grdManuf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage2)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(809, 590)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = CType(0, Short)
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 10
        Me.SSTab1.TabMaxWidth = 0.0!
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.fmTab0)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(801, 560)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "Database Location"
        '
        'fmTab0
        '
        Me.fmTab0.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fmTab0.BackColor = System.Drawing.SystemColors.Control
        Me.fmTab0.Controls.Add(Me.txtManufPath)
        Me.fmTab0.Controls.Add(Me.cmdBrowse)
        Me.fmTab0.Controls.Add(Me.cmdNewDatabase)
        Me.fmTab0.Controls.Add(Me.cmdMerge)
        Me.fmTab0.Controls.Add(Me.txtPresetPath)
        Me.fmTab0.Controls.Add(Me.cmdCreateNewPresetDb)
        Me.fmTab0.Controls.Add(Me.cmdBrowsePresets)
        Me.fmTab0.Controls.Add(Me.Label1)
        Me.fmTab0.Controls.Add(Me.lbl01)
        Me.fmTab0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fmTab0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fmTab0.Location = New System.Drawing.Point(8, 4)
        Me.fmTab0.Name = "fmTab0"
        Me.fmTab0.Size = New System.Drawing.Size(769, 461)
        Me.fmTab0.TabIndex = 57
        '
        'txtManufPath
        '
        Me.txtManufPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtManufPath.Location = New System.Drawing.Point(184, 80)
        Me.txtManufPath.Name = "txtManufPath"
        Me.txtManufPath.ReadOnly = True
        Me.txtManufPath.Size = New System.Drawing.Size(353, 21)
        Me.txtManufPath.TabIndex = 64
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(544, 80)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(19, 21)
        Me.cmdBrowse.TabIndex = 63
        Me.cmdBrowse.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdBrowse, "Select the database file...")
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'cmdNewDatabase
        '
        Me.cmdNewDatabase.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNewDatabase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNewDatabase.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewDatabase.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNewDatabase.Location = New System.Drawing.Point(240, 112)
        Me.cmdNewDatabase.Name = "cmdNewDatabase"
        Me.cmdNewDatabase.Size = New System.Drawing.Size(241, 21)
        Me.cmdNewDatabase.TabIndex = 62
        Me.cmdNewDatabase.Text = "Create New Manufacturing Database"
        Me.cmdNewDatabase.UseVisualStyleBackColor = False
        '
        'cmdMerge
        '
        Me.cmdMerge.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMerge.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMerge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMerge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMerge.Location = New System.Drawing.Point(240, 144)
        Me.cmdMerge.Name = "cmdMerge"
        Me.cmdMerge.Size = New System.Drawing.Size(241, 21)
        Me.cmdMerge.TabIndex = 61
        Me.cmdMerge.Text = "Merge Two Manufacturing Databases"
        Me.cmdMerge.UseVisualStyleBackColor = False
        '
        'txtPresetPath
        '
        Me.txtPresetPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPresetPath.Location = New System.Drawing.Point(184, 280)
        Me.txtPresetPath.Name = "txtPresetPath"
        Me.txtPresetPath.ReadOnly = True
        Me.txtPresetPath.Size = New System.Drawing.Size(353, 21)
        Me.txtPresetPath.TabIndex = 60
        '
        'cmdCreateNewPresetDb
        '
        Me.cmdCreateNewPresetDb.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCreateNewPresetDb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCreateNewPresetDb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCreateNewPresetDb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCreateNewPresetDb.Location = New System.Drawing.Point(240, 312)
        Me.cmdCreateNewPresetDb.Name = "cmdCreateNewPresetDb"
        Me.cmdCreateNewPresetDb.Size = New System.Drawing.Size(241, 21)
        Me.cmdCreateNewPresetDb.TabIndex = 59
        Me.cmdCreateNewPresetDb.Text = "Create New Configuration Database"
        Me.cmdCreateNewPresetDb.UseVisualStyleBackColor = False
        '
        'cmdBrowsePresets
        '
        Me.cmdBrowsePresets.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowsePresets.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowsePresets.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowsePresets.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowsePresets.Location = New System.Drawing.Point(544, 280)
        Me.cmdBrowsePresets.Name = "cmdBrowsePresets"
        Me.cmdBrowsePresets.Size = New System.Drawing.Size(19, 21)
        Me.cmdBrowsePresets.TabIndex = 58
        Me.cmdBrowsePresets.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdBrowsePresets, "Select the database file...")
        Me.cmdBrowsePresets.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(216, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(297, 17)
        Me.Label1.TabIndex = 66
        Me.Label1.Text = "Select the MANUFACTURING DSN below:"
        '
        'lbl01
        '
        Me.lbl01.BackColor = System.Drawing.SystemColors.Control
        Me.lbl01.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl01.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl01.Location = New System.Drawing.Point(224, 256)
        Me.lbl01.Name = "lbl01"
        Me.lbl01.Size = New System.Drawing.Size(297, 17)
        Me.lbl01.TabIndex = 65
        Me.lbl01.Text = "Select the CONFIGURATION DSN below:"
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.chkAllowDowngrade)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdScanParams)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmbLocks)
        Me.SSTab1_TabPage1.Controls.Add(Me.chke150Prox)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraSnapChk)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdSaveRecord)
        Me.SSTab1_TabPage1.Controls.Add(Me.txtFWFlag)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraFeatures)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraElockCmb)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraLatchVolt)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraLANTimes)
        Me.SSTab1_TabPage1.Controls.Add(Me.framPresets)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdAutoFetch)
        Me.SSTab1_TabPage1.Controls.Add(Me.mPrintName)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraPrintMode)
        Me.SSTab1_TabPage1.Controls.Add(Me.txtLockout)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmbCustomer)
        Me.SSTab1_TabPage1.Controls.Add(Me.txtSD)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmbLabels)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmbTime)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkAdjustTime)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdEditUsers)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkAddUsers)
        Me.SSTab1_TabPage1.Controls.Add(Me.chkPrintLabel)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmbFRC)
        Me.SSTab1_TabPage1.Controls.Add(Me.txtFRC)
        Me.SSTab1_TabPage1.Controls.Add(Me.txtUC)
        Me.SSTab1_TabPage1.Controls.Add(Me.txtSN)
        Me.SSTab1_TabPage1.Controls.Add(Me.cmdAbort)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label6)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label12_001)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblFDafter)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label17)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label44)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label43)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label42)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblCurrentLock)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label25)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblLockOut)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label11)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblStatus)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label16)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label15)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label14)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblFD)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label12_000)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblMD)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label9)
        Me.SSTab1_TabPage1.Controls.Add(Me.lblFRC)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label4)
        Me.SSTab1_TabPage1.Controls.Add(Me.Label3)
        Me.SSTab1_TabPage1.Controls.Add(Me.SSTab1_TabPage1_ShapeContainer)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(801, 560)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Scan & Print Label"
        '
        'chkAllowDowngrade
        '
        Me.chkAllowDowngrade.Location = New System.Drawing.Point(519, 534)
        Me.chkAllowDowngrade.Name = "chkAllowDowngrade"
        Me.chkAllowDowngrade.Properties.Caption = "Allow FW Downgrade?"
        Me.chkAllowDowngrade.Size = New System.Drawing.Size(159, 19)
        Me.chkAllowDowngrade.TabIndex = 147
        '
        'cmdScanParams
        '
        Me.cmdScanParams.BackColor = System.Drawing.SystemColors.Control
        Me.cmdScanParams.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdScanParams.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdScanParams.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdScanParams.Location = New System.Drawing.Point(252, 437)
        Me.cmdScanParams.Name = "cmdScanParams"
        Me.cmdScanParams.Size = New System.Drawing.Size(127, 25)
        Me.cmdScanParams.TabIndex = 146
        Me.cmdScanParams.Text = "Scan Params"
        Me.cmdScanParams.UseVisualStyleBackColor = False
        Me.cmdScanParams.Visible = False
        '
        'cmbLocks
        '
        Me.cmbLocks.Location = New System.Drawing.Point(14, 441)
        Me.cmbLocks.Name = "cmbLocks"
        Me.cmbLocks.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbLocks.Properties.DropDownRows = 10
        Me.cmbLocks.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cmbLocks.Size = New System.Drawing.Size(199, 20)
        Me.cmbLocks.TabIndex = 141
        '
        'chke150Prox
        '
        Me.chke150Prox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chke150Prox.BackColor = System.Drawing.SystemColors.Control
        Me.chke150Prox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chke150Prox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chke150Prox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chke150Prox.Location = New System.Drawing.Point(218, 468)
        Me.chke150Prox.Name = "chke150Prox"
        Me.chke150Prox.Size = New System.Drawing.Size(78, 17)
        Me.chke150Prox.TabIndex = 142
        Me.chke150Prox.Text = "e150 Prox"
        Me.chke150Prox.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chke150Prox.UseVisualStyleBackColor = False
        Me.chke150Prox.Visible = False
        '
        'fraSnapChk
        '
        Me.fraSnapChk.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fraSnapChk.BackColor = System.Drawing.SystemColors.Control
        Me.fraSnapChk.Controls.Add(Me.txtOpenTime)
        Me.fraSnapChk.Controls.Add(Me.chkNoPIN)
        Me.fraSnapChk.Controls.Add(Me.chkLockPassage)
        Me.fraSnapChk.Controls.Add(Me.lblOpenTime)
        Me.fraSnapChk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSnapChk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSnapChk.Location = New System.Drawing.Point(20, 220)
        Me.fraSnapChk.Name = "fraSnapChk"
        Me.fraSnapChk.Size = New System.Drawing.Size(413, 43)
        Me.fraSnapChk.TabIndex = 140
        '
        'txtOpenTime
        '
        Me.txtOpenTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOpenTime.Location = New System.Drawing.Point(106, 14)
        Me.txtOpenTime.MaxLength = 5
        Me.txtOpenTime.Name = "txtOpenTime"
        Me.txtOpenTime.Size = New System.Drawing.Size(49, 21)
        Me.txtOpenTime.TabIndex = 143
        Me.txtOpenTime.Text = "60"
        '
        'chkNoPIN
        '
        Me.chkNoPIN.BackColor = System.Drawing.SystemColors.Control
        Me.chkNoPIN.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNoPIN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNoPIN.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoPIN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoPIN.Location = New System.Drawing.Point(262, 10)
        Me.chkNoPIN.Name = "chkNoPIN"
        Me.chkNoPIN.Size = New System.Drawing.Size(141, 27)
        Me.chkNoPIN.TabIndex = 142
        Me.chkNoPIN.Text = "Dual Credential Users do not Require PIN:"
        Me.chkNoPIN.UseVisualStyleBackColor = False
        '
        'chkLockPassage
        '
        Me.chkLockPassage.BackColor = System.Drawing.SystemColors.Control
        Me.chkLockPassage.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLockPassage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLockPassage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLockPassage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLockPassage.Location = New System.Drawing.Point(164, 16)
        Me.chkLockPassage.Name = "chkLockPassage"
        Me.chkLockPassage.Size = New System.Drawing.Size(79, 17)
        Me.chkLockPassage.TabIndex = 141
        Me.chkLockPassage.Text = "Psg Mode:"
        Me.chkLockPassage.UseVisualStyleBackColor = False
        '
        'lblOpenTime
        '
        Me.lblOpenTime.AutoSize = True
        Me.lblOpenTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpenTime.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.VB6_TRANSPARENT
        Me.lblOpenTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpenTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOpenTime.Location = New System.Drawing.Point(4, 18)
        Me.lblOpenTime.Name = "lblOpenTime"
        Me.lblOpenTime.Size = New System.Drawing.Size(102, 13)
        Me.lblOpenTime.TabIndex = 144
        Me.lblOpenTime.Text = "Open Time (sec):"
        Me.lblOpenTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdSaveRecord
        '
        Me.cmdSaveRecord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveRecord.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveRecord.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSaveRecord.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveRecord.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveRecord.Location = New System.Drawing.Point(328, 533)
        Me.cmdSaveRecord.Name = "cmdSaveRecord"
        Me.cmdSaveRecord.Size = New System.Drawing.Size(185, 21)
        Me.cmdSaveRecord.TabIndex = 136
        Me.cmdSaveRecord.Text = "SAVE RECORD"
        Me.cmdSaveRecord.UseVisualStyleBackColor = False
        '
        'txtFWFlag
        '
        Me.txtFWFlag.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFWFlag.Location = New System.Drawing.Point(450, 100)
        Me.txtFWFlag.MaxLength = 4
        Me.txtFWFlag.Name = "txtFWFlag"
        Me.txtFWFlag.Size = New System.Drawing.Size(42, 21)
        Me.txtFWFlag.TabIndex = 132
        Me.txtFWFlag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'fraFeatures
        '
        Me.fraFeatures.BackColor = System.Drawing.SystemColors.Control
        Me.fraFeatures.Controls.Add(Me.cmbTempOnOff)
        Me.fraFeatures.Controls.Add(Me.cmbNetOnOff)
        Me.fraFeatures.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFeatures.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFeatures.Location = New System.Drawing.Point(354, 10)
        Me.fraFeatures.Name = "fraFeatures"
        Me.fraFeatures.Size = New System.Drawing.Size(181, 83)
        Me.fraFeatures.TabIndex = 125
        Me.fraFeatures.TabStop = False
        Me.fraFeatures.Text = "Feature Settings"
        '
        'cmbTempOnOff
        '
        Me.cmbTempOnOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTempOnOff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTempOnOff.ItemDataValues = "Temperature\ HARD\ OFF\r0\rTemperature\ OFF\r0\rTemperature\ ON\r0"
        Me.cmbTempOnOff.Location = New System.Drawing.Point(10, 50)
        Me.cmbTempOnOff.Name = "cmbTempOnOff"
        Me.cmbTempOnOff.Size = New System.Drawing.Size(164, 21)
        Me.cmbTempOnOff.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbTempOnOff.TabIndex = 127
        '
        'cmbNetOnOff
        '
        Me.cmbNetOnOff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNetOnOff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbNetOnOff.ItemDataValues = "LAN\ HARD\ OFF\r0\rLAN\ OFF\r0\rLAN\ ON\r0"
        Me.cmbNetOnOff.Location = New System.Drawing.Point(10, 20)
        Me.cmbNetOnOff.Name = "cmbNetOnOff"
        Me.cmbNetOnOff.Size = New System.Drawing.Size(164, 21)
        Me.cmbNetOnOff.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbNetOnOff.TabIndex = 126
        '
        'fraElockCmb
        '
        Me.fraElockCmb.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fraElockCmb.BackColor = System.Drawing.SystemColors.Control
        Me.fraElockCmb.Controls.Add(Me.chkNoLowBatUnlk)
        Me.fraElockCmb.Controls.Add(Me.cmbPwrSave)
        Me.fraElockCmb.Controls.Add(Me.cmbBeepVolume)
        Me.fraElockCmb.Controls.Add(Me.lblLCD)
        Me.fraElockCmb.Controls.Add(Me.lblBeep)
        Me.fraElockCmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraElockCmb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraElockCmb.Location = New System.Drawing.Point(283, 133)
        Me.fraElockCmb.Name = "fraElockCmb"
        Me.fraElockCmb.Size = New System.Drawing.Size(245, 81)
        Me.fraElockCmb.TabIndex = 119
        '
        'chkNoLowBatUnlk
        '
        Me.chkNoLowBatUnlk.BackColor = System.Drawing.SystemColors.Control
        Me.chkNoLowBatUnlk.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNoLowBatUnlk.Checked = True
        Me.chkNoLowBatUnlk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNoLowBatUnlk.Enabled = False
        Me.chkNoLowBatUnlk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoLowBatUnlk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoLowBatUnlk.Location = New System.Drawing.Point(18, 52)
        Me.chkNoLowBatUnlk.Name = "chkNoLowBatUnlk"
        Me.chkNoLowBatUnlk.Size = New System.Drawing.Size(196, 25)
        Me.chkNoLowBatUnlk.TabIndex = 124
        Me.chkNoLowBatUnlk.Text = "Lock Secure If Battery Low:"
        Me.chkNoLowBatUnlk.UseVisualStyleBackColor = False
        '
        'cmbPwrSave
        '
        Me.cmbPwrSave.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPwrSave.Enabled = False
        Me.cmbPwrSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPwrSave.ItemDataValues = "Always\ On\r0\rOff\ When\ Inactive\r0"
        Me.cmbPwrSave.Location = New System.Drawing.Point(110, 2)
        Me.cmbPwrSave.Name = "cmbPwrSave"
        Me.cmbPwrSave.Size = New System.Drawing.Size(131, 21)
        Me.cmbPwrSave.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbPwrSave.TabIndex = 121
        '
        'cmbBeepVolume
        '
        Me.cmbBeepVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBeepVolume.Enabled = False
        Me.cmbBeepVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBeepVolume.ItemDataValues = "0\ -\ Off\r0\r1\ -\ Quiet\r0\r2\ \r0\r3\ \r0\r4\ \r0\r5\ -\ Medium\r0\r6\ \r0\r7\ \" &
    "r0\r8\ \r0\r9\ -\ Loud\r0"
        Me.cmbBeepVolume.Location = New System.Drawing.Point(110, 28)
        Me.cmbBeepVolume.Name = "cmbBeepVolume"
        Me.cmbBeepVolume.Size = New System.Drawing.Size(131, 21)
        Me.cmbBeepVolume.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbBeepVolume.TabIndex = 120
        '
        'lblLCD
        '
        Me.lblLCD.BackColor = System.Drawing.SystemColors.Control
        Me.lblLCD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLCD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLCD.Location = New System.Drawing.Point(0, 6)
        Me.lblLCD.Name = "lblLCD"
        Me.lblLCD.Size = New System.Drawing.Size(107, 13)
        Me.lblLCD.TabIndex = 123
        Me.lblLCD.Text = "LCD Mode:"
        Me.lblLCD.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBeep
        '
        Me.lblBeep.BackColor = System.Drawing.SystemColors.Control
        Me.lblBeep.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBeep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBeep.Location = New System.Drawing.Point(0, 32)
        Me.lblBeep.Name = "lblBeep"
        Me.lblBeep.Size = New System.Drawing.Size(107, 13)
        Me.lblBeep.TabIndex = 122
        Me.lblBeep.Text = "Keypress Volume:"
        Me.lblBeep.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraLatchVolt
        '
        Me.fraLatchVolt.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fraLatchVolt.BackColor = System.Drawing.SystemColors.Control
        Me.fraLatchVolt.Controls.Add(Me.cmdDoorSwitch)
        Me.fraLatchVolt.Controls.Add(Me.cmdLatchConfig)
        Me.fraLatchVolt.Controls.Add(Me.opt6V)
        Me.fraLatchVolt.Controls.Add(Me.opt12V)
        Me.fraLatchVolt.Controls.Add(Me.opt9V)
        Me.fraLatchVolt.Controls.Add(Me.lbl18)
        Me.fraLatchVolt.Enabled = False
        Me.fraLatchVolt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLatchVolt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLatchVolt.Location = New System.Drawing.Point(28, 146)
        Me.fraLatchVolt.Name = "fraLatchVolt"
        Me.fraLatchVolt.Size = New System.Drawing.Size(253, 65)
        Me.fraLatchVolt.TabIndex = 114
        '
        'cmdDoorSwitch
        '
        Me.cmdDoorSwitch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDoorSwitch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDoorSwitch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDoorSwitch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDoorSwitch.Location = New System.Drawing.Point(116, 5)
        Me.cmdDoorSwitch.Name = "cmdDoorSwitch"
        Me.cmdDoorSwitch.Size = New System.Drawing.Size(127, 25)
        Me.cmdDoorSwitch.TabIndex = 146
        Me.cmdDoorSwitch.Text = "Door Switch"
        Me.cmdDoorSwitch.UseVisualStyleBackColor = False
        '
        'cmdLatchConfig
        '
        Me.cmdLatchConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLatchConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdLatchConfig.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLatchConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLatchConfig.Location = New System.Drawing.Point(116, 35)
        Me.cmdLatchConfig.Name = "cmdLatchConfig"
        Me.cmdLatchConfig.Size = New System.Drawing.Size(127, 25)
        Me.cmdLatchConfig.TabIndex = 145
        Me.cmdLatchConfig.Text = "Latch Configuration"
        Me.cmdLatchConfig.UseVisualStyleBackColor = False
        '
        'opt6V
        '
        Me.opt6V.BackColor = System.Drawing.SystemColors.Control
        Me.opt6V.Checked = True
        Me.opt6V.Enabled = False
        Me.opt6V.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt6V.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt6V.Location = New System.Drawing.Point(9, 16)
        Me.opt6V.Name = "opt6V"
        Me.opt6V.Size = New System.Drawing.Size(65, 17)
        Me.opt6V.TabIndex = 117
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
        Me.opt12V.Location = New System.Drawing.Point(9, 48)
        Me.opt12V.Name = "opt12V"
        Me.opt12V.Size = New System.Drawing.Size(65, 17)
        Me.opt12V.TabIndex = 116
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
        Me.opt9V.Location = New System.Drawing.Point(9, 32)
        Me.opt9V.Name = "opt9V"
        Me.opt9V.Size = New System.Drawing.Size(65, 17)
        Me.opt9V.TabIndex = 115
        Me.opt9V.TabStop = True
        Me.opt9V.Text = "9 Volts"
        Me.opt9V.UseVisualStyleBackColor = False
        '
        'lbl18
        '
        Me.lbl18.BackColor = System.Drawing.SystemColors.Control
        Me.lbl18.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.VB6_TRANSPARENT
        Me.lbl18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl18.Location = New System.Drawing.Point(6, 4)
        Me.lbl18.Name = "lbl18"
        Me.lbl18.Size = New System.Drawing.Size(93, 13)
        Me.lbl18.TabIndex = 118
        Me.lbl18.Text = "Lock Voltage:"
        Me.lbl18.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraLANTimes
        '
        Me.fraLANTimes.BackColor = System.Drawing.SystemColors.Control
        Me.fraLANTimes.Controls.Add(Me.cmbRadioType)
        Me.fraLANTimes.Controls.Add(Me.lblRadioType)
        Me.fraLANTimes.Controls.Add(Me.chkDisableLAN)
        Me.fraLANTimes.Controls.Add(Me.txtSuccessRepeat)
        Me.fraLANTimes.Controls.Add(Me.txtRetryRepeat)
        Me.fraLANTimes.Controls.Add(Me.txtRetryCount)
        Me.fraLANTimes.Controls.Add(Me.txtFailureRepeat)
        Me.fraLANTimes.Controls.Add(Me.lblMAC)
        Me.fraLANTimes.Controls.Add(Me.labelMAC)
        Me.fraLANTimes.Controls.Add(Me.lblUpdateInterval)
        Me.fraLANTimes.Controls.Add(Me.Label101)
        Me.fraLANTimes.Controls.Add(Me.lblRetryInterval)
        Me.fraLANTimes.Controls.Add(Me.Label102_000)
        Me.fraLANTimes.Controls.Add(Me.lblRetryCount)
        Me.fraLANTimes.Controls.Add(Me.lblFailureInterval)
        Me.fraLANTimes.Controls.Add(Me.Label104)
        Me.fraLANTimes.Controls.Add(Me.lblTimeS_001)
        Me.fraLANTimes.Enabled = False
        Me.fraLANTimes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLANTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLANTimes.Location = New System.Drawing.Point(550, 2)
        Me.fraLANTimes.Name = "fraLANTimes"
        Me.fraLANTimes.Size = New System.Drawing.Size(233, 168)
        Me.fraLANTimes.TabIndex = 93
        Me.fraLANTimes.TabStop = False
        Me.fraLANTimes.Text = "LAN Times"
        '
        'cmbRadioType
        '
        Me.cmbRadioType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRadioType.Enabled = False
        Me.cmbRadioType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRadioType.ItemDataValues = "Standard\ \(encrypted\)\r0\rNo\ Graphics\r0"
        Me.cmbRadioType.Location = New System.Drawing.Point(104, 121)
        Me.cmbRadioType.Name = "cmbRadioType"
        Me.cmbRadioType.Size = New System.Drawing.Size(121, 21)
        Me.cmbRadioType.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbRadioType.TabIndex = 136
        '
        'lblRadioType
        '
        Me.lblRadioType.BackColor = System.Drawing.SystemColors.Control
        Me.lblRadioType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRadioType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRadioType.Location = New System.Drawing.Point(16, 125)
        Me.lblRadioType.Name = "lblRadioType"
        Me.lblRadioType.Size = New System.Drawing.Size(77, 13)
        Me.lblRadioType.TabIndex = 137
        Me.lblRadioType.Text = "Radio Type:"
        '
        'chkDisableLAN
        '
        Me.chkDisableLAN.BackColor = System.Drawing.SystemColors.Control
        Me.chkDisableLAN.Enabled = False
        Me.chkDisableLAN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisableLAN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDisableLAN.Location = New System.Drawing.Point(26, 14)
        Me.chkDisableLAN.Name = "chkDisableLAN"
        Me.chkDisableLAN.Size = New System.Drawing.Size(171, 19)
        Me.chkDisableLAN.TabIndex = 130
        Me.chkDisableLAN.Text = "Disable Lock LAN module"
        Me.chkDisableLAN.UseVisualStyleBackColor = False
        '
        'txtSuccessRepeat
        '
        Me.txtSuccessRepeat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSuccessRepeat.Location = New System.Drawing.Point(120, 32)
        Me.txtSuccessRepeat.MaxLength = 4
        Me.txtSuccessRepeat.Name = "txtSuccessRepeat"
        Me.txtSuccessRepeat.Size = New System.Drawing.Size(42, 21)
        Me.txtSuccessRepeat.TabIndex = 97
        Me.txtSuccessRepeat.Text = "360"
        '
        'txtRetryRepeat
        '
        Me.txtRetryRepeat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRetryRepeat.Location = New System.Drawing.Point(120, 52)
        Me.txtRetryRepeat.MaxLength = 4
        Me.txtRetryRepeat.Name = "txtRetryRepeat"
        Me.txtRetryRepeat.Size = New System.Drawing.Size(42, 21)
        Me.txtRetryRepeat.TabIndex = 96
        Me.txtRetryRepeat.Text = "5"
        '
        'txtRetryCount
        '
        Me.txtRetryCount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRetryCount.Location = New System.Drawing.Point(140, 72)
        Me.txtRetryCount.MaxLength = 2
        Me.txtRetryCount.Name = "txtRetryCount"
        Me.txtRetryCount.Size = New System.Drawing.Size(22, 21)
        Me.txtRetryCount.TabIndex = 95
        Me.txtRetryCount.Text = "5"
        '
        'txtFailureRepeat
        '
        Me.txtFailureRepeat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFailureRepeat.Location = New System.Drawing.Point(120, 94)
        Me.txtFailureRepeat.MaxLength = 4
        Me.txtFailureRepeat.Name = "txtFailureRepeat"
        Me.txtFailureRepeat.Size = New System.Drawing.Size(42, 21)
        Me.txtFailureRepeat.TabIndex = 94
        Me.txtFailureRepeat.Text = "60"
        '
        'lblMAC
        '
        Me.lblMAC.BackColor = System.Drawing.SystemColors.Control
        Me.lblMAC.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMAC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMAC.Location = New System.Drawing.Point(40, 148)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(185, 11)
        Me.lblMAC.TabIndex = 135
        Me.lblMAC.Visible = False
        '
        'labelMAC
        '
        Me.labelMAC.AutoSize = True
        Me.labelMAC.BackColor = System.Drawing.SystemColors.Control
        Me.labelMAC.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelMAC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelMAC.Location = New System.Drawing.Point(9, 148)
        Me.labelMAC.Name = "labelMAC"
        Me.labelMAC.Size = New System.Drawing.Size(30, 11)
        Me.labelMAC.TabIndex = 134
        Me.labelMAC.Text = "MAC:"
        Me.labelMAC.Visible = False
        '
        'lblUpdateInterval
        '
        Me.lblUpdateInterval.BackColor = System.Drawing.SystemColors.Control
        Me.lblUpdateInterval.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdateInterval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUpdateInterval.Location = New System.Drawing.Point(9, 36)
        Me.lblUpdateInterval.Name = "lblUpdateInterval"
        Me.lblUpdateInterval.Size = New System.Drawing.Size(107, 13)
        Me.lblUpdateInterval.TabIndex = 105
        Me.lblUpdateInterval.Text = "Update Interval:"
        '
        'Label101
        '
        Me.Label101.AutoSize = True
        Me.Label101.BackColor = System.Drawing.SystemColors.Control
        Me.Label101.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label101.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label101.Location = New System.Drawing.Point(172, 98)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(53, 13)
        Me.Label101.TabIndex = 104
        Me.Label101.Text = "minutes"
        '
        'lblRetryInterval
        '
        Me.lblRetryInterval.BackColor = System.Drawing.SystemColors.Control
        Me.lblRetryInterval.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetryInterval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRetryInterval.Location = New System.Drawing.Point(9, 58)
        Me.lblRetryInterval.Name = "lblRetryInterval"
        Me.lblRetryInterval.Size = New System.Drawing.Size(107, 13)
        Me.lblRetryInterval.TabIndex = 103
        Me.lblRetryInterval.Text = "Retry Interval:"
        '
        'Label102_000
        '
        Me.Label102_000.AutoSize = True
        Me.Label102_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label102_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label102_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label102_000.Location = New System.Drawing.Point(172, 56)
        Me.Label102_000.Name = "Label102_000"
        Me.Label102_000.Size = New System.Drawing.Size(53, 13)
        Me.Label102_000.TabIndex = 102
        Me.Label102_000.Text = "minutes"
        '
        'lblRetryCount
        '
        Me.lblRetryCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblRetryCount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetryCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRetryCount.Location = New System.Drawing.Point(9, 78)
        Me.lblRetryCount.Name = "lblRetryCount"
        Me.lblRetryCount.Size = New System.Drawing.Size(107, 13)
        Me.lblRetryCount.TabIndex = 101
        Me.lblRetryCount.Text = "Retry Count:"
        '
        'lblFailureInterval
        '
        Me.lblFailureInterval.BackColor = System.Drawing.SystemColors.Control
        Me.lblFailureInterval.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailureInterval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFailureInterval.Location = New System.Drawing.Point(9, 98)
        Me.lblFailureInterval.Name = "lblFailureInterval"
        Me.lblFailureInterval.Size = New System.Drawing.Size(107, 13)
        Me.lblFailureInterval.TabIndex = 100
        Me.lblFailureInterval.Text = "Failure Interval:"
        '
        'Label104
        '
        Me.Label104.AutoSize = True
        Me.Label104.BackColor = System.Drawing.SystemColors.Control
        Me.Label104.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label104.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label104.Location = New System.Drawing.Point(172, 36)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(53, 13)
        Me.Label104.TabIndex = 99
        Me.Label104.Text = "minutes"
        '
        'lblTimeS_001
        '
        Me.lblTimeS_001.AutoSize = True
        Me.lblTimeS_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblTimeS_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeS_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTimeS_001.Location = New System.Drawing.Point(172, 78)
        Me.lblTimeS_001.Name = "lblTimeS_001"
        Me.lblTimeS_001.Size = New System.Drawing.Size(60, 13)
        Me.lblTimeS_001.TabIndex = 98
        Me.lblTimeS_001.Text = "attempts"
        '
        'framPresets
        '
        Me.framPresets.BackColor = System.Drawing.SystemColors.Control
        Me.framPresets.Controls.Add(Me.fraSnapCmb)
        Me.framPresets.Controls.Add(Me.cmdAdminUsers)
        Me.framPresets.Controls.Add(Me.cmdDelCanx)
        Me.framPresets.Controls.Add(Me.cmdSaveOrEditPreset)
        Me.framPresets.Controls.Add(Me.cmbPresets)
        Me.framPresets.Controls.Add(Me.txtDateModified)
        Me.framPresets.Controls.Add(Me.txtDescription)
        Me.framPresets.Controls.Add(Me.cmdAdminLogin)
        Me.framPresets.Controls.Add(Me.lblMode)
        Me.framPresets.Controls.Add(Me.lblDateModified)
        Me.framPresets.Controls.Add(Me.lblDescription)
        Me.framPresets.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.framPresets.ForeColor = System.Drawing.SystemColors.ControlText
        Me.framPresets.Location = New System.Drawing.Point(593, 176)
        Me.framPresets.Name = "framPresets"
        Me.framPresets.Size = New System.Drawing.Size(189, 297)
        Me.framPresets.TabIndex = 49
        Me.framPresets.TabStop = False
        Me.framPresets.Text = "Configuration"
        '
        'fraSnapCmb
        '
        Me.fraSnapCmb.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fraSnapCmb.BackColor = System.Drawing.SystemColors.Control
        Me.fraSnapCmb.Controls.Add(Me.chkLockOnShake)
        Me.fraSnapCmb.Controls.Add(Me.chkDrawerAlarm)
        Me.fraSnapCmb.Controls.Add(Me.fraTiltAlarmTime)
        Me.fraSnapCmb.Controls.Add(Me.cmbTilt)
        Me.fraSnapCmb.Controls.Add(Me.cmbVolume)
        Me.fraSnapCmb.Controls.Add(Me.Label21)
        Me.fraSnapCmb.Controls.Add(Me.Label20)
        Me.fraSnapCmb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSnapCmb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSnapCmb.Location = New System.Drawing.Point(6, 68)
        Me.fraSnapCmb.Name = "fraSnapCmb"
        Me.fraSnapCmb.Size = New System.Drawing.Size(513, 101)
        Me.fraSnapCmb.TabIndex = 30
        Me.fraSnapCmb.Text = "Frame1"
        Me.fraSnapCmb.Visible = False
        '
        'chkLockOnShake
        '
        Me.chkLockOnShake.BackColor = System.Drawing.SystemColors.Control
        Me.chkLockOnShake.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLockOnShake.Checked = True
        Me.chkLockOnShake.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLockOnShake.Enabled = False
        Me.chkLockOnShake.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLockOnShake.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLockOnShake.Location = New System.Drawing.Point(368, 52)
        Me.chkLockOnShake.Name = "chkLockOnShake"
        Me.chkLockOnShake.Size = New System.Drawing.Size(109, 17)
        Me.chkLockOnShake.TabIndex = 111
        Me.chkLockOnShake.Text = "Lock On Shake:"
        Me.chkLockOnShake.UseVisualStyleBackColor = False
        '
        'chkDrawerAlarm
        '
        Me.chkDrawerAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.chkDrawerAlarm.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDrawerAlarm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDrawerAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDrawerAlarm.Location = New System.Drawing.Point(374, 26)
        Me.chkDrawerAlarm.Name = "chkDrawerAlarm"
        Me.chkDrawerAlarm.Size = New System.Drawing.Size(103, 17)
        Me.chkDrawerAlarm.TabIndex = 110
        Me.chkDrawerAlarm.Text = "Drawer Alarm:"
        Me.chkDrawerAlarm.UseVisualStyleBackColor = False
        '
        'fraTiltAlarmTime
        '
        Me.fraTiltAlarmTime.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fraTiltAlarmTime.BackColor = System.Drawing.SystemColors.Control
        Me.fraTiltAlarmTime.Controls.Add(Me.txtTiltAlarmTime)
        Me.fraTiltAlarmTime.Controls.Add(Me.Label7)
        Me.fraTiltAlarmTime.Controls.Add(Me.Label5)
        Me.fraTiltAlarmTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTiltAlarmTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTiltAlarmTime.Location = New System.Drawing.Point(70, 70)
        Me.fraTiltAlarmTime.Name = "fraTiltAlarmTime"
        Me.fraTiltAlarmTime.Size = New System.Drawing.Size(219, 23)
        Me.fraTiltAlarmTime.TabIndex = 106
        '
        'txtTiltAlarmTime
        '
        Me.txtTiltAlarmTime.Enabled = False
        Me.txtTiltAlarmTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTiltAlarmTime.Location = New System.Drawing.Point(96, 0)
        Me.txtTiltAlarmTime.MaxLength = 5
        Me.txtTiltAlarmTime.Name = "txtTiltAlarmTime"
        Me.txtTiltAlarmTime.Size = New System.Drawing.Size(51, 21)
        Me.txtTiltAlarmTime.TabIndex = 107
        Me.txtTiltAlarmTime.Text = "10"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(152, 2)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 15)
        Me.Label7.TabIndex = 109
        Me.Label7.Text = "seconds"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(0, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 13)
        Me.Label5.TabIndex = 108
        Me.Label5.Text = "Tilt Alarm Time:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbTilt
        '
        Me.cmbTilt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTilt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTilt.ItemDataValues = "0\ -\ Off\r0\r" & ChrW(&HE001) & "\r0\r" & ChrW(&HE001) & "\r0\r3\ -\ Default\r0\r" & ChrW(&HE001) & "\r0\r" & ChrW(&HE001) & "\r0\r" & ChrW(&HE001) & "\r0\r7\ -\ Most\ " &
    "Sensitive\r0"
        Me.cmbTilt.Location = New System.Drawing.Point(166, 38)
        Me.cmbTilt.Name = "cmbTilt"
        Me.cmbTilt.Size = New System.Drawing.Size(153, 21)
        Me.cmbTilt.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbTilt.TabIndex = 31
        '
        'cmbVolume
        '
        Me.cmbVolume.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVolume.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbVolume.ItemDataValues = "0\ -\ Very\ Quiet\r0\r1\ -\ Quiet\r0\r2\ -\ Loud\r0\r3\ -\ Very\ Loud\r0"
        Me.cmbVolume.Location = New System.Drawing.Point(166, 6)
        Me.cmbVolume.Name = "cmbVolume"
        Me.cmbVolume.Size = New System.Drawing.Size(153, 21)
        Me.cmbVolume.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbVolume.TabIndex = 32
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.VB6_TRANSPARENT
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(78, 8)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(87, 13)
        Me.Label21.TabIndex = 34
        Me.Label21.Text = "Audio Volume:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.VB6_TRANSPARENT
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(70, 40)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(91, 13)
        Me.Label20.TabIndex = 33
        Me.Label20.Text = "Tilt Sensitivity:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdAdminUsers
        '
        Me.cmdAdminUsers.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdminUsers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdminUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdminUsers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdminUsers.Location = New System.Drawing.Point(96, 216)
        Me.cmdAdminUsers.Name = "cmdAdminUsers"
        Me.cmdAdminUsers.Size = New System.Drawing.Size(85, 41)
        Me.cmdAdminUsers.TabIndex = 81
        Me.cmdAdminUsers.Text = "Admin User Maintenance"
        Me.cmdAdminUsers.UseVisualStyleBackColor = False
        Me.cmdAdminUsers.Visible = False
        '
        'cmdDelCanx
        '
        Me.cmdDelCanx.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelCanx.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelCanx.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelCanx.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelCanx.Location = New System.Drawing.Point(104, 178)
        Me.cmdDelCanx.Name = "cmdDelCanx"
        Me.cmdDelCanx.Size = New System.Drawing.Size(65, 25)
        Me.cmdDelCanx.TabIndex = 80
        Me.cmdDelCanx.Text = "Delete"
        Me.cmdDelCanx.UseVisualStyleBackColor = False
        '
        'cmdSaveOrEditPreset
        '
        Me.cmdSaveOrEditPreset.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveOrEditPreset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSaveOrEditPreset.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveOrEditPreset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveOrEditPreset.Location = New System.Drawing.Point(20, 178)
        Me.cmdSaveOrEditPreset.Name = "cmdSaveOrEditPreset"
        Me.cmdSaveOrEditPreset.Size = New System.Drawing.Size(65, 25)
        Me.cmdSaveOrEditPreset.TabIndex = 56
        Me.cmdSaveOrEditPreset.Text = "Edit"
        Me.cmdSaveOrEditPreset.UseVisualStyleBackColor = False
        '
        'cmbPresets
        '
        Me.cmbPresets.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPresets.Location = New System.Drawing.Point(12, 16)
        Me.cmbPresets.Name = "cmbPresets"
        Me.cmbPresets.Size = New System.Drawing.Size(165, 21)
        Me.cmbPresets.TabIndex = 55
        '
        'txtDateModified
        '
        Me.txtDateModified.Enabled = False
        Me.txtDateModified.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDateModified.Location = New System.Drawing.Point(12, 148)
        Me.txtDateModified.Name = "txtDateModified"
        Me.txtDateModified.Size = New System.Drawing.Size(149, 21)
        Me.txtDateModified.TabIndex = 52
        '
        'txtDescription
        '
        Me.txtDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.Location = New System.Drawing.Point(12, 54)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = DorteTia.VB6Library.VBRUN.ScrollBarConstants.vbVertical
        Me.txtDescription.Size = New System.Drawing.Size(163, 73)
        Me.txtDescription.TabIndex = 51
        '
        'cmdAdminLogin
        '
        Me.cmdAdminLogin.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdminLogin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdminLogin.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdminLogin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdminLogin.Location = New System.Drawing.Point(8, 216)
        Me.cmdAdminLogin.Name = "cmdAdminLogin"
        Me.cmdAdminLogin.Size = New System.Drawing.Size(85, 41)
        Me.cmdAdminLogin.TabIndex = 50
        Me.cmdAdminLogin.Text = ModeAdministrate
        Me.cmdAdminLogin.UseVisualStyleBackColor = False
        '
        'lblMode
        '
        Me.lblMode.BackColor = System.Drawing.SystemColors.Control
        Me.lblMode.Font = New System.Drawing.Font("Tahoma", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.ForeColor = System.Drawing.Color.Red
        Me.lblMode.Location = New System.Drawing.Point(14, 268)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(161, 19)
        Me.lblMode.TabIndex = 91
        Me.lblMode.Text = "ADMIN MODE"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDateModified
        '
        Me.lblDateModified.BackColor = System.Drawing.SystemColors.Control
        Me.lblDateModified.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateModified.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateModified.Location = New System.Drawing.Point(16, 132)
        Me.lblDateModified.Name = "lblDateModified"
        Me.lblDateModified.Size = New System.Drawing.Size(101, 13)
        Me.lblDateModified.TabIndex = 54
        Me.lblDateModified.Text = "Date Modified:"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDescription.Location = New System.Drawing.Point(16, 40)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(145, 13)
        Me.lblDescription.TabIndex = 53
        Me.lblDescription.Text = "Description / Notes:"
        '
        'cmdAutoFetch
        '
        Me.cmdAutoFetch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAutoFetch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAutoFetch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoFetch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAutoFetch.Location = New System.Drawing.Point(252, 46)
        Me.cmdAutoFetch.Name = "cmdAutoFetch"
        Me.cmdAutoFetch.Size = New System.Drawing.Size(73, 25)
        Me.cmdAutoFetch.TabIndex = 47
        Me.cmdAutoFetch.Text = "AutoFetch"
        Me.cmdAutoFetch.UseVisualStyleBackColor = False
        '
        'mPrintName
        '
        Me.mPrintName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mPrintName.Location = New System.Drawing.Point(14, 332)
        Me.mPrintName.Name = "mPrintName"
        Me.mPrintName.Size = New System.Drawing.Size(161, 22)
        Me.mPrintName.TabIndex = 46
        Me.mPrintName.Text = "mPrintName"
        '
        'fraPrintMode
        '
        Me.fraPrintMode.BackColor = System.Drawing.SystemColors.Control
        Me.fraPrintMode.Controls.Add(Me.pmHelp)
        Me.fraPrintMode.Controls.Add(Me.mpm_printWhat)
        Me.fraPrintMode.Controls.Add(Me.mpm_custom)
        Me.fraPrintMode.Controls.Add(Me.mpm_newWay)
        Me.fraPrintMode.Controls.Add(Me.mpm_oldWay)
        Me.fraPrintMode.Controls.Add(Me.Label55)
        Me.fraPrintMode.Controls.Add(Me.Label54)
        Me.fraPrintMode.Controls.Add(Me.Label53)
        Me.fraPrintMode.Controls.Add(Me.Label51)
        Me.fraPrintMode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPrintMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPrintMode.Location = New System.Drawing.Point(424, 376)
        Me.fraPrintMode.Name = "fraPrintMode"
        Me.fraPrintMode.Size = New System.Drawing.Size(161, 97)
        Me.fraPrintMode.TabIndex = 39
        Me.fraPrintMode.TabStop = False
        '
        'pmHelp
        '
        Me.pmHelp.BackColor = System.Drawing.SystemColors.Control
        Me.pmHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pmHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pmHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pmHelp.Location = New System.Drawing.Point(136, 48)
        Me.pmHelp.Name = "pmHelp"
        Me.pmHelp.Size = New System.Drawing.Size(17, 17)
        Me.pmHelp.TabIndex = 44
        Me.pmHelp.Text = "?"
        Me.pmHelp.UseVisualStyleBackColor = False
        '
        'mpm_printWhat
        '
        Me.mpm_printWhat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mpm_printWhat.Location = New System.Drawing.Point(8, 68)
        Me.mpm_printWhat.Name = "mpm_printWhat"
        Me.mpm_printWhat.Size = New System.Drawing.Size(145, 20)
        Me.mpm_printWhat.TabIndex = 43
        Me.mpm_printWhat.Text = "a_c+ Aa be"
        '
        'mpm_custom
        '
        Me.mpm_custom.BackColor = System.Drawing.SystemColors.Control
        Me.mpm_custom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mpm_custom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mpm_custom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mpm_custom.Location = New System.Drawing.Point(8, 48)
        Me.mpm_custom.Name = "mpm_custom"
        Me.mpm_custom.Size = New System.Drawing.Size(15, 17)
        Me.mpm_custom.TabIndex = 42
        Me.mpm_custom.TabStop = True
        Me.mpm_custom.Text = "Custom:"
        Me.mpm_custom.UseVisualStyleBackColor = False
        '
        'mpm_newWay
        '
        Me.mpm_newWay.BackColor = System.Drawing.SystemColors.Control
        Me.mpm_newWay.Checked = True
        Me.mpm_newWay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mpm_newWay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mpm_newWay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mpm_newWay.Location = New System.Drawing.Point(8, 32)
        Me.mpm_newWay.Name = "mpm_newWay"
        Me.mpm_newWay.Size = New System.Drawing.Size(15, 17)
        Me.mpm_newWay.TabIndex = 41
        Me.mpm_newWay.TabStop = True
        Me.mpm_newWay.Text = "New Way"
        Me.mpm_newWay.UseVisualStyleBackColor = False
        '
        'mpm_oldWay
        '
        Me.mpm_oldWay.BackColor = System.Drawing.SystemColors.Control
        Me.mpm_oldWay.Enabled = False
        Me.mpm_oldWay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mpm_oldWay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mpm_oldWay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mpm_oldWay.Location = New System.Drawing.Point(8, 16)
        Me.mpm_oldWay.Name = "mpm_oldWay"
        Me.mpm_oldWay.Size = New System.Drawing.Size(15, 17)
        Me.mpm_oldWay.TabIndex = 40
        Me.mpm_oldWay.TabStop = True
        Me.mpm_oldWay.Text = "Old Way"
        Me.mpm_oldWay.UseVisualStyleBackColor = False
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.SystemColors.Control
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label55.Location = New System.Drawing.Point(26, 48)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(53, 13)
        Me.Label55.TabIndex = 90
        Me.Label55.Text = "Custom:"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.BackColor = System.Drawing.SystemColors.Control
        Me.Label54.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label54.Location = New System.Drawing.Point(26, 32)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(58, 13)
        Me.Label54.TabIndex = 89
        Me.Label54.Text = "New Way"
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.SystemColors.Control
        Me.Label53.Enabled = False
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label53.Location = New System.Drawing.Point(26, 16)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(57, 13)
        Me.Label53.TabIndex = 88
        Me.Label53.Text = "Old Way"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.BackColor = System.Drawing.SystemColors.Control
        Me.Label51.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label51.Location = New System.Drawing.Point(46, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(68, 13)
        Me.Label51.TabIndex = 87
        Me.Label51.Text = "Print Mode"
        '
        'txtLockout
        '
        Me.txtLockout.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLockout.Location = New System.Drawing.Point(504, 234)
        Me.txtLockout.MaxLength = 8
        Me.txtLockout.Name = "txtLockout"
        Me.txtLockout.Size = New System.Drawing.Size(67, 21)
        Me.txtLockout.TabIndex = 35
        Me.txtLockout.Text = "5/5/5"
        '
        'cmbCustomer
        '
        Me.cmbCustomer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCustomer.Location = New System.Drawing.Point(280, 308)
        Me.cmbCustomer.Name = "cmbCustomer"
        Me.cmbCustomer.Size = New System.Drawing.Size(185, 21)
        Me.cmbCustomer.TabIndex = 25
        Me.cmbCustomer.Text = "cmbCustomer"
        '
        'txtSD
        '
        Me.txtSD.AllowPromptAsInput = False
        Me.txtSD.Enabled = False
        Me.txtSD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSD.Format = "mm/dd/yyyy"
        Me.txtSD.HideSelection = False
        Me.txtSD.Location = New System.Drawing.Point(454, 282)
        Me.txtSD.Mask = "##/##/####"
        Me.txtSD.Name = "txtSD"
        Me.txtSD.ResetOnPrompt = False
        Me.txtSD.ResetOnSpace = False
        Me.txtSD.Size = New System.Drawing.Size(89, 20)
        Me.txtSD.TabIndex = 24
        Me.txtSD.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        '
        'cmbLabels
        '
        Me.cmbLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLabels.Enabled = False
        Me.cmbLabels.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLabels.ItemDataValues = "Standard\ \(encrypted\)\r0\rNo\ Graphics\r0"
        Me.cmbLabels.Location = New System.Drawing.Point(320, 340)
        Me.cmbLabels.Name = "cmbLabels"
        Me.cmbLabels.Size = New System.Drawing.Size(121, 21)
        Me.cmbLabels.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbLabels.TabIndex = 22
        '
        'cmbTime
        '
        Me.cmbTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTime.Enabled = False
        Me.cmbTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTime.ItemDataValues = resources.GetString("cmbTime.ItemDataValues")
        Me.cmbTime.Location = New System.Drawing.Point(320, 396)
        Me.cmbTime.Name = "cmbTime"
        Me.cmbTime.Size = New System.Drawing.Size(81, 21)
        Me.cmbTime.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbTime.TabIndex = 8
        Me.cmbTime.Visible = False
        '
        'chkAdjustTime
        '
        Me.chkAdjustTime.BackColor = System.Drawing.SystemColors.Control
        Me.chkAdjustTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAdjustTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdjustTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAdjustTime.Location = New System.Drawing.Point(216, 396)
        Me.chkAdjustTime.Name = "chkAdjustTime"
        Me.chkAdjustTime.Size = New System.Drawing.Size(15, 17)
        Me.chkAdjustTime.TabIndex = 7
        Me.chkAdjustTime.Text = "Adjust Time"
        Me.chkAdjustTime.UseVisualStyleBackColor = False
        Me.chkAdjustTime.Visible = False
        '
        'cmdEditUsers
        '
        Me.cmdEditUsers.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditUsers.Enabled = False
        Me.cmdEditUsers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEditUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditUsers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditUsers.Location = New System.Drawing.Point(320, 372)
        Me.cmdEditUsers.Name = "cmdEditUsers"
        Me.cmdEditUsers.Size = New System.Drawing.Size(81, 17)
        Me.cmdEditUsers.TabIndex = 6
        Me.cmdEditUsers.Text = "Edit Users"
        Me.cmdEditUsers.UseVisualStyleBackColor = False
        '
        'chkAddUsers
        '
        Me.chkAddUsers.BackColor = System.Drawing.SystemColors.Control
        Me.chkAddUsers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAddUsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAddUsers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAddUsers.Location = New System.Drawing.Point(216, 370)
        Me.chkAddUsers.Name = "chkAddUsers"
        Me.chkAddUsers.Size = New System.Drawing.Size(11, 17)
        Me.chkAddUsers.TabIndex = 5
        Me.chkAddUsers.Text = "Add Users"
        Me.chkAddUsers.UseVisualStyleBackColor = False
        '
        'chkPrintLabel
        '
        Me.chkPrintLabel.BackColor = System.Drawing.SystemColors.Control
        Me.chkPrintLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkPrintLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPrintLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPrintLabel.Location = New System.Drawing.Point(216, 342)
        Me.chkPrintLabel.Name = "chkPrintLabel"
        Me.chkPrintLabel.Size = New System.Drawing.Size(15, 17)
        Me.chkPrintLabel.TabIndex = 4
        Me.chkPrintLabel.Text = "Reprint Label"
        Me.chkPrintLabel.UseVisualStyleBackColor = False
        '
        'cmbFRC
        '
        Me.cmbFRC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFRC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFRC.Location = New System.Drawing.Point(244, 96)
        Me.cmbFRC.Name = "cmbFRC"
        Me.cmbFRC.Size = New System.Drawing.Size(89, 21)
        Me.cmbFRC.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbFRC.TabIndex = 3
        '
        'txtFRC
        '
        Me.txtFRC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFRC.Location = New System.Drawing.Point(106, 96)
        Me.txtFRC.MaxLength = 16
        Me.txtFRC.Name = "txtFRC"
        Me.txtFRC.Size = New System.Drawing.Size(129, 21)
        Me.txtFRC.TabIndex = 2
        '
        'txtUC
        '
        Me.txtUC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUC.Location = New System.Drawing.Point(106, 70)
        Me.txtUC.MaxLength = 16
        Me.txtUC.Name = "txtUC"
        Me.txtUC.ReadOnly = True
        Me.txtUC.Size = New System.Drawing.Size(129, 21)
        Me.txtUC.TabIndex = 1
        '
        'txtSN
        '
        Me.txtSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSN.Location = New System.Drawing.Point(106, 44)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.Size = New System.Drawing.Size(129, 21)
        Me.txtSN.TabIndex = 0
        '
        'cmdAbort
        '
        Me.cmdAbort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAbort.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAbort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAbort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbort.Location = New System.Drawing.Point(328, 533)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(185, 21)
        Me.cmdAbort.TabIndex = 137
        Me.cmdAbort.Text = "Abort Programming"
        Me.cmdAbort.UseVisualStyleBackColor = False
        Me.cmdAbort.Visible = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(382, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 13)
        Me.Label6.TabIndex = 133
        Me.Label6.Text = "FW Flag"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label12_001
        '
        Me.Label12_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label12_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12_001.Location = New System.Drawing.Point(234, 268)
        Me.Label12_001.Name = "Label12_001"
        Me.Label12_001.Size = New System.Drawing.Size(89, 13)
        Me.Label12_001.TabIndex = 113
        Me.Label12_001.Text = "After Save:"
        Me.Label12_001.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblFDafter
        '
        Me.lblFDafter.BackColor = System.Drawing.SystemColors.Control
        Me.lblFDafter.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.VB6_FIXED_SINGLE
        Me.lblFDafter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFDafter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFDafter.Location = New System.Drawing.Point(234, 284)
        Me.lblFDafter.Name = "lblFDafter"
        Me.lblFDafter.Size = New System.Drawing.Size(89, 19)
        Me.lblFDafter.TabIndex = 112
        Me.lblFDafter.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label17.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_FLAT
        Me.Label17.BackColor = System.Drawing.SystemColors.Window
        Me.Label17.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.VB6_FIXED_SINGLE
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label17.Location = New System.Drawing.Point(37, 418)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(128, 15)
        Me.Label17.TabIndex = 92
        Me.Label17.Text = "Lock Family \ Type"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label44.Location = New System.Drawing.Point(232, 398)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(75, 13)
        Me.Label44.TabIndex = 86
        Me.Label44.Text = "Adjust Time"
        Me.Label44.Visible = False
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label43.Location = New System.Drawing.Point(232, 372)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(64, 13)
        Me.Label43.TabIndex = 85
        Me.Label43.Text = "Add Users"
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.SystemColors.Control
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label42.Location = New System.Drawing.Point(232, 344)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(77, 13)
        Me.Label42.TabIndex = 84
        Me.Label42.Text = "Print Label"
        '
        'lblCurrentLock
        '
        Me.lblCurrentLock.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentLock.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentLock.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblCurrentLock.Location = New System.Drawing.Point(114, 20)
        Me.lblCurrentLock.Name = "lblCurrentLock"
        Me.lblCurrentLock.Size = New System.Drawing.Size(149, 17)
        Me.lblCurrentLock.TabIndex = 48
        Me.lblCurrentLock.Text = "Current Lock Codes"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(16, 316)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(89, 17)
        Me.Label25.TabIndex = 45
        Me.Label25.Text = "Printer Name:"
        '
        'lblLockOut
        '
        Me.lblLockOut.AutoSize = True
        Me.lblLockOut.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockOut.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockOut.Location = New System.Drawing.Point(450, 236)
        Me.lblLockOut.Name = "lblLockOut"
        Me.lblLockOut.Size = New System.Drawing.Size(55, 13)
        Me.lblLockOut.TabIndex = 27
        Me.lblLockOut.Text = "Lockout:"
        Me.lblLockOut.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(44, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(284, 13)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "Place the cursor in the Serial Number box before scanning"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Gray
        Me.lblStatus.Location = New System.Drawing.Point(297, 484)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(259, 37)
        Me.lblStatus.TabIndex = 21
        Me.lblStatus.Text = "Ready"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(192, 312)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(81, 17)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "Customer:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(454, 266)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(92, 13)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "Customer Ship:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(20, 284)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(49, 17)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Dates:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFD
        '
        Me.lblFD.BackColor = System.Drawing.SystemColors.Control
        Me.lblFD.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.VB6_FIXED_SINGLE
        Me.lblFD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFD.Location = New System.Drawing.Point(130, 284)
        Me.lblFD.Name = "lblFD"
        Me.lblFD.Size = New System.Drawing.Size(89, 19)
        Me.lblFD.TabIndex = 17
        Me.lblFD.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label12_000
        '
        Me.Label12_000.AutoSize = True
        Me.Label12_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label12_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12_000.Location = New System.Drawing.Point(70, 268)
        Me.Label12_000.Name = "Label12_000"
        Me.Label12_000.Size = New System.Drawing.Size(127, 13)
        Me.Label12_000.TabIndex = 16
        Me.Label12_000.Text = "Firmware:      Current:"
        Me.Label12_000.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMD
        '
        Me.lblMD.BackColor = System.Drawing.SystemColors.Control
        Me.lblMD.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.VB6_FIXED_SINGLE
        Me.lblMD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMD.Location = New System.Drawing.Point(352, 284)
        Me.lblMD.Name = "lblMD"
        Me.lblMD.Size = New System.Drawing.Size(89, 19)
        Me.lblMD.TabIndex = 15
        Me.lblMD.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(352, 268)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(89, 17)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Manufacture:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblFRC
        '
        Me.lblFRC.BackColor = System.Drawing.SystemColors.Control
        Me.lblFRC.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFRC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFRC.Location = New System.Drawing.Point(7, 102)
        Me.lblFRC.Name = "lblFRC"
        Me.lblFRC.Size = New System.Drawing.Size(93, 15)
        Me.lblFRC.TabIndex = 13
        Me.lblFRC.Text = "Setup Code:"
        Me.lblFRC.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(7, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 17)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Pass Code:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(7, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 17)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Serial Number:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SSTab1_TabPage1_ShapeContainer
        '
        Me.SSTab1_TabPage1_ShapeContainer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1_ShapeContainer.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1_TabPage1_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.SSTab1_TabPage1_ShapeContainer.Name = "SSTab1_TabPage1_ShapeContainer"
        Me.SSTab1_TabPage1_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line6, Me.Line5, Me.Line4, Me.Line3, Me.Line2, Me.Line1})
        Me.SSTab1_TabPage1_ShapeContainer.Size = New System.Drawing.Size(801, 560)
        Me.SSTab1_TabPage1_ShapeContainer.TabIndex = 141
        Me.SSTab1_TabPage1_ShapeContainer.TabStop = False
        '
        'Line6
        '
        Me.Line6.BorderColor = System.Drawing.Color.Gray
        Me.Line6.Name = "Line6"
        Me.Line6.X1_ = CType(70, Long)
        Me.Line6.X2_ = CType(544, Long)
        Me.Line6.Y1_ = CType(264, Long)
        Me.Line6.Y2_ = CType(264, Long)
        '
        'Line5
        '
        Me.Line5.BorderColor = System.Drawing.Color.Gray
        Me.Line5.Name = "Line5"
        Me.Line5.X1_ = CType(70, Long)
        Me.Line5.X2_ = CType(546, Long)
        Me.Line5.Y1_ = CType(306, Long)
        Me.Line5.Y2_ = CType(306, Long)
        '
        'Line4
        '
        Me.Line4.BorderColor = System.Drawing.Color.Gray
        Me.Line4.Name = "Line4"
        Me.Line4.X1_ = CType(200, Long)
        Me.Line4.X2_ = CType(544, Long)
        Me.Line4.Y1_ = CType(336, Long)
        Me.Line4.Y2_ = CType(336, Long)
        '
        'Line3
        '
        Me.Line3.BorderColor = System.Drawing.Color.Gray
        Me.Line3.Name = "Line3"
        Me.Line3.X1_ = CType(200, Long)
        Me.Line3.X2_ = CType(416, Long)
        Me.Line3.Y1_ = CType(392, Long)
        Me.Line3.Y2_ = CType(392, Long)
        '
        'Line2
        '
        Me.Line2.BorderColor = System.Drawing.Color.Gray
        Me.Line2.Name = "Line2"
        Me.Line2.X1_ = CType(200, Long)
        Me.Line2.X2_ = CType(544, Long)
        Me.Line2.Y1_ = CType(364, Long)
        Me.Line2.Y2_ = CType(364, Long)
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.Color.Gray
        Me.Line1.Name = "Line1"
        Me.Line1.X1_ = CType(28, Long)
        Me.Line1.X2_ = CType(340, Long)
        Me.Line1.Y1_ = CType(124, Long)
        Me.Line1.Y2_ = CType(124, Long)
        '
        'SSTab1_TabPage2
        '
        Me.SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage2.Controls.Add(Me.fmTab2)
        Me.SSTab1_TabPage2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage2.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage2.Name = "SSTab1_TabPage2"
        Me.SSTab1_TabPage2.Size = New System.Drawing.Size(801, 560)
        Me.SSTab1_TabPage2.TabIndex = 2
        Me.SSTab1_TabPage2.Text = "View Database"
        '
        'fmTab2
        '
        Me.fmTab2.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_3D
        Me.fmTab2.BackColor = System.Drawing.SystemColors.Control
        Me.fmTab2.Controls.Add(Me.cmdViewPrintLabel)
        Me.fmTab2.Controls.Add(Me.cmdViewAllConfig)
        Me.fmTab2.Controls.Add(Me.cmdViewLockConfig)
        Me.fmTab2.Controls.Add(Me.cmdSaveGridToFile)
        Me.fmTab2.Controls.Add(Me.Combo4)
        Me.fmTab2.Controls.Add(Me.Combo1)
        Me.fmTab2.Controls.Add(Me.Combo2)
        Me.fmTab2.Controls.Add(Me.cmdGo)
        Me.fmTab2.Controls.Add(Me.cmdDelete)
        Me.fmTab2.Controls.Add(Me.cmdPrint)
        Me.fmTab2.Controls.Add(Me.grdManuf)
        Me.fmTab2.Controls.Add(Me.Combo3)
        Me.fmTab2.Controls.Add(Me.Label2)
        Me.fmTab2.Controls.Add(Me.Label10)
        Me.fmTab2.Controls.Add(Me.Label8)
        Me.fmTab2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fmTab2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fmTab2.Location = New System.Drawing.Point(4, 4)
        Me.fmTab2.Name = "fmTab2"
        Me.fmTab2.Size = New System.Drawing.Size(797, 473)
        Me.fmTab2.TabIndex = 67
        '
        'cmdViewPrintLabel
        '
        Me.cmdViewPrintLabel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewPrintLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdViewPrintLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewPrintLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewPrintLabel.Location = New System.Drawing.Point(106, 448)
        Me.cmdViewPrintLabel.Name = "cmdViewPrintLabel"
        Me.cmdViewPrintLabel.Size = New System.Drawing.Size(74, 19)
        Me.cmdViewPrintLabel.TabIndex = 131
        Me.cmdViewPrintLabel.Text = "Print Label"
        Me.cmdViewPrintLabel.UseVisualStyleBackColor = False
        '
        'cmdViewAllConfig
        '
        Me.cmdViewAllConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewAllConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdViewAllConfig.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewAllConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewAllConfig.Location = New System.Drawing.Point(628, 448)
        Me.cmdViewAllConfig.Name = "cmdViewAllConfig"
        Me.cmdViewAllConfig.Size = New System.Drawing.Size(149, 21)
        Me.cmdViewAllConfig.TabIndex = 83
        Me.cmdViewAllConfig.Text = "View All Configurations"
        Me.cmdViewAllConfig.UseVisualStyleBackColor = False
        '
        'cmdViewLockConfig
        '
        Me.cmdViewLockConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdViewLockConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdViewLockConfig.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdViewLockConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdViewLockConfig.Location = New System.Drawing.Point(628, 424)
        Me.cmdViewLockConfig.Name = "cmdViewLockConfig"
        Me.cmdViewLockConfig.Size = New System.Drawing.Size(149, 21)
        Me.cmdViewLockConfig.TabIndex = 82
        Me.cmdViewLockConfig.Text = "View Lock Configuration"
        Me.cmdViewLockConfig.UseVisualStyleBackColor = False
        '
        'cmdSaveGridToFile
        '
        Me.cmdSaveGridToFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveGridToFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveGridToFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveGridToFile.Image = CType(resources.GetObject("cmdSaveGridToFile.Image"), System.Drawing.Image)
        Me.cmdSaveGridToFile.Location = New System.Drawing.Point(0, 445)
        Me.cmdSaveGridToFile.Name = "cmdSaveGridToFile"
        Me.cmdSaveGridToFile.Picture = CType(resources.GetObject("cmdSaveGridToFile.Picture"), System.Drawing.Image)
        Me.cmdSaveGridToFile.Size = New System.Drawing.Size(25, 22)
        Me.cmdSaveGridToFile.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdSaveGridToFile.TabIndex = 75
        Me.ToolTip1.SetToolTip(Me.cmdSaveGridToFile, "Save to Text File")
        Me.cmdSaveGridToFile.UseVisualStyleBackColor = False
        '
        'Combo4
        '
        Me.Combo4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo4.Location = New System.Drawing.Point(456, 445)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.Size = New System.Drawing.Size(113, 21)
        Me.Combo4.TabIndex = 74
        Me.Combo4.Text = "Combo4"
        '
        'Combo1
        '
        Me.Combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo1.ItemDataValues = "Filter\ By\r0\rSort\ By\r0"
        Me.Combo1.Location = New System.Drawing.Point(192, 445)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(97, 21)
        Me.Combo1.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.Combo1.TabIndex = 73
        '
        'Combo2
        '
        Me.Combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo2.ItemDataValues = "SerialNumber\r0\rPassCode\r0\rUser\ Reset\r0\rSetup\ Code\r0\rMasterKey\r0\rMK\ Super\r0\rCompany" &
    "\r0\rShip\ Date\r0\rManufactureDate\r0\rFW\ Date\r0\rConfig\ ID\r0\rConfig\ Db\r0"
        Me.Combo2.Location = New System.Drawing.Point(296, 445)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Size = New System.Drawing.Size(105, 21)
        Me.Combo2.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.Combo2.TabIndex = 72
        '
        'cmdGo
        '
        Me.cmdGo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGo.Location = New System.Drawing.Point(576, 445)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(25, 21)
        Me.cmdGo.TabIndex = 70
        Me.cmdGo.Text = "Go"
        Me.cmdGo.UseVisualStyleBackColor = False
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Image = CType(resources.GetObject("cmdDelete.Image"), System.Drawing.Image)
        Me.cmdDelete.Location = New System.Drawing.Point(64, 445)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Picture = CType(resources.GetObject("cmdDelete.Picture"), System.Drawing.Image)
        Me.cmdDelete.Size = New System.Drawing.Size(25, 22)
        Me.cmdDelete.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdDelete.TabIndex = 69
        Me.ToolTip1.SetToolTip(Me.cmdDelete, "Delete Selected Record")
        Me.cmdDelete.UseVisualStyleBackColor = False
        '
        'cmdPrint
        '
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(32, 444)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Picture = CType(resources.GetObject("cmdPrint.Picture"), System.Drawing.Image)
        Me.cmdPrint.Size = New System.Drawing.Size(25, 22)
        Me.cmdPrint.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdPrint.TabIndex = 68
        Me.ToolTip1.SetToolTip(Me.cmdPrint, "Print Current Screen")
        Me.cmdPrint.UseVisualStyleBackColor = False
        '
        'grdManuf
        '
        Me.grdManuf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdManuf.Location = New System.Drawing.Point(0, 0)
        Me.grdManuf.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.grdManuf.LookAndFeel.UseDefaultLookAndFeel = False
        Me.grdManuf.MainView = Me.GridView1
        Me.grdManuf.Name = "grdManuf"
        Me.grdManuf.Size = New System.Drawing.Size(769, 417)
        Me.grdManuf.TabIndex = 76
        Me.grdManuf.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.GridView1.GridControl = Me.grdManuf
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowIndicator = False
        '
        'Combo3
        '
        Me.Combo3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Combo3.ItemDataValues = "ASC\r0\rDESC\r0"
        Me.Combo3.Location = New System.Drawing.Point(408, 445)
        Me.Combo3.Name = "Combo3"
        Me.Combo3.Size = New System.Drawing.Size(57, 21)
        Me.Combo3.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.Combo3.TabIndex = 71
        Me.Combo3.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(368, 424)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 79
        Me.Label2.Text = "Criteria:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(769, 417)
        Me.Label10.TabIndex = 78
        Me.Label10.Text = "Label10"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(352, 424)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(249, 17)
        Me.Label8.TabIndex = 77
        Me.Label8.Text = "(When filtering, use % as wildcard character) "
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dlgDatabase
        '
        Me.dlgDatabase.CancelError = True
        Me.dlgDatabase.ColorDialog = Nothing
        Me.dlgDatabase.FontDialog = Nothing
        Me.dlgDatabase.FontSize = 8.0!
        Me.dlgDatabase.Min = CType(0, Short)
        Me.dlgDatabase.Name = "dlgDatabase"
        Me.dlgDatabase.Name6 = "dlgDatabase"
        Me.dlgDatabase.OpenFileDialog = Nothing
        Me.dlgDatabase.ParentForm = Me
        Me.dlgDatabase.PrintDialog = Nothing
        Me.dlgDatabase.SaveFileDialog = Nothing
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(719, 596)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(73, 25)
        Me.cmdClose.TabIndex = 9
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'TALBarCd1
        '
        Me.TALBarCd1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TALBarCd1.AutoModule = True
        Me.TALBarCd1.Autosize = True
        Me.TALBarCd1.BackColor = System.Drawing.Color.White
        Me.TALBarCd1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TALBarCd1.Location = New System.Drawing.Point(15, 365)
        Me.TALBarCd1.Message = ""
        Me.TALBarCd1.Name = "TALBarCd1"
        Me.TALBarCd1.PDFAspectRatio = 0.5!
        Me.TALBarCd1.ShowText = False
        Me.TALBarCd1.Size = New System.Drawing.Size(256, 256)
        Me.TALBarCd1.Symbology = ZenteBex.TALBarCd.BarcodeType.PDF417
        Me.TALBarCd1.TabIndex = 140
        Me.TALBarCd1.Visible = False
        '
        'txtConfigDSN
        '
        Me.txtConfigDSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfigDSN.Location = New System.Drawing.Point(184, 280)
        Me.txtConfigDSN.Name = "txtConfigDSN"
        Me.txtConfigDSN.ReadOnly = True
        Me.txtConfigDSN.Size = New System.Drawing.Size(353, 21)
        Me.txtConfigDSN.TabIndex = 60
        '
        'txtManufDSN
        '
        Me.txtManufDSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtManufDSN.Location = New System.Drawing.Point(184, 80)
        Me.txtManufDSN.Name = "txtManufDSN"
        Me.txtManufDSN.ReadOnly = True
        Me.txtManufDSN.Size = New System.Drawing.Size(353, 21)
        Me.txtManufDSN.TabIndex = 64
        '
        'frmManufacturer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.ClientSize = New System.Drawing.Size(811, 628)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.TALBarCd1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, -3)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmManufacturer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Manufacturer's Screen"
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.fmTab0.ResumeLayout(False)
        Me.fmTab0.PerformLayout()
        Me.SSTab1_TabPage1.ResumeLayout(False)
        Me.SSTab1_TabPage1.PerformLayout()
        CType(Me.chkAllowDowngrade.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbLocks.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSnapChk.ResumeLayout(False)
        Me.fraSnapChk.PerformLayout()
        Me.fraFeatures.ResumeLayout(False)
        Me.fraElockCmb.ResumeLayout(False)
        Me.fraLatchVolt.ResumeLayout(False)
        Me.fraLANTimes.ResumeLayout(False)
        Me.fraLANTimes.PerformLayout()
        Me.framPresets.ResumeLayout(False)
        Me.framPresets.PerformLayout()
        Me.fraSnapCmb.ResumeLayout(False)
        Me.fraSnapCmb.PerformLayout()
        Me.fraTiltAlarmTime.ResumeLayout(False)
        Me.fraTiltAlarmTime.PerformLayout()
        Me.fraPrintMode.ResumeLayout(False)
        Me.fraPrintMode.PerformLayout()
        Me.SSTab1_TabPage2.ResumeLayout(False)
        Me.fmTab2.ResumeLayout(False)
        CType(Me.grdManuf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
