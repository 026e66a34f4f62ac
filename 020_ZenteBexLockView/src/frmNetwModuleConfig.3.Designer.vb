Partial Friend Class frmNetwModuleConfig
    Inherits DorteTia.VB6Library.VB6Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNetwModuleConfig))
        Me.cmdCertHelp = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdFW = New DorteTia.VB6Library.VB6CommandButton()
        Me.cdlg1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.cmdTest = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdGetRecent = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdGetModule = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraSecurity = New DorteTia.VB6Library.VB6Frame()
        Me.fraWEP = New DorteTia.VB6Library.VB6Frame()
        Me.txtWEPKey_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_012 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_011 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_010 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_009 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_008 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_007 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_006 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_005 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtWEPKey_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblWarnKeys = New DorteTia.VB6Library.VB6Label()
        Me.chkSkipRootCA = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optBand_02 = New System.Windows.Forms.RadioButton()
        Me.optBand_01 = New System.Windows.Forms.RadioButton()
        Me.optBand_00 = New System.Windows.Forms.RadioButton()
        Me.optSecuritytype_010 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optSecurityType_009 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optSecurityType_006 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optSecurityType_005 = New DorteTia.VB6Library.VB6OptionButton()
        Me.txtSSID = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdSSID = New DorteTia.VB6Library.VB6CommandButton()
        Me.optSecurityType_004 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optSecurityType_003 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optSecurityType_002 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optSecurityType_001 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optSecurityType_000 = New DorteTia.VB6Library.VB6OptionButton()
        Me.lblSSID = New DorteTia.VB6Library.VB6Label()
        Me.lblSSID2 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.fraEnterprise = New DorteTia.VB6Library.VB6Frame()
        Me.pnlShowLastCerts = New System.Windows.Forms.Panel()
        Me.cmdClearClientCA2 = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdBrowseClientCA2 = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtClientCA2 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblClientCA2 = New DorteTia.VB6Library.VB6Label()
        Me.txtRadiusCA = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdBrowseRadCA = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdClearRCA = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdClearCPK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdBrowseClientPrivKey = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtClientPrivKey = New DorteTia.VB6Library.VB6TextBox()
        Me.lblRadiusCA = New DorteTia.VB6Library.VB6Label()
        Me.lblPrivKey = New DorteTia.VB6Library.VB6Label()
        Me.chkAllinOne = New System.Windows.Forms.CheckBox()
        Me.fraEAPType = New System.Windows.Forms.GroupBox()
        Me.optEAPType_03 = New System.Windows.Forms.RadioButton()
        Me.optEAPType_02 = New System.Windows.Forms.RadioButton()
        Me.optEAPType_01 = New System.Windows.Forms.RadioButton()
        Me.optEAPType_00 = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdClearCCA = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdBrowseClientCA = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtClientCA = New DorteTia.VB6Library.VB6TextBox()
        Me.txtRadiusUPW = New DorteTia.VB6Library.VB6TextBox()
        Me.txtRadiusUname = New DorteTia.VB6Library.VB6TextBox()
        Me.lblClientCA = New DorteTia.VB6Library.VB6Label()
        Me.lblEntPW = New DorteTia.VB6Library.VB6Label()
        Me.lblEntUname = New DorteTia.VB6Library.VB6Label()
        Me.fraWPA = New DorteTia.VB6Library.VB6Frame()
        Me.txtPSK = New DorteTia.VB6Library.VB6TextBox()
        Me.lblWarnKey = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.fraConnectParams = New DorteTia.VB6Library.VB6Frame()
        Me.fraServerParams = New DorteTia.VB6Library.VB6Frame()
        Me.fraSubnet = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtSubIP_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSubIP_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSubIP_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSubIP_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.LabelPeriod_011 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_010 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_009 = New DorteTia.VB6Library.VB6Label()
        Me.Label6_001 = New DorteTia.VB6Library.VB6Label()
        Me.chkSubnet = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkGateway = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraGateway = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtGIP_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtGIP_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtGIP_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtGIP_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.Label6_000 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_008 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_007 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_006 = New DorteTia.VB6Library.VB6Label()
        Me.txtPort = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSIP_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSIP_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSIP_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSIP_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_005 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_004 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_003 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.fraLockParams = New DorteTia.VB6Library.VB6Frame()
        Me.fraLockIP = New DorteTia.VB6Library.VB6Frame()
        Me.txtIP_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtIP_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtIP_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtIP_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.LabelPeriod_000 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_001 = New DorteTia.VB6Library.VB6Label()
        Me.LabelPeriod_002 = New DorteTia.VB6Library.VB6Label()
        Me.optLockIP_001 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optLockIP_000 = New DorteTia.VB6Library.VB6OptionButton()
        Me.lblDisplayInfo = New DorteTia.VB6Library.VB6Label()
        Me.lblStatus = New DorteTia.VB6Library.VB6Label()
        Me.fraSecurity.SuspendLayout()
        Me.fraWEP.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.fraEnterprise.SuspendLayout()
        Me.pnlShowLastCerts.SuspendLayout()
        Me.fraEAPType.SuspendLayout()
        Me.fraWPA.SuspendLayout()
        Me.fraConnectParams.SuspendLayout()
        Me.fraServerParams.SuspendLayout()
        Me.fraSubnet.SuspendLayout()
        Me.fraGateway.SuspendLayout()
        Me.fraLockParams.SuspendLayout()
        Me.fraLockIP.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCertHelp
        '
        Me.cmdCertHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCertHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCertHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCertHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCertHelp.Location = New System.Drawing.Point(724, 6)
        Me.cmdCertHelp.Name = "cmdCertHelp"
        Me.cmdCertHelp.Picture = CType(resources.GetObject("cmdCertHelp.Picture"), System.Drawing.Image)
        Me.cmdCertHelp.Size = New System.Drawing.Size(59, 27)
        Me.cmdCertHelp.TabIndex = 104
        Me.cmdCertHelp.Text = "Help"
        Me.cmdCertHelp.UseVisualStyleBackColor = False
        '
        'cmdFW
        '
        Me.cmdFW.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFW.Location = New System.Drawing.Point(544, 584)
        Me.cmdFW.Name = "cmdFW"
        Me.cmdFW.Size = New System.Drawing.Size(87, 31)
        Me.cmdFW.TabIndex = 99
        Me.cmdFW.Text = CaptionDefault
        Me.cmdFW.UseVisualStyleBackColor = False
        '
        'cdlg1
        '
        Me.cdlg1.CancelError = True
        Me.cdlg1.ColorDialog = Nothing
        Me.cdlg1.FontDialog = Nothing
        Me.cdlg1.FontSize = 8.0!
        Me.cdlg1.Min = CType(0S, Short)
        Me.cdlg1.Name = "cdlg1"
        Me.cdlg1.Name6 = "cdlg1"
        Me.cdlg1.OpenFileDialog = Nothing
        Me.cdlg1.ParentForm = Me
        Me.cdlg1.PrintDialog = Nothing
        Me.cdlg1.SaveFileDialog = Nothing
        '
        'cmdTest
        '
        Me.cmdTest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTest.Location = New System.Drawing.Point(406, 584)
        Me.cmdTest.Name = "cmdTest"
        Me.cmdTest.Size = New System.Drawing.Size(87, 31)
        Me.cmdTest.TabIndex = 46
        Me.cmdTest.Text = "Test Connection"
        Me.cmdTest.UseVisualStyleBackColor = False
        '
        'cmdGetRecent
        '
        Me.cmdGetRecent.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGetRecent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGetRecent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGetRecent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGetRecent.Location = New System.Drawing.Point(14, 584)
        Me.cmdGetRecent.Name = "cmdGetRecent"
        Me.cmdGetRecent.Size = New System.Drawing.Size(87, 31)
        Me.cmdGetRecent.TabIndex = 1
        Me.cmdGetRecent.Text = "Show Last Saved Settings"
        Me.cmdGetRecent.UseVisualStyleBackColor = False
        Me.cmdGetRecent.Visible = False
        '
        'cmdGetModule
        '
        Me.cmdGetModule.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGetModule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdGetModule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdGetModule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGetModule.Location = New System.Drawing.Point(124, 584)
        Me.cmdGetModule.Name = "cmdGetModule"
        Me.cmdGetModule.Size = New System.Drawing.Size(87, 31)
        Me.cmdGetModule.TabIndex = 2
        Me.cmdGetModule.Text = "Show Current Module Settings"
        Me.cmdGetModule.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(678, 584)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(87, 31)
        Me.cmdCancel.TabIndex = 47
        Me.cmdCancel.Text = "Exit"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(298, 584)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(87, 31)
        Me.cmdSave.TabIndex = 45
        Me.cmdSave.Text = "Save Settings to Module"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'fraSecurity
        '
        Me.fraSecurity.BackColor = System.Drawing.SystemColors.Control
        Me.fraSecurity.Controls.Add(Me.fraWEP)
        Me.fraSecurity.Controls.Add(Me.chkSkipRootCA)
        Me.fraSecurity.Controls.Add(Me.GroupBox2)
        Me.fraSecurity.Controls.Add(Me.optSecuritytype_010)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_009)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_006)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_005)
        Me.fraSecurity.Controls.Add(Me.txtSSID)
        Me.fraSecurity.Controls.Add(Me.cmdSSID)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_004)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_003)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_002)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_001)
        Me.fraSecurity.Controls.Add(Me.optSecurityType_000)
        Me.fraSecurity.Controls.Add(Me.lblSSID)
        Me.fraSecurity.Controls.Add(Me.lblSSID2)
        Me.fraSecurity.Controls.Add(Me.Label2)
        Me.fraSecurity.Controls.Add(Me.fraEnterprise)
        Me.fraSecurity.Controls.Add(Me.fraWPA)
        Me.fraSecurity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSecurity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSecurity.Location = New System.Drawing.Point(10, 202)
        Me.fraSecurity.Name = "fraSecurity"
        Me.fraSecurity.Size = New System.Drawing.Size(767, 371)
        Me.fraSecurity.TabIndex = 48
        Me.fraSecurity.TabStop = False
        Me.fraSecurity.Text = "Wireless Access Point Parameters"
        '
        'fraWEP
        '
        Me.fraWEP.BackColor = System.Drawing.SystemColors.Control
        Me.fraWEP.Controls.Add(Me.txtWEPKey_000)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_012)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_011)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_010)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_009)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_008)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_007)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_006)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_005)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_004)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_003)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_002)
        Me.fraWEP.Controls.Add(Me.txtWEPKey_001)
        Me.fraWEP.Controls.Add(Me.lblWarnKeys)
        Me.fraWEP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWEP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWEP.Location = New System.Drawing.Point(155, 137)
        Me.fraWEP.Name = "fraWEP"
        Me.fraWEP.Size = New System.Drawing.Size(265, 173)
        Me.fraWEP.TabIndex = 49
        Me.fraWEP.TabStop = False
        Me.fraWEP.Text = "WEP 128-key Settings"
        Me.fraWEP.Visible = False
        '
        'txtWEPKey_000
        '
        Me.txtWEPKey_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_000.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_000.Location = New System.Drawing.Point(32, 30)
        Me.txtWEPKey_000.MaxLength = 2
        Me.txtWEPKey_000.Name = "txtWEPKey_000"
        Me.txtWEPKey_000.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_000.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_000.TabIndex = 32
        '
        'txtWEPKey_012
        '
        Me.txtWEPKey_012.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_012.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_012.Location = New System.Drawing.Point(164, 92)
        Me.txtWEPKey_012.MaxLength = 2
        Me.txtWEPKey_012.Name = "txtWEPKey_012"
        Me.txtWEPKey_012.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_012.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_012.TabIndex = 44
        '
        'txtWEPKey_011
        '
        Me.txtWEPKey_011.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_011.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_011.Location = New System.Drawing.Point(120, 92)
        Me.txtWEPKey_011.MaxLength = 2
        Me.txtWEPKey_011.Name = "txtWEPKey_011"
        Me.txtWEPKey_011.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_011.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_011.TabIndex = 43
        '
        'txtWEPKey_010
        '
        Me.txtWEPKey_010.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_010.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_010.Location = New System.Drawing.Point(76, 92)
        Me.txtWEPKey_010.MaxLength = 2
        Me.txtWEPKey_010.Name = "txtWEPKey_010"
        Me.txtWEPKey_010.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_010.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_010.TabIndex = 42
        '
        'txtWEPKey_009
        '
        Me.txtWEPKey_009.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_009.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_009.Location = New System.Drawing.Point(32, 92)
        Me.txtWEPKey_009.MaxLength = 2
        Me.txtWEPKey_009.Name = "txtWEPKey_009"
        Me.txtWEPKey_009.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_009.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_009.TabIndex = 41
        '
        'txtWEPKey_008
        '
        Me.txtWEPKey_008.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_008.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_008.Location = New System.Drawing.Point(164, 61)
        Me.txtWEPKey_008.MaxLength = 2
        Me.txtWEPKey_008.Name = "txtWEPKey_008"
        Me.txtWEPKey_008.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_008.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_008.TabIndex = 40
        '
        'txtWEPKey_007
        '
        Me.txtWEPKey_007.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_007.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_007.Location = New System.Drawing.Point(120, 61)
        Me.txtWEPKey_007.MaxLength = 2
        Me.txtWEPKey_007.Name = "txtWEPKey_007"
        Me.txtWEPKey_007.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_007.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_007.TabIndex = 39
        '
        'txtWEPKey_006
        '
        Me.txtWEPKey_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_006.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_006.Location = New System.Drawing.Point(76, 61)
        Me.txtWEPKey_006.MaxLength = 2
        Me.txtWEPKey_006.Name = "txtWEPKey_006"
        Me.txtWEPKey_006.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_006.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_006.TabIndex = 38
        '
        'txtWEPKey_005
        '
        Me.txtWEPKey_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_005.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_005.Location = New System.Drawing.Point(32, 61)
        Me.txtWEPKey_005.MaxLength = 2
        Me.txtWEPKey_005.Name = "txtWEPKey_005"
        Me.txtWEPKey_005.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_005.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_005.TabIndex = 37
        '
        'txtWEPKey_004
        '
        Me.txtWEPKey_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_004.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_004.Location = New System.Drawing.Point(208, 30)
        Me.txtWEPKey_004.MaxLength = 2
        Me.txtWEPKey_004.Name = "txtWEPKey_004"
        Me.txtWEPKey_004.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_004.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_004.TabIndex = 36
        '
        'txtWEPKey_003
        '
        Me.txtWEPKey_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_003.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_003.Location = New System.Drawing.Point(164, 30)
        Me.txtWEPKey_003.MaxLength = 2
        Me.txtWEPKey_003.Name = "txtWEPKey_003"
        Me.txtWEPKey_003.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_003.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_003.TabIndex = 35
        '
        'txtWEPKey_002
        '
        Me.txtWEPKey_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_002.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_002.Location = New System.Drawing.Point(120, 30)
        Me.txtWEPKey_002.MaxLength = 2
        Me.txtWEPKey_002.Name = "txtWEPKey_002"
        Me.txtWEPKey_002.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_002.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_002.TabIndex = 34
        '
        'txtWEPKey_001
        '
        Me.txtWEPKey_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWEPKey_001.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtWEPKey_001.Location = New System.Drawing.Point(76, 30)
        Me.txtWEPKey_001.MaxLength = 2
        Me.txtWEPKey_001.Name = "txtWEPKey_001"
        Me.txtWEPKey_001.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWEPKey_001.Size = New System.Drawing.Size(25, 20)
        Me.txtWEPKey_001.TabIndex = 33
        '
        'lblWarnKeys
        '
        Me.lblWarnKeys.BackColor = System.Drawing.SystemColors.Control
        Me.lblWarnKeys.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWarnKeys.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarnKeys.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWarnKeys.Location = New System.Drawing.Point(14, 124)
        Me.lblWarnKeys.Name = "lblWarnKeys"
        Me.lblWarnKeys.Size = New System.Drawing.Size(239, 41)
        Me.lblWarnKeys.TabIndex = 70
        Me.lblWarnKeys.Text = "The module will not report its security keys; if values appear in the keys fields " &
    "they have been retrieved from the most recently saved settings."
        '
        'chkSkipRootCA
        '
        Me.chkSkipRootCA.AutoSize = True
        Me.chkSkipRootCA.Location = New System.Drawing.Point(36, 341)
        Me.chkSkipRootCA.Name = "chkSkipRootCA"
        Me.chkSkipRootCA.Size = New System.Drawing.Size(139, 17)
        Me.chkSkipRootCA.TabIndex = 97
        Me.chkSkipRootCA.Text = "Skip Root CA Validation"
        Me.chkSkipRootCA.UseVisualStyleBackColor = True
        Me.chkSkipRootCA.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optBand_02)
        Me.GroupBox2.Controls.Add(Me.optBand_01)
        Me.GroupBox2.Controls.Add(Me.optBand_00)
        Me.GroupBox2.Location = New System.Drawing.Point(647, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(110, 70)
        Me.GroupBox2.TabIndex = 96
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Frequency Band"
        '
        'optBand_02
        '
        Me.optBand_02.AutoSize = True
        Me.optBand_02.Location = New System.Drawing.Point(22, 46)
        Me.optBand_02.Name = "optBand_02"
        Me.optBand_02.Size = New System.Drawing.Size(75, 17)
        Me.optBand_02.TabIndex = 2
        Me.optBand_02.TabStop = True
        Me.optBand_02.Text = "Dual Band"
        Me.optBand_02.UseVisualStyleBackColor = True
        '
        'optBand_01
        '
        Me.optBand_01.AutoSize = True
        Me.optBand_01.Location = New System.Drawing.Point(22, 30)
        Me.optBand_01.Name = "optBand_01"
        Me.optBand_01.Size = New System.Drawing.Size(64, 17)
        Me.optBand_01.TabIndex = 1
        Me.optBand_01.TabStop = True
        Me.optBand_01.Text = "5.0 GHz"
        Me.optBand_01.UseVisualStyleBackColor = True
        '
        'optBand_00
        '
        Me.optBand_00.AutoSize = True
        Me.optBand_00.Location = New System.Drawing.Point(22, 15)
        Me.optBand_00.Name = "optBand_00"
        Me.optBand_00.Size = New System.Drawing.Size(64, 17)
        Me.optBand_00.TabIndex = 0
        Me.optBand_00.TabStop = True
        Me.optBand_00.Text = "2.4 GHz"
        Me.optBand_00.UseVisualStyleBackColor = True
        '
        'optSecuritytype_010
        '
        Me.optSecuritytype_010.BackColor = System.Drawing.SystemColors.Control
        Me.optSecuritytype_010.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecuritytype_010.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecuritytype_010.Location = New System.Drawing.Point(22, 304)
        Me.optSecuritytype_010.Name = "optSecuritytype_010"
        Me.optSecuritytype_010.Size = New System.Drawing.Size(231, 30)
        Me.optSecuritytype_010.TabIndex = 95
        Me.optSecuritytype_010.TabStop = True
        Me.optSecuritytype_010.Text = "WPA2-AES Enterprise* (skip Root CA verification)"
        Me.optSecuritytype_010.UseVisualStyleBackColor = False
        '
        'optSecurityType_009
        '
        Me.optSecurityType_009.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_009.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_009.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_009.Location = New System.Drawing.Point(22, 259)
        Me.optSecurityType_009.Name = "optSecurityType_009"
        Me.optSecurityType_009.Size = New System.Drawing.Size(231, 30)
        Me.optSecurityType_009.TabIndex = 94
        Me.optSecurityType_009.TabStop = True
        Me.optSecurityType_009.Text = "WPA-TKIP Enterprise* (skip Root CA verification)"
        Me.optSecurityType_009.UseVisualStyleBackColor = False
        '
        'optSecurityType_006
        '
        Me.optSecurityType_006.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_006.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_006.Location = New System.Drawing.Point(22, 230)
        Me.optSecurityType_006.Name = "optSecurityType_006"
        Me.optSecurityType_006.Size = New System.Drawing.Size(231, 17)
        Me.optSecurityType_006.TabIndex = 81
        Me.optSecurityType_006.TabStop = True
        Me.optSecurityType_006.Text = "WPA2-AES Enterprise*"
        Me.optSecurityType_006.UseVisualStyleBackColor = False
        '
        'optSecurityType_005
        '
        Me.optSecurityType_005.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_005.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_005.Location = New System.Drawing.Point(22, 201)
        Me.optSecurityType_005.Name = "optSecurityType_005"
        Me.optSecurityType_005.Size = New System.Drawing.Size(231, 17)
        Me.optSecurityType_005.TabIndex = 80
        Me.optSecurityType_005.TabStop = True
        Me.optSecurityType_005.Text = "WPA-TKIP Enterprise*"
        Me.optSecurityType_005.UseVisualStyleBackColor = False
        '
        'txtSSID
        '
        Me.txtSSID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSSID.Location = New System.Drawing.Point(310, 34)
        Me.txtSSID.MaxLength = 32
        Me.txtSSID.Name = "txtSSID"
        Me.txtSSID.Size = New System.Drawing.Size(203, 20)
        Me.txtSSID.TabIndex = 29
        '
        'cmdSSID
        '
        Me.cmdSSID.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSSID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSSID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSSID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSSID.Location = New System.Drawing.Point(526, 34)
        Me.cmdSSID.Name = "cmdSSID"
        Me.cmdSSID.Size = New System.Drawing.Size(109, 21)
        Me.cmdSSID.TabIndex = 30
        Me.cmdSSID.Text = "Available SSIDs"
        Me.cmdSSID.UseVisualStyleBackColor = False
        '
        'optSecurityType_004
        '
        Me.optSecurityType_004.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_004.Location = New System.Drawing.Point(22, 172)
        Me.optSecurityType_004.Name = "optSecurityType_004"
        Me.optSecurityType_004.Size = New System.Drawing.Size(141, 17)
        Me.optSecurityType_004.TabIndex = 28
        Me.optSecurityType_004.TabStop = True
        Me.optSecurityType_004.Text = "WPA2-PSK (AES)"
        Me.optSecurityType_004.UseVisualStyleBackColor = False
        '
        'optSecurityType_003
        '
        Me.optSecurityType_003.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_003.Location = New System.Drawing.Point(22, 143)
        Me.optSecurityType_003.Name = "optSecurityType_003"
        Me.optSecurityType_003.Size = New System.Drawing.Size(141, 17)
        Me.optSecurityType_003.TabIndex = 27
        Me.optSecurityType_003.TabStop = True
        Me.optSecurityType_003.Text = "WPA-PSK (TKIP)"
        Me.optSecurityType_003.UseVisualStyleBackColor = False
        '
        'optSecurityType_002
        '
        Me.optSecurityType_002.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_002.Location = New System.Drawing.Point(22, 114)
        Me.optSecurityType_002.Name = "optSecurityType_002"
        Me.optSecurityType_002.Size = New System.Drawing.Size(141, 17)
        Me.optSecurityType_002.TabIndex = 26
        Me.optSecurityType_002.TabStop = True
        Me.optSecurityType_002.Text = "WEP 128-key"
        Me.optSecurityType_002.UseVisualStyleBackColor = False
        '
        'optSecurityType_001
        '
        Me.optSecurityType_001.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_001.Location = New System.Drawing.Point(22, 85)
        Me.optSecurityType_001.Name = "optSecurityType_001"
        Me.optSecurityType_001.Size = New System.Drawing.Size(141, 17)
        Me.optSecurityType_001.TabIndex = 25
        Me.optSecurityType_001.TabStop = True
        Me.optSecurityType_001.Text = "WEP 64-key"
        Me.optSecurityType_001.UseVisualStyleBackColor = False
        '
        'optSecurityType_000
        '
        Me.optSecurityType_000.BackColor = System.Drawing.SystemColors.Control
        Me.optSecurityType_000.Checked = True
        Me.optSecurityType_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSecurityType_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSecurityType_000.Location = New System.Drawing.Point(22, 56)
        Me.optSecurityType_000.Name = "optSecurityType_000"
        Me.optSecurityType_000.Size = New System.Drawing.Size(141, 15)
        Me.optSecurityType_000.TabIndex = 24
        Me.optSecurityType_000.TabStop = True
        Me.optSecurityType_000.Text = RpNone
        Me.optSecurityType_000.UseVisualStyleBackColor = False
        '
        'lblSSID
        '
        Me.lblSSID.BackColor = System.Drawing.SystemColors.Control
        Me.lblSSID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSSID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSSID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSSID.Location = New System.Drawing.Point(270, 36)
        Me.lblSSID.Name = "lblSSID"
        Me.lblSSID.Size = New System.Drawing.Size(30, 15)
        Me.lblSSID.TabIndex = 74
        Me.lblSSID.Text = "SSID:"
        Me.lblSSID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSSID2
        '
        Me.lblSSID2.BackColor = System.Drawing.SystemColors.Control
        Me.lblSSID2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSSID2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSSID2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSSID2.Location = New System.Drawing.Point(352, 16)
        Me.lblSSID2.Name = "lblSSID2"
        Me.lblSSID2.Size = New System.Drawing.Size(115, 15)
        Me.lblSSID2.TabIndex = 73
        Me.lblSSID2.Text = "(SSID is case sensitive)"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(14, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "Security Type:"
        '
        'fraEnterprise
        '
        Me.fraEnterprise.BackColor = System.Drawing.SystemColors.Control
        Me.fraEnterprise.Controls.Add(Me.pnlShowLastCerts)
        Me.fraEnterprise.Controls.Add(Me.chkAllinOne)
        Me.fraEnterprise.Controls.Add(Me.fraEAPType)
        Me.fraEnterprise.Controls.Add(Me.Label5)
        Me.fraEnterprise.Controls.Add(Me.cmdClearCCA)
        Me.fraEnterprise.Controls.Add(Me.cmdBrowseClientCA)
        Me.fraEnterprise.Controls.Add(Me.txtClientCA)
        Me.fraEnterprise.Controls.Add(Me.txtRadiusUPW)
        Me.fraEnterprise.Controls.Add(Me.txtRadiusUname)
        Me.fraEnterprise.Controls.Add(Me.lblClientCA)
        Me.fraEnterprise.Controls.Add(Me.lblEntPW)
        Me.fraEnterprise.Controls.Add(Me.lblEntUname)
        Me.fraEnterprise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraEnterprise.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraEnterprise.Location = New System.Drawing.Point(266, 76)
        Me.fraEnterprise.Name = "fraEnterprise"
        Me.fraEnterprise.Size = New System.Drawing.Size(485, 283)
        Me.fraEnterprise.TabIndex = 82
        Me.fraEnterprise.TabStop = False
        Me.fraEnterprise.Text = "Enterprise Security"
        Me.fraEnterprise.Visible = False
        '
        'pnlShowLastCerts
        '
        Me.pnlShowLastCerts.Controls.Add(Me.cmdClearClientCA2)
        Me.pnlShowLastCerts.Controls.Add(Me.cmdBrowseClientCA2)
        Me.pnlShowLastCerts.Controls.Add(Me.txtClientCA2)
        Me.pnlShowLastCerts.Controls.Add(Me.lblClientCA2)
        Me.pnlShowLastCerts.Controls.Add(Me.txtRadiusCA)
        Me.pnlShowLastCerts.Controls.Add(Me.cmdBrowseRadCA)
        Me.pnlShowLastCerts.Controls.Add(Me.cmdClearRCA)
        Me.pnlShowLastCerts.Controls.Add(Me.cmdClearCPK)
        Me.pnlShowLastCerts.Controls.Add(Me.cmdBrowseClientPrivKey)
        Me.pnlShowLastCerts.Controls.Add(Me.txtClientPrivKey)
        Me.pnlShowLastCerts.Controls.Add(Me.lblRadiusCA)
        Me.pnlShowLastCerts.Controls.Add(Me.lblPrivKey)
        Me.pnlShowLastCerts.Location = New System.Drawing.Point(7, 154)
        Me.pnlShowLastCerts.Name = "pnlShowLastCerts"
        Me.pnlShowLastCerts.Size = New System.Drawing.Size(469, 96)
        Me.pnlShowLastCerts.TabIndex = 129
        '
        'cmdClearClientCA2
        '
        Me.cmdClearClientCA2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearClientCA2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClearClientCA2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearClientCA2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearClientCA2.Location = New System.Drawing.Point(407, 7)
        Me.cmdClearClientCA2.Name = "cmdClearClientCA2"
        Me.cmdClearClientCA2.Size = New System.Drawing.Size(57, 23)
        Me.cmdClearClientCA2.TabIndex = 127
        Me.cmdClearClientCA2.Text = "Remove"
        Me.cmdClearClientCA2.UseVisualStyleBackColor = False
        Me.cmdClearClientCA2.Visible = False
        '
        'cmdBrowseClientCA2
        '
        Me.cmdBrowseClientCA2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseClientCA2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseClientCA2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseClientCA2.Location = New System.Drawing.Point(351, 7)
        Me.cmdBrowseClientCA2.Name = "cmdBrowseClientCA2"
        Me.cmdBrowseClientCA2.Size = New System.Drawing.Size(52, 23)
        Me.cmdBrowseClientCA2.TabIndex = 124
        Me.cmdBrowseClientCA2.Text = "Browse"
        Me.cmdBrowseClientCA2.UseVisualStyleBackColor = False
        Me.cmdBrowseClientCA2.Visible = False
        '
        'txtClientCA2
        '
        Me.txtClientCA2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClientCA2.Location = New System.Drawing.Point(13, 6)
        Me.txtClientCA2.Name = "txtClientCA2"
        Me.txtClientCA2.ReadOnly = True
        Me.txtClientCA2.Size = New System.Drawing.Size(181, 20)
        Me.txtClientCA2.TabIndex = 125
        Me.txtClientCA2.Text = "(Supported via All-In-One certs only)"
        Me.txtClientCA2.Visible = False
        '
        'lblClientCA2
        '
        Me.lblClientCA2.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientCA2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblClientCA2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientCA2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClientCA2.Location = New System.Drawing.Point(201, 12)
        Me.lblClientCA2.Name = "lblClientCA2"
        Me.lblClientCA2.Size = New System.Drawing.Size(135, 19)
        Me.lblClientCA2.TabIndex = 126
        Me.lblClientCA2.Text = "Client cert 2 (PEM format)"
        Me.lblClientCA2.Visible = False
        '
        'txtRadiusCA
        '
        Me.txtRadiusCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRadiusCA.Location = New System.Drawing.Point(13, 69)
        Me.txtRadiusCA.Name = "txtRadiusCA"
        Me.txtRadiusCA.ReadOnly = True
        Me.txtRadiusCA.Size = New System.Drawing.Size(181, 20)
        Me.txtRadiusCA.TabIndex = 120
        '
        'cmdBrowseRadCA
        '
        Me.cmdBrowseRadCA.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseRadCA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowseRadCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseRadCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseRadCA.Location = New System.Drawing.Point(351, 71)
        Me.cmdBrowseRadCA.Name = "cmdBrowseRadCA"
        Me.cmdBrowseRadCA.Size = New System.Drawing.Size(52, 23)
        Me.cmdBrowseRadCA.TabIndex = 119
        Me.cmdBrowseRadCA.Text = "Browse"
        Me.cmdBrowseRadCA.UseVisualStyleBackColor = False
        '
        'cmdClearRCA
        '
        Me.cmdClearRCA.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearRCA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClearRCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearRCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearRCA.Location = New System.Drawing.Point(407, 71)
        Me.cmdClearRCA.Name = "cmdClearRCA"
        Me.cmdClearRCA.Size = New System.Drawing.Size(57, 23)
        Me.cmdClearRCA.TabIndex = 118
        Me.cmdClearRCA.Text = "Remove"
        Me.cmdClearRCA.UseVisualStyleBackColor = False
        '
        'cmdClearCPK
        '
        Me.cmdClearCPK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearCPK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClearCPK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearCPK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearCPK.Location = New System.Drawing.Point(407, 40)
        Me.cmdClearCPK.Name = "cmdClearCPK"
        Me.cmdClearCPK.Size = New System.Drawing.Size(57, 23)
        Me.cmdClearCPK.TabIndex = 117
        Me.cmdClearCPK.Text = "Remove"
        Me.cmdClearCPK.UseVisualStyleBackColor = False
        '
        'cmdBrowseClientPrivKey
        '
        Me.cmdBrowseClientPrivKey.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseClientPrivKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseClientPrivKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseClientPrivKey.Location = New System.Drawing.Point(351, 40)
        Me.cmdBrowseClientPrivKey.Name = "cmdBrowseClientPrivKey"
        Me.cmdBrowseClientPrivKey.Size = New System.Drawing.Size(52, 23)
        Me.cmdBrowseClientPrivKey.TabIndex = 111
        Me.cmdBrowseClientPrivKey.Text = "Browse"
        Me.cmdBrowseClientPrivKey.UseVisualStyleBackColor = False
        '
        'txtClientPrivKey
        '
        Me.txtClientPrivKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClientPrivKey.Location = New System.Drawing.Point(13, 37)
        Me.txtClientPrivKey.Name = "txtClientPrivKey"
        Me.txtClientPrivKey.ReadOnly = True
        Me.txtClientPrivKey.Size = New System.Drawing.Size(181, 20)
        Me.txtClientPrivKey.TabIndex = 114
        '
        'lblRadiusCA
        '
        Me.lblRadiusCA.BackColor = System.Drawing.SystemColors.Control
        Me.lblRadiusCA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRadiusCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRadiusCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRadiusCA.Location = New System.Drawing.Point(201, 75)
        Me.lblRadiusCA.Name = "lblRadiusCA"
        Me.lblRadiusCA.Size = New System.Drawing.Size(147, 19)
        Me.lblRadiusCA.TabIndex = 121
        Me.lblRadiusCA.Text = "Root CA (PEM format)"
        '
        'lblPrivKey
        '
        Me.lblPrivKey.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrivKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrivKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrivKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrivKey.Location = New System.Drawing.Point(201, 43)
        Me.lblPrivKey.Name = "lblPrivKey"
        Me.lblPrivKey.Size = New System.Drawing.Size(141, 19)
        Me.lblPrivKey.TabIndex = 115
        Me.lblPrivKey.Text = "Private Key (PEM format)"
        '
        'chkAllinOne
        '
        Me.chkAllinOne.AutoSize = True
        Me.chkAllinOne.Location = New System.Drawing.Point(298, 90)
        Me.chkAllinOne.Name = "chkAllinOne"
        Me.chkAllinOne.Size = New System.Drawing.Size(162, 17)
        Me.chkAllinOne.TabIndex = 128
        Me.chkAllinOne.Text = "Use All-in-One Certificate File"
        Me.ToolTip1.SetToolTip(Me.chkAllinOne, "contains 4 certificates in a given fixed order of " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "private key, client certificate 1,client certificate 2,CA c" &
        "ertificate")
        Me.chkAllinOne.UseVisualStyleBackColor = True
        '
        'fraEAPType
        '
        Me.fraEAPType.Controls.Add(Me.optEAPType_03)
        Me.fraEAPType.Controls.Add(Me.optEAPType_02)
        Me.fraEAPType.Controls.Add(Me.optEAPType_01)
        Me.fraEAPType.Controls.Add(Me.optEAPType_00)
        Me.fraEAPType.Location = New System.Drawing.Point(12, 16)
        Me.fraEAPType.Name = "fraEAPType"
        Me.fraEAPType.Size = New System.Drawing.Size(467, 39)
        Me.fraEAPType.TabIndex = 123
        Me.fraEAPType.TabStop = False
        Me.fraEAPType.Text = "EAP Type*"
        '
        'optEAPType_03
        '
        Me.optEAPType_03.AutoSize = True
        Me.optEAPType_03.Location = New System.Drawing.Point(346, 12)
        Me.optEAPType_03.Name = "optEAPType_03"
        Me.optEAPType_03.Size = New System.Drawing.Size(76, 17)
        Me.optEAPType_03.TabIndex = 4
        Me.optEAPType_03.Text = "EAP-FAST"
        Me.optEAPType_03.UseVisualStyleBackColor = True
        '
        'optEAPType_02
        '
        Me.optEAPType_02.AutoSize = True
        Me.optEAPType_02.Location = New System.Drawing.Point(255, 12)
        Me.optEAPType_02.Name = "optEAPType_02"
        Me.optEAPType_02.Size = New System.Drawing.Size(77, 17)
        Me.optEAPType_02.TabIndex = 3
        Me.optEAPType_02.Text = "EAP-PEAP"
        Me.optEAPType_02.UseVisualStyleBackColor = True
        '
        'optEAPType_01
        '
        Me.optEAPType_01.AutoSize = True
        Me.optEAPType_01.Location = New System.Drawing.Point(154, 12)
        Me.optEAPType_01.Name = "optEAPType_01"
        Me.optEAPType_01.Size = New System.Drawing.Size(76, 17)
        Me.optEAPType_01.TabIndex = 2
        Me.optEAPType_01.Text = "EAP-TTLS"
        Me.optEAPType_01.UseVisualStyleBackColor = True
        '
        'optEAPType_00
        '
        Me.optEAPType_00.AutoSize = True
        Me.optEAPType_00.Checked = True
        Me.optEAPType_00.Location = New System.Drawing.Point(63, 12)
        Me.optEAPType_00.Name = "optEAPType_00"
        Me.optEAPType_00.Size = New System.Drawing.Size(69, 17)
        Me.optEAPType_00.TabIndex = 1
        Me.optEAPType_00.TabStop = True
        Me.optEAPType_00.Text = "EAP-TLS"
        Me.optEAPType_00.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(72, 258)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(248, 13)
        Me.Label5.TabIndex = 122
        Me.Label5.Text = "* Only MSCHAPV2 supported as EAP inner method"
        '
        'cmdClearCCA
        '
        Me.cmdClearCCA.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearCCA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClearCCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearCCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearCCA.Location = New System.Drawing.Point(414, 128)
        Me.cmdClearCCA.Name = "cmdClearCCA"
        Me.cmdClearCCA.Size = New System.Drawing.Size(57, 23)
        Me.cmdClearCCA.TabIndex = 116
        Me.cmdClearCCA.Text = "Remove"
        Me.cmdClearCCA.UseVisualStyleBackColor = False
        '
        'cmdBrowseClientCA
        '
        Me.cmdBrowseClientCA.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowseClientCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseClientCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowseClientCA.Location = New System.Drawing.Point(358, 128)
        Me.cmdBrowseClientCA.Name = "cmdBrowseClientCA"
        Me.cmdBrowseClientCA.Size = New System.Drawing.Size(52, 23)
        Me.cmdBrowseClientCA.TabIndex = 110
        Me.cmdBrowseClientCA.Text = "Browse"
        Me.cmdBrowseClientCA.UseVisualStyleBackColor = False
        '
        'txtClientCA
        '
        Me.txtClientCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClientCA.Location = New System.Drawing.Point(20, 127)
        Me.txtClientCA.Name = "txtClientCA"
        Me.txtClientCA.ReadOnly = True
        Me.txtClientCA.Size = New System.Drawing.Size(181, 20)
        Me.txtClientCA.TabIndex = 112
        '
        'txtRadiusUPW
        '
        Me.txtRadiusUPW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRadiusUPW.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRadiusUPW.Location = New System.Drawing.Point(20, 96)
        Me.txtRadiusUPW.MaxLength = 128
        Me.txtRadiusUPW.Name = "txtRadiusUPW"
        Me.txtRadiusUPW.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtRadiusUPW.Size = New System.Drawing.Size(181, 20)
        Me.txtRadiusUPW.TabIndex = 109
        '
        'txtRadiusUname
        '
        Me.txtRadiusUname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRadiusUname.Location = New System.Drawing.Point(20, 66)
        Me.txtRadiusUname.MaxLength = 128
        Me.txtRadiusUname.Name = "txtRadiusUname"
        Me.txtRadiusUname.Size = New System.Drawing.Size(181, 20)
        Me.txtRadiusUname.TabIndex = 108
        '
        'lblClientCA
        '
        Me.lblClientCA.BackColor = System.Drawing.SystemColors.Control
        Me.lblClientCA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblClientCA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientCA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClientCA.Location = New System.Drawing.Point(208, 133)
        Me.lblClientCA.Name = "lblClientCA"
        Me.lblClientCA.Size = New System.Drawing.Size(135, 19)
        Me.lblClientCA.TabIndex = 113
        Me.lblClientCA.Text = "Client cert (PEM format)"
        '
        'lblEntPW
        '
        Me.lblEntPW.BackColor = System.Drawing.SystemColors.Control
        Me.lblEntPW.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEntPW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEntPW.Location = New System.Drawing.Point(208, 102)
        Me.lblEntPW.Name = "lblEntPW"
        Me.lblEntPW.Size = New System.Drawing.Size(140, 19)
        Me.lblEntPW.TabIndex = 107
        Me.lblEntPW.Text = "Password"
        '
        'lblEntUname
        '
        Me.lblEntUname.BackColor = System.Drawing.SystemColors.Control
        Me.lblEntUname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEntUname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEntUname.Location = New System.Drawing.Point(208, 72)
        Me.lblEntUname.Name = "lblEntUname"
        Me.lblEntUname.Size = New System.Drawing.Size(140, 19)
        Me.lblEntUname.TabIndex = 106
        Me.lblEntUname.Text = "User Name"
        '
        'fraWPA
        '
        Me.fraWPA.BackColor = System.Drawing.SystemColors.Control
        Me.fraWPA.Controls.Add(Me.txtPSK)
        Me.fraWPA.Controls.Add(Me.lblWarnKey)
        Me.fraWPA.Controls.Add(Me.Label1)
        Me.fraWPA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWPA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWPA.Location = New System.Drawing.Point(203, 40)
        Me.fraWPA.Name = "fraWPA"
        Me.fraWPA.Size = New System.Drawing.Size(459, 155)
        Me.fraWPA.TabIndex = 50
        Me.fraWPA.TabStop = False
        Me.fraWPA.Text = "WPA PSK (TKIP) Settings"
        Me.fraWPA.Visible = False
        '
        'txtPSK
        '
        Me.txtPSK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPSK.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPSK.Location = New System.Drawing.Point(28, 58)
        Me.txtPSK.MaxLength = 64
        Me.txtPSK.Name = "txtPSK"
        Me.txtPSK.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPSK.Size = New System.Drawing.Size(399, 20)
        Me.txtPSK.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.txtPSK, "PSK - a string of 64 hexadecimal digits or a passphrase of 8 to 63 printable ASC" &
        "II characters.")
        '
        'lblWarnKey
        '
        Me.lblWarnKey.BackColor = System.Drawing.SystemColors.Control
        Me.lblWarnKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarnKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWarnKey.Location = New System.Drawing.Point(34, 104)
        Me.lblWarnKey.Name = "lblWarnKey"
        Me.lblWarnKey.Size = New System.Drawing.Size(335, 27)
        Me.lblWarnKey.TabIndex = 71
        Me.lblWarnKey.Text = "The module will not report its security key; if a value appears in the PSK field " &
    "it has been retrieved from the most recently saved settings."
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(28, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 15)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Pre-shared Key (PSK)"
        '
        'fraConnectParams
        '
        Me.fraConnectParams.BackColor = System.Drawing.SystemColors.Control
        Me.fraConnectParams.Controls.Add(Me.fraServerParams)
        Me.fraConnectParams.Controls.Add(Me.fraLockParams)
        Me.fraConnectParams.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraConnectParams.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraConnectParams.Location = New System.Drawing.Point(10, 36)
        Me.fraConnectParams.Name = "fraConnectParams"
        Me.fraConnectParams.Size = New System.Drawing.Size(767, 157)
        Me.fraConnectParams.TabIndex = 0
        Me.fraConnectParams.TabStop = False
        Me.fraConnectParams.Text = "Connection Parameters"
        '
        'fraServerParams
        '
        Me.fraServerParams.BackColor = System.Drawing.SystemColors.Control
        Me.fraServerParams.Controls.Add(Me.fraSubnet)
        Me.fraServerParams.Controls.Add(Me.chkSubnet)
        Me.fraServerParams.Controls.Add(Me.chkGateway)
        Me.fraServerParams.Controls.Add(Me.fraGateway)
        Me.fraServerParams.Controls.Add(Me.txtPort)
        Me.fraServerParams.Controls.Add(Me.txtSIP_004)
        Me.fraServerParams.Controls.Add(Me.txtSIP_003)
        Me.fraServerParams.Controls.Add(Me.txtSIP_002)
        Me.fraServerParams.Controls.Add(Me.txtSIP_001)
        Me.fraServerParams.Controls.Add(Me.Label4)
        Me.fraServerParams.Controls.Add(Me.LabelPeriod_005)
        Me.fraServerParams.Controls.Add(Me.LabelPeriod_004)
        Me.fraServerParams.Controls.Add(Me.LabelPeriod_003)
        Me.fraServerParams.Controls.Add(Me.Label3)
        Me.fraServerParams.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraServerParams.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraServerParams.Location = New System.Drawing.Point(216, 20)
        Me.fraServerParams.Name = "fraServerParams"
        Me.fraServerParams.Size = New System.Drawing.Size(535, 123)
        Me.fraServerParams.TabIndex = 52
        Me.fraServerParams.TabStop = False
        Me.fraServerParams.Text = "LAN / Server Parameters"
        '
        'fraSubnet
        '
        Me.fraSubnet.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_1_3D
        Me.fraSubnet.BackColor = System.Drawing.SystemColors.Control
        Me.fraSubnet.Controls.Add(Me.txtSubIP_004)
        Me.fraSubnet.Controls.Add(Me.txtSubIP_003)
        Me.fraSubnet.Controls.Add(Me.txtSubIP_002)
        Me.fraSubnet.Controls.Add(Me.txtSubIP_001)
        Me.fraSubnet.Controls.Add(Me.LabelPeriod_011)
        Me.fraSubnet.Controls.Add(Me.LabelPeriod_010)
        Me.fraSubnet.Controls.Add(Me.LabelPeriod_009)
        Me.fraSubnet.Controls.Add(Me.Label6_001)
        Me.fraSubnet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSubnet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSubnet.Location = New System.Drawing.Point(266, 86)
        Me.fraSubnet.Name = "fraSubnet"
        Me.fraSubnet.Size = New System.Drawing.Size(249, 27)
        Me.fraSubnet.TabIndex = 75
        Me.fraSubnet.Visible = False
        '
        'txtSubIP_004
        '
        Me.txtSubIP_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubIP_004.Location = New System.Drawing.Point(180, 2)
        Me.txtSubIP_004.MaxLength = 3
        Me.txtSubIP_004.Name = "txtSubIP_004"
        Me.txtSubIP_004.Size = New System.Drawing.Size(31, 20)
        Me.txtSubIP_004.TabIndex = 23
        '
        'txtSubIP_003
        '
        Me.txtSubIP_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubIP_003.Location = New System.Drawing.Point(145, 2)
        Me.txtSubIP_003.MaxLength = 3
        Me.txtSubIP_003.Name = "txtSubIP_003"
        Me.txtSubIP_003.Size = New System.Drawing.Size(31, 20)
        Me.txtSubIP_003.TabIndex = 22
        '
        'txtSubIP_002
        '
        Me.txtSubIP_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubIP_002.Location = New System.Drawing.Point(111, 2)
        Me.txtSubIP_002.MaxLength = 3
        Me.txtSubIP_002.Name = "txtSubIP_002"
        Me.txtSubIP_002.Size = New System.Drawing.Size(31, 20)
        Me.txtSubIP_002.TabIndex = 21
        '
        'txtSubIP_001
        '
        Me.txtSubIP_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubIP_001.Location = New System.Drawing.Point(76, 2)
        Me.txtSubIP_001.MaxLength = 3
        Me.txtSubIP_001.Name = "txtSubIP_001"
        Me.txtSubIP_001.Size = New System.Drawing.Size(31, 20)
        Me.txtSubIP_001.TabIndex = 20
        '
        'LabelPeriod_011
        '
        Me.LabelPeriod_011.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_011.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_011.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_011.Location = New System.Drawing.Point(176, 6)
        Me.LabelPeriod_011.Name = "LabelPeriod_011"
        Me.LabelPeriod_011.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_011.TabIndex = 79
        Me.LabelPeriod_011.Text = "."
        '
        'LabelPeriod_010
        '
        Me.LabelPeriod_010.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_010.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_010.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_010.Location = New System.Drawing.Point(142, 6)
        Me.LabelPeriod_010.Name = "LabelPeriod_010"
        Me.LabelPeriod_010.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_010.TabIndex = 78
        Me.LabelPeriod_010.Text = "."
        '
        'LabelPeriod_009
        '
        Me.LabelPeriod_009.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_009.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_009.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_009.Location = New System.Drawing.Point(108, 6)
        Me.LabelPeriod_009.Name = "LabelPeriod_009"
        Me.LabelPeriod_009.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_009.TabIndex = 77
        Me.LabelPeriod_009.Text = "."
        '
        'Label6_001
        '
        Me.Label6_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label6_001.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6_001.Location = New System.Drawing.Point(4, 4)
        Me.Label6_001.Name = "Label6_001"
        Me.Label6_001.Size = New System.Drawing.Size(70, 15)
        Me.Label6_001.TabIndex = 76
        Me.Label6_001.Text = "Subnet Mask:"
        Me.Label6_001.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkSubnet
        '
        Me.chkSubnet.BackColor = System.Drawing.SystemColors.Control
        Me.chkSubnet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubnet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubnet.Location = New System.Drawing.Point(300, 64)
        Me.chkSubnet.Name = "chkSubnet"
        Me.chkSubnet.Size = New System.Drawing.Size(205, 17)
        Me.chkSubnet.TabIndex = 19
        Me.chkSubnet.Text = "Set Subnet Mask"
        Me.chkSubnet.UseVisualStyleBackColor = False
        '
        'chkGateway
        '
        Me.chkGateway.BackColor = System.Drawing.SystemColors.Control
        Me.chkGateway.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGateway.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkGateway.Location = New System.Drawing.Point(52, 64)
        Me.chkGateway.Name = "chkGateway"
        Me.chkGateway.Size = New System.Drawing.Size(205, 17)
        Me.chkGateway.TabIndex = 14
        Me.chkGateway.Text = "Set Gateway Address"
        Me.chkGateway.UseVisualStyleBackColor = False
        '
        'fraGateway
        '
        Me.fraGateway.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_1_3D
        Me.fraGateway.BackColor = System.Drawing.SystemColors.Control
        Me.fraGateway.Controls.Add(Me.txtGIP_001)
        Me.fraGateway.Controls.Add(Me.txtGIP_002)
        Me.fraGateway.Controls.Add(Me.txtGIP_003)
        Me.fraGateway.Controls.Add(Me.txtGIP_004)
        Me.fraGateway.Controls.Add(Me.Label6_000)
        Me.fraGateway.Controls.Add(Me.LabelPeriod_008)
        Me.fraGateway.Controls.Add(Me.LabelPeriod_007)
        Me.fraGateway.Controls.Add(Me.LabelPeriod_006)
        Me.fraGateway.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraGateway.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraGateway.Location = New System.Drawing.Point(18, 86)
        Me.fraGateway.Name = "fraGateway"
        Me.fraGateway.Size = New System.Drawing.Size(249, 27)
        Me.fraGateway.TabIndex = 65
        Me.fraGateway.Visible = False
        '
        'txtGIP_001
        '
        Me.txtGIP_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGIP_001.Location = New System.Drawing.Point(76, 2)
        Me.txtGIP_001.MaxLength = 3
        Me.txtGIP_001.Name = "txtGIP_001"
        Me.txtGIP_001.Size = New System.Drawing.Size(31, 20)
        Me.txtGIP_001.TabIndex = 15
        '
        'txtGIP_002
        '
        Me.txtGIP_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGIP_002.Location = New System.Drawing.Point(111, 2)
        Me.txtGIP_002.MaxLength = 3
        Me.txtGIP_002.Name = "txtGIP_002"
        Me.txtGIP_002.Size = New System.Drawing.Size(31, 20)
        Me.txtGIP_002.TabIndex = 16
        '
        'txtGIP_003
        '
        Me.txtGIP_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGIP_003.Location = New System.Drawing.Point(145, 2)
        Me.txtGIP_003.MaxLength = 3
        Me.txtGIP_003.Name = "txtGIP_003"
        Me.txtGIP_003.Size = New System.Drawing.Size(31, 20)
        Me.txtGIP_003.TabIndex = 17
        '
        'txtGIP_004
        '
        Me.txtGIP_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGIP_004.Location = New System.Drawing.Point(180, 2)
        Me.txtGIP_004.MaxLength = 3
        Me.txtGIP_004.Name = "txtGIP_004"
        Me.txtGIP_004.Size = New System.Drawing.Size(31, 20)
        Me.txtGIP_004.TabIndex = 18
        '
        'Label6_000
        '
        Me.Label6_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label6_000.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6_000.Location = New System.Drawing.Point(6, 4)
        Me.Label6_000.Name = "Label6_000"
        Me.Label6_000.Size = New System.Drawing.Size(60, 15)
        Me.Label6_000.TabIndex = 69
        Me.Label6_000.Text = "Gateway IP:"
        Me.Label6_000.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelPeriod_008
        '
        Me.LabelPeriod_008.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_008.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_008.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_008.Location = New System.Drawing.Point(108, 6)
        Me.LabelPeriod_008.Name = "LabelPeriod_008"
        Me.LabelPeriod_008.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_008.TabIndex = 68
        Me.LabelPeriod_008.Text = "."
        '
        'LabelPeriod_007
        '
        Me.LabelPeriod_007.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_007.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_007.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_007.Location = New System.Drawing.Point(142, 6)
        Me.LabelPeriod_007.Name = "LabelPeriod_007"
        Me.LabelPeriod_007.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_007.TabIndex = 67
        Me.LabelPeriod_007.Text = "."
        '
        'LabelPeriod_006
        '
        Me.LabelPeriod_006.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_006.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_006.Location = New System.Drawing.Point(176, 6)
        Me.LabelPeriod_006.Name = "LabelPeriod_006"
        Me.LabelPeriod_006.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_006.TabIndex = 66
        Me.LabelPeriod_006.Text = "."
        '
        'txtPort
        '
        Me.txtPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPort.Location = New System.Drawing.Point(354, 20)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(39, 20)
        Me.txtPort.TabIndex = 13
        '
        'txtSIP_004
        '
        Me.txtSIP_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSIP_004.Location = New System.Drawing.Point(208, 20)
        Me.txtSIP_004.MaxLength = 3
        Me.txtSIP_004.Name = "txtSIP_004"
        Me.txtSIP_004.Size = New System.Drawing.Size(31, 20)
        Me.txtSIP_004.TabIndex = 12
        '
        'txtSIP_003
        '
        Me.txtSIP_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSIP_003.Location = New System.Drawing.Point(173, 20)
        Me.txtSIP_003.MaxLength = 3
        Me.txtSIP_003.Name = "txtSIP_003"
        Me.txtSIP_003.Size = New System.Drawing.Size(31, 20)
        Me.txtSIP_003.TabIndex = 11
        '
        'txtSIP_002
        '
        Me.txtSIP_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSIP_002.Location = New System.Drawing.Point(139, 20)
        Me.txtSIP_002.MaxLength = 3
        Me.txtSIP_002.Name = "txtSIP_002"
        Me.txtSIP_002.Size = New System.Drawing.Size(31, 20)
        Me.txtSIP_002.TabIndex = 10
        '
        'txtSIP_001
        '
        Me.txtSIP_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSIP_001.Location = New System.Drawing.Point(104, 20)
        Me.txtSIP_001.MaxLength = 3
        Me.txtSIP_001.Name = "txtSIP_001"
        Me.txtSIP_001.Size = New System.Drawing.Size(31, 20)
        Me.txtSIP_001.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(280, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 62
        Me.Label4.Text = "TCP/IP Port:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelPeriod_005
        '
        Me.LabelPeriod_005.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_005.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_005.Location = New System.Drawing.Point(204, 24)
        Me.LabelPeriod_005.Name = "LabelPeriod_005"
        Me.LabelPeriod_005.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_005.TabIndex = 61
        Me.LabelPeriod_005.Text = "."
        '
        'LabelPeriod_004
        '
        Me.LabelPeriod_004.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_004.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_004.Location = New System.Drawing.Point(170, 24)
        Me.LabelPeriod_004.Name = "LabelPeriod_004"
        Me.LabelPeriod_004.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_004.TabIndex = 60
        Me.LabelPeriod_004.Text = "."
        '
        'LabelPeriod_003
        '
        Me.LabelPeriod_003.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_003.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_003.Location = New System.Drawing.Point(136, 24)
        Me.LabelPeriod_003.Name = "LabelPeriod_003"
        Me.LabelPeriod_003.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_003.TabIndex = 59
        Me.LabelPeriod_003.Text = "."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(22, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "LockServer IP:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fraLockParams
        '
        Me.fraLockParams.BackColor = System.Drawing.SystemColors.Control
        Me.fraLockParams.Controls.Add(Me.fraLockIP)
        Me.fraLockParams.Controls.Add(Me.optLockIP_001)
        Me.fraLockParams.Controls.Add(Me.optLockIP_000)
        Me.fraLockParams.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLockParams.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLockParams.Location = New System.Drawing.Point(22, 20)
        Me.fraLockParams.Name = "fraLockParams"
        Me.fraLockParams.Size = New System.Drawing.Size(171, 123)
        Me.fraLockParams.TabIndex = 51
        Me.fraLockParams.TabStop = False
        Me.fraLockParams.Text = "Lock Parameters"
        '
        'fraLockIP
        '
        Me.fraLockIP.BackColor = System.Drawing.SystemColors.Control
        Me.fraLockIP.Controls.Add(Me.txtIP_001)
        Me.fraLockIP.Controls.Add(Me.txtIP_002)
        Me.fraLockIP.Controls.Add(Me.txtIP_003)
        Me.fraLockIP.Controls.Add(Me.txtIP_004)
        Me.fraLockIP.Controls.Add(Me.LabelPeriod_000)
        Me.fraLockIP.Controls.Add(Me.LabelPeriod_001)
        Me.fraLockIP.Controls.Add(Me.LabelPeriod_002)
        Me.fraLockIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLockIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLockIP.Location = New System.Drawing.Point(10, 66)
        Me.fraLockIP.Name = "fraLockIP"
        Me.fraLockIP.Size = New System.Drawing.Size(147, 49)
        Me.fraLockIP.TabIndex = 53
        Me.fraLockIP.TabStop = False
        Me.fraLockIP.Text = "Lock IP Address"
        Me.fraLockIP.Visible = False
        '
        'txtIP_001
        '
        Me.txtIP_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIP_001.Location = New System.Drawing.Point(6, 22)
        Me.txtIP_001.MaxLength = 3
        Me.txtIP_001.Name = "txtIP_001"
        Me.txtIP_001.Size = New System.Drawing.Size(31, 20)
        Me.txtIP_001.TabIndex = 5
        '
        'txtIP_002
        '
        Me.txtIP_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIP_002.Location = New System.Drawing.Point(41, 22)
        Me.txtIP_002.MaxLength = 3
        Me.txtIP_002.Name = "txtIP_002"
        Me.txtIP_002.Size = New System.Drawing.Size(31, 20)
        Me.txtIP_002.TabIndex = 6
        '
        'txtIP_003
        '
        Me.txtIP_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIP_003.Location = New System.Drawing.Point(75, 22)
        Me.txtIP_003.MaxLength = 3
        Me.txtIP_003.Name = "txtIP_003"
        Me.txtIP_003.Size = New System.Drawing.Size(31, 20)
        Me.txtIP_003.TabIndex = 7
        '
        'txtIP_004
        '
        Me.txtIP_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIP_004.Location = New System.Drawing.Point(110, 22)
        Me.txtIP_004.MaxLength = 3
        Me.txtIP_004.Name = "txtIP_004"
        Me.txtIP_004.Size = New System.Drawing.Size(31, 20)
        Me.txtIP_004.TabIndex = 8
        '
        'LabelPeriod_000
        '
        Me.LabelPeriod_000.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_000.Location = New System.Drawing.Point(38, 26)
        Me.LabelPeriod_000.Name = "LabelPeriod_000"
        Me.LabelPeriod_000.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_000.TabIndex = 56
        Me.LabelPeriod_000.Text = "."
        '
        'LabelPeriod_001
        '
        Me.LabelPeriod_001.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_001.Location = New System.Drawing.Point(72, 26)
        Me.LabelPeriod_001.Name = "LabelPeriod_001"
        Me.LabelPeriod_001.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_001.TabIndex = 55
        Me.LabelPeriod_001.Text = "."
        '
        'LabelPeriod_002
        '
        Me.LabelPeriod_002.BackColor = System.Drawing.SystemColors.Control
        Me.LabelPeriod_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPeriod_002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPeriod_002.Location = New System.Drawing.Point(106, 26)
        Me.LabelPeriod_002.Name = "LabelPeriod_002"
        Me.LabelPeriod_002.Size = New System.Drawing.Size(3, 11)
        Me.LabelPeriod_002.TabIndex = 54
        Me.LabelPeriod_002.Text = "."
        '
        'optLockIP_001
        '
        Me.optLockIP_001.BackColor = System.Drawing.SystemColors.Control
        Me.optLockIP_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLockIP_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLockIP_001.Location = New System.Drawing.Point(24, 42)
        Me.optLockIP_001.Name = "optLockIP_001"
        Me.optLockIP_001.Size = New System.Drawing.Size(115, 17)
        Me.optLockIP_001.TabIndex = 4
        Me.optLockIP_001.TabStop = True
        Me.optLockIP_001.Text = "Static IP"
        Me.optLockIP_001.UseVisualStyleBackColor = False
        '
        'optLockIP_000
        '
        Me.optLockIP_000.BackColor = System.Drawing.SystemColors.Control
        Me.optLockIP_000.Checked = True
        Me.optLockIP_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLockIP_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLockIP_000.Location = New System.Drawing.Point(24, 22)
        Me.optLockIP_000.Name = "optLockIP_000"
        Me.optLockIP_000.Size = New System.Drawing.Size(115, 17)
        Me.optLockIP_000.TabIndex = 3
        Me.optLockIP_000.TabStop = True
        Me.optLockIP_000.Text = "DHCP"
        Me.optLockIP_000.UseVisualStyleBackColor = False
        '
        'lblDisplayInfo
        '
        Me.lblDisplayInfo.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.VB6_0_Flat
        Me.lblDisplayInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblDisplayInfo.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.VB6_Fixed_Single
        Me.lblDisplayInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplayInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDisplayInfo.Location = New System.Drawing.Point(10, 6)
        Me.lblDisplayInfo.Name = "lblDisplayInfo"
        Me.lblDisplayInfo.Size = New System.Drawing.Size(413, 21)
        Me.lblDisplayInfo.TabIndex = 64
        Me.lblDisplayInfo.Text = "Displayed: Most Recently Saved Settings"
        Me.lblDisplayInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(450, 10)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(203, 15)
        Me.lblStatus.TabIndex = 63
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmNetwModuleConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.VB6_FixedSingle
        Me.ClientSize = New System.Drawing.Size(788, 699)
        Me.Controls.Add(Me.cmdCertHelp)
        Me.Controls.Add(Me.cmdFW)
        Me.Controls.Add(Me.cmdTest)
        Me.Controls.Add(Me.cmdGetRecent)
        Me.Controls.Add(Me.cmdGetModule)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.fraSecurity)
        Me.Controls.Add(Me.fraConnectParams)
        Me.Controls.Add(Me.lblDisplayInfo)
        Me.Controls.Add(Me.lblStatus)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 4)
        Me.Name = "frmNetwModuleConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Module Configuration"
        Me.fraSecurity.ResumeLayout(False)
        Me.fraSecurity.PerformLayout()
        Me.fraWEP.ResumeLayout(False)
        Me.fraWEP.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.fraEnterprise.ResumeLayout(False)
        Me.fraEnterprise.PerformLayout()
        Me.pnlShowLastCerts.ResumeLayout(False)
        Me.pnlShowLastCerts.PerformLayout()
        Me.fraEAPType.ResumeLayout(False)
        Me.fraEAPType.PerformLayout()
        Me.fraWPA.ResumeLayout(False)
        Me.fraWPA.PerformLayout()
        Me.fraConnectParams.ResumeLayout(False)
        Me.fraServerParams.ResumeLayout(False)
        Me.fraServerParams.PerformLayout()
        Me.fraSubnet.ResumeLayout(False)
        Me.fraSubnet.PerformLayout()
        Me.fraGateway.ResumeLayout(False)
        Me.fraGateway.PerformLayout()
        Me.fraLockParams.ResumeLayout(False)
        Me.fraLockIP.ResumeLayout(False)
        Me.fraLockIP.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
