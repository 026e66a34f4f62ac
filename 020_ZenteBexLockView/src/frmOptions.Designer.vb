<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
#Region "Windows Form Designer generated code "
	Shared Sub New()
		VisualBasic6_Support.EnsureVB6LibraryInitialization()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponents()
	End Sub
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
		Me.ObjectIsInitializing = True
		InitializeComponent()
		Me.ObjectIsInitializing = False
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents cmdApply As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
	Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents chkNotifyUnsynced As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkAutoRefresh As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdUniqueDual As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents chkUniqueDual As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraWizStartup As DorteTia.VB6Library.VB6Frame
    Public WithEvents optWizard As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optManual As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraModule As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdLsActivity As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdWirelessConfig As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEthernetConfig As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Frame5 As DorteTia.VB6Library.VB6Frame
    Public WithEvents optEuropean As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optAmerican As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraServerSettings As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtMaxConn As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdPortSet As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lbl1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPort As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Frame2 As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdPWcorrect As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdDeleteDSN As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdRefresh As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmbDSNs As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmdBrowse As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraAccessButtons As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmdAddNewDSN As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdExistDSN As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.cmdApply = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton
        Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.chkNotifyUnsynced = New DorteTia.VB6Library.VB6CheckBox
        Me.chkAutoRefresh = New DorteTia.VB6Library.VB6CheckBox
        Me.cmdUniqueDual = New DorteTia.VB6Library.VB6CommandButton
        Me.chkUniqueDual = New DorteTia.VB6Library.VB6CheckBox
        Me.fraWizStartup = New DorteTia.VB6Library.VB6Frame
        Me.optWizard = New DorteTia.VB6Library.VB6OptionButton
        Me.optManual = New DorteTia.VB6Library.VB6OptionButton
        Me.fraModule = New DorteTia.VB6Library.VB6Frame
        Me.cmdLsActivity = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdWirelessConfig = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdEthernetConfig = New DorteTia.VB6Library.VB6CommandButton
        Me.Frame5 = New DorteTia.VB6Library.VB6Frame
        Me.optEuropean = New DorteTia.VB6Library.VB6OptionButton
        Me.optAmerican = New DorteTia.VB6Library.VB6OptionButton
        Me.fraServerSettings = New DorteTia.VB6Library.VB6Frame
        Me.txtMaxConn = New DorteTia.VB6Library.VB6TextBox
        Me.cmdPortSet = New DorteTia.VB6Library.VB6CommandButton
        Me.lbl1 = New DorteTia.VB6Library.VB6Label
        Me.lblPort = New DorteTia.VB6Library.VB6Label
        Me.SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.Frame2 = New DorteTia.VB6Library.VB6Frame
        Me.cmdPWcorrect = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdDeleteDSN = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdRefresh = New DorteTia.VB6Library.VB6CommandButton
        Me.cmbDSNs = New DorteTia.VB6Library.VB6ComboBox
        Me.cmdBrowse = New DorteTia.VB6Library.VB6CommandButton
        Me.fraAccessButtons = New DorteTia.VB6Library.VB6Frame
        Me.cmdAddNewDSN = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdExistDSN = New DorteTia.VB6Library.VB6CommandButton
        Me.Label2 = New DorteTia.VB6Library.VB6Label
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP
        Me.VB6Frame1 = New DorteTia.VB6Library.VB6Frame
        Me.opt24Hr = New DorteTia.VB6Library.VB6OptionButton
        Me.optAMPM = New DorteTia.VB6Library.VB6OptionButton
        Me.VB6Frame2 = New DorteTia.VB6Library.VB6Frame
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        Me.fraWizStartup.SuspendLayout()
        Me.fraModule.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.fraServerSettings.SuspendLayout()
        Me.SSTab1_TabPage1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.fraAccessButtons.SuspendLayout()
        Me.VB6Frame1.SuspendLayout()
        Me.VB6Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApply.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(366, 502)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(73, 25)
        Me.cmdApply.TabIndex = 3
        Me.cmdApply.Text = "Apply"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(272, 502)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(179, 502)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage1)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(443, 492)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = 0
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 0
        Me.SSTab1.TabMaxWidth = 0!
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.VB6Frame2)
        Me.SSTab1_TabPage0.Controls.Add(Me.chkNotifyUnsynced)
        Me.SSTab1_TabPage0.Controls.Add(Me.chkAutoRefresh)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdUniqueDual)
        Me.SSTab1_TabPage0.Controls.Add(Me.chkUniqueDual)
        Me.SSTab1_TabPage0.Controls.Add(Me.fraWizStartup)
        Me.SSTab1_TabPage0.Controls.Add(Me.fraModule)
        Me.SSTab1_TabPage0.Controls.Add(Me.fraServerSettings)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblPort)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(435, 462)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "General"
        '
        'chkNotifyUnsynced
        '
        Me.chkNotifyUnsynced.BackColor = System.Drawing.SystemColors.Control
        Me.chkNotifyUnsynced.Checked = True
        Me.chkNotifyUnsynced.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNotifyUnsynced.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNotifyUnsynced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNotifyUnsynced.Location = New System.Drawing.Point(248, 51)
        Me.chkNotifyUnsynced.Name = "chkNotifyUnsynced"
        Me.chkNotifyUnsynced.Size = New System.Drawing.Size(177, 17)
        Me.chkNotifyUnsynced.TabIndex = 32
        Me.chkNotifyUnsynced.Text = "Notify of UnSync'd Locks"
        ToolTip1.SetToolTip(Me.chkNotifyUnsynced, "LockView continuously updates what is displayed in the Lock/User Editor and Read/" & _
                "Write windows.  NOTE: Turning this feature on may slow down the system.")
        Me.chkNotifyUnsynced.UseVisualStyleBackColor = False
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoRefresh.Checked = True
        Me.chkAutoRefresh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoRefresh.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoRefresh.Location = New System.Drawing.Point(248, 20)
        Me.chkAutoRefresh.Name = "chkAutoRefresh"
        Me.chkAutoRefresh.Size = New System.Drawing.Size(177, 17)
        Me.chkAutoRefresh.TabIndex = 28
        Me.chkAutoRefresh.Text = "Auto-Refresh Screens"
        ToolTip1.SetToolTip(Me.chkAutoRefresh, "LockView continuously updates what is displayed in the Lock/User Editor and Read/" & _
                "Write windows.  NOTE: Turning this feature on may slow down the system.")
        Me.chkAutoRefresh.UseVisualStyleBackColor = False
        '
        'cmdUniqueDual
        '
        Me.cmdUniqueDual.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUniqueDual.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdUniqueDual.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUniqueDual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUniqueDual.Location = New System.Drawing.Point(248, 130)
        Me.cmdUniqueDual.Name = "cmdUniqueDual"
        Me.cmdUniqueDual.Size = New System.Drawing.Size(139, 31)
        Me.cmdUniqueDual.TabIndex = 27
        Me.cmdUniqueDual.Text = "Show Unique Dual Pin Violations"
        Me.cmdUniqueDual.UseVisualStyleBackColor = False
        '
        'chkUniqueDual
        '
        Me.chkUniqueDual.BackColor = System.Drawing.SystemColors.Control
        Me.chkUniqueDual.Checked = True
        Me.chkUniqueDual.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUniqueDual.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUniqueDual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUniqueDual.Location = New System.Drawing.Point(248, 107)
        Me.chkUniqueDual.Name = "chkUniqueDual"
        Me.chkUniqueDual.Size = New System.Drawing.Size(155, 17)
        Me.chkUniqueDual.TabIndex = 26
        Me.chkUniqueDual.Text = "Force Unique Dual Pin"
        ToolTip1.SetToolTip(Me.chkUniqueDual, "All dual credential users as set in the User Editor must have a different dual cr" & _
                "edential PIN.")
        Me.chkUniqueDual.UseVisualStyleBackColor = False
        '
        'fraWizStartup
        '
        Me.fraWizStartup.BackColor = System.Drawing.SystemColors.Control
        Me.fraWizStartup.Controls.Add(Me.optWizard)
        Me.fraWizStartup.Controls.Add(Me.optManual)
        Me.fraWizStartup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraWizStartup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraWizStartup.Location = New System.Drawing.Point(24, 199)
        Me.fraWizStartup.Name = "fraWizStartup"
        Me.fraWizStartup.Size = New System.Drawing.Size(177, 61)
        Me.fraWizStartup.TabIndex = 23
        Me.fraWizStartup.TabStop = False
        Me.fraWizStartup.Text = "Startup Mode"
        '
        'optWizard
        '
        Me.optWizard.BackColor = System.Drawing.SystemColors.Control
        Me.optWizard.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWizard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWizard.Location = New System.Drawing.Point(36, 18)
        Me.optWizard.Name = "optWizard"
        Me.optWizard.Size = New System.Drawing.Size(107, 17)
        Me.optWizard.TabIndex = 25
        Me.optWizard.TabStop = True
        Me.optWizard.Text = "Wizard Mode"
        Me.optWizard.UseVisualStyleBackColor = False
        '
        'optManual
        '
        Me.optManual.BackColor = System.Drawing.SystemColors.Control
        Me.optManual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optManual.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optManual.Location = New System.Drawing.Point(36, 38)
        Me.optManual.Name = "optManual"
        Me.optManual.Size = New System.Drawing.Size(107, 17)
        Me.optManual.TabIndex = 24
        Me.optManual.TabStop = True
        Me.optManual.Text = "Manual Mode"
        Me.optManual.UseVisualStyleBackColor = False
        '
        'fraModule
        '
        Me.fraModule.BackColor = System.Drawing.SystemColors.Control
        Me.fraModule.Controls.Add(Me.cmdLsActivity)
        Me.fraModule.Controls.Add(Me.cmdWirelessConfig)
        Me.fraModule.Controls.Add(Me.cmdEthernetConfig)
        Me.fraModule.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraModule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraModule.Location = New System.Drawing.Point(26, 266)
        Me.fraModule.Name = "fraModule"
        Me.fraModule.Size = New System.Drawing.Size(175, 187)
        Me.fraModule.TabIndex = 14
        Me.fraModule.TabStop = False
        Me.fraModule.Text = "Network Tools"
        Me.fraModule.Visible = False
        '
        'cmdLsActivity
        '
        Me.cmdLsActivity.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLsActivity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdLsActivity.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLsActivity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLsActivity.Location = New System.Drawing.Point(36, 132)
        Me.cmdLsActivity.Name = "cmdLsActivity"
        Me.cmdLsActivity.Size = New System.Drawing.Size(105, 33)
        Me.cmdLsActivity.TabIndex = 22
        Me.cmdLsActivity.Text = "Lock Server Activity Monitor"
        Me.cmdLsActivity.UseVisualStyleBackColor = False
        '
        'cmdWirelessConfig
        '
        Me.cmdWirelessConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWirelessConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdWirelessConfig.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWirelessConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWirelessConfig.Location = New System.Drawing.Point(36, 28)
        Me.cmdWirelessConfig.Name = "cmdWirelessConfig"
        Me.cmdWirelessConfig.Size = New System.Drawing.Size(105, 33)
        Me.cmdWirelessConfig.TabIndex = 16
        Me.cmdWirelessConfig.Text = "Wireless Module Configuration"
        Me.cmdWirelessConfig.UseVisualStyleBackColor = False
        '
        'cmdEthernetConfig
        '
        Me.cmdEthernetConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEthernetConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEthernetConfig.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEthernetConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEthernetConfig.Location = New System.Drawing.Point(36, 80)
        Me.cmdEthernetConfig.Name = "cmdEthernetConfig"
        Me.cmdEthernetConfig.Size = New System.Drawing.Size(105, 33)
        Me.cmdEthernetConfig.TabIndex = 15
        Me.cmdEthernetConfig.Text = "Ethernet Module Configuration"
        Me.cmdEthernetConfig.UseVisualStyleBackColor = False
        '
        'Frame5
        '
        Me.Frame5.BackColor = System.Drawing.SystemColors.Control
        Me.Frame5.Controls.Add(Me.optEuropean)
        Me.Frame5.Controls.Add(Me.optAmerican)
        Me.Frame5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(17, 36)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(141, 63)
        Me.Frame5.TabIndex = 4
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Date"
        '
        'optEuropean
        '
        Me.optEuropean.BackColor = System.Drawing.SystemColors.Control
        Me.optEuropean.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEuropean.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optEuropean.Location = New System.Drawing.Point(40, 40)
        Me.optEuropean.Name = "optEuropean"
        Me.optEuropean.Size = New System.Drawing.Size(87, 17)
        Me.optEuropean.TabIndex = 6
        Me.optEuropean.TabStop = True
        Me.optEuropean.Text = "dd/mm/yy"
        Me.optEuropean.UseVisualStyleBackColor = False
        '
        'optAmerican
        '
        Me.optAmerican.BackColor = System.Drawing.SystemColors.Control
        Me.optAmerican.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAmerican.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAmerican.Location = New System.Drawing.Point(40, 16)
        Me.optAmerican.Name = "optAmerican"
        Me.optAmerican.Size = New System.Drawing.Size(87, 17)
        Me.optAmerican.TabIndex = 5
        Me.optAmerican.TabStop = True
        Me.optAmerican.Text = "mm/dd/yy"
        Me.optAmerican.UseVisualStyleBackColor = False
        '
        'fraServerSettings
        '
        Me.fraServerSettings.BackColor = System.Drawing.SystemColors.Control
        Me.fraServerSettings.Controls.Add(Me.txtMaxConn)
        Me.fraServerSettings.Controls.Add(Me.cmdPortSet)
        Me.fraServerSettings.Controls.Add(Me.lbl1)
        Me.fraServerSettings.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraServerSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraServerSettings.Location = New System.Drawing.Point(223, 199)
        Me.fraServerSettings.Name = "fraServerSettings"
        Me.fraServerSettings.Size = New System.Drawing.Size(193, 145)
        Me.fraServerSettings.TabIndex = 17
        Me.fraServerSettings.TabStop = False
        Me.fraServerSettings.Text = "Server Settings"
        '
        'txtMaxConn
        '
        Me.txtMaxConn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxConn.Location = New System.Drawing.Point(146, 40)
        Me.txtMaxConn.MaxLength = 2
        Me.txtMaxConn.Name = "txtMaxConn"
        Me.txtMaxConn.Size = New System.Drawing.Size(33, 20)
        Me.txtMaxConn.TabIndex = 20
        '
        'cmdPortSet
        '
        Me.cmdPortSet.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPortSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPortSet.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPortSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPortSet.Location = New System.Drawing.Point(46, 96)
        Me.cmdPortSet.Name = "cmdPortSet"
        Me.cmdPortSet.Size = New System.Drawing.Size(105, 33)
        Me.cmdPortSet.TabIndex = 18
        Me.cmdPortSet.Text = "Alter LockServ Port"
        Me.cmdPortSet.UseVisualStyleBackColor = False
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbl1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl1.Location = New System.Drawing.Point(10, 34)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(133, 27)
        Me.lbl1.TabIndex = 19
        Me.lbl1.Text = "Maximum Simultaneous Updates:"
        '
        'lblPort
        '
        Me.lblPort.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.lblPort.BackColor = System.Drawing.SystemColors.Window
        Me.lblPort.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.lblPort.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPort.Location = New System.Drawing.Point(235, 355)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(171, 17)
        Me.lblPort.TabIndex = 21
        Me.lblPort.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SSTab1_TabPage1
        '
        Me.SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage1.Controls.Add(Me.Frame2)
        Me.SSTab1_TabPage1.Controls.Add(Me.fraAccessButtons)
        Me.SSTab1_TabPage1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage1.Name = "SSTab1_TabPage1"
        Me.SSTab1_TabPage1.Size = New System.Drawing.Size(435, 456)
        Me.SSTab1_TabPage1.TabIndex = 1
        Me.SSTab1_TabPage1.Text = "Database"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmdPWcorrect)
        Me.Frame2.Controls.Add(Me.cmdDeleteDSN)
        Me.Frame2.Controls.Add(Me.cmdRefresh)
        Me.Frame2.Controls.Add(Me.cmbDSNs)
        Me.Frame2.Controls.Add(Me.cmdBrowse)
        Me.Frame2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(16, 20)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(409, 133)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "ODBC Data Source Names (DSN)"
        '
        'cmdPWcorrect
        '
        Me.cmdPWcorrect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPWcorrect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPWcorrect.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPWcorrect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPWcorrect.Location = New System.Drawing.Point(296, 80)
        Me.cmdPWcorrect.Name = "cmdPWcorrect"
        Me.cmdPWcorrect.Size = New System.Drawing.Size(97, 40)
        Me.cmdPWcorrect.TabIndex = 31
        Me.cmdPWcorrect.Text = "Password Correction"
        Me.cmdPWcorrect.UseVisualStyleBackColor = False
        Me.cmdPWcorrect.Visible = False
        '
        'cmdDeleteDSN
        '
        Me.cmdDeleteDSN.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteDSN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDeleteDSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteDSN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteDSN.Location = New System.Drawing.Point(16, 80)
        Me.cmdDeleteDSN.Name = "cmdDeleteDSN"
        Me.cmdDeleteDSN.Size = New System.Drawing.Size(97, 40)
        Me.cmdDeleteDSN.TabIndex = 30
        Me.cmdDeleteDSN.Text = "Delete Selected DSN"
        Me.cmdDeleteDSN.UseVisualStyleBackColor = False
        '
        'cmdRefresh
        '
        Me.cmdRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefresh.Location = New System.Drawing.Point(156, 80)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(97, 40)
        Me.cmdRefresh.TabIndex = 29
        Me.cmdRefresh.Text = "Refresh List"
        Me.cmdRefresh.UseVisualStyleBackColor = False
        '
        'cmbDSNs
        '
        Me.cmbDSNs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDSNs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDSNs.Location = New System.Drawing.Point(8, 34)
        Me.cmbDSNs.Name = "cmbDSNs"
        Me.cmbDSNs.Size = New System.Drawing.Size(369, 21)
        Me.cmbDSNs.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbDSNs.TabIndex = 9
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(384, 34)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(19, 21)
        Me.cmdBrowse.TabIndex = 8
        Me.cmdBrowse.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdBrowse, "Open the ODBC Data Source Administrator...")
        Me.cmdBrowse.UseVisualStyleBackColor = False
        '
        'fraAccessButtons
        '
        Me.fraAccessButtons.BackColor = System.Drawing.SystemColors.Control
        Me.fraAccessButtons.Controls.Add(Me.cmdAddNewDSN)
        Me.fraAccessButtons.Controls.Add(Me.cmdExistDSN)
        Me.fraAccessButtons.Controls.Add(Me.Label2)
        Me.fraAccessButtons.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAccessButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAccessButtons.Location = New System.Drawing.Point(16, 172)
        Me.fraAccessButtons.Name = "fraAccessButtons"
        Me.fraAccessButtons.Size = New System.Drawing.Size(409, 179)
        Me.fraAccessButtons.TabIndex = 10
        Me.fraAccessButtons.TabStop = False
        Me.fraAccessButtons.Text = "MS Access Databases"
        '
        'cmdAddNewDSN
        '
        Me.cmdAddNewDSN.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddNewDSN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAddNewDSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddNewDSN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddNewDSN.Location = New System.Drawing.Point(78, 136)
        Me.cmdAddNewDSN.Name = "cmdAddNewDSN"
        Me.cmdAddNewDSN.Size = New System.Drawing.Size(257, 23)
        Me.cmdAddNewDSN.TabIndex = 12
        Me.cmdAddNewDSN.Text = "Create New DSN and MS Access Database"
        Me.cmdAddNewDSN.UseVisualStyleBackColor = False
        '
        'cmdExistDSN
        '
        Me.cmdExistDSN.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExistDSN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdExistDSN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExistDSN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExistDSN.Location = New System.Drawing.Point(78, 104)
        Me.cmdExistDSN.Name = "cmdExistDSN"
        Me.cmdExistDSN.Size = New System.Drawing.Size(257, 23)
        Me.cmdExistDSN.TabIndex = 11
        Me.cmdExistDSN.Text = "Create a DSN for an existing MS Access DB"
        Me.cmdExistDSN.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.Label2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Label2.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(373, 55)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Note: MS Access databases are not suitable for use with networked locks (i.e., lo" & _
            "cks that use the optional ethernet or wireless modules for communication)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CommonDialog1
        '
        Me.CommonDialog1.CancelError = True
        Me.CommonDialog1.ColorDialog = Nothing
        Me.CommonDialog1.DialogTitle = "Database File Location"
        Me.CommonDialog1.FileName = "*.mdb"
        Me.CommonDialog1.Filter = "Microsoft Access Database (*.mdb)|*.mdb"
        Me.CommonDialog1.FontDialog = Nothing
        Me.CommonDialog1.FontSize = 8.0!
        Me.CommonDialog1.Min = CType(0, Short)
        Me.CommonDialog1.Name = "CommonDialog1"
        Me.CommonDialog1.Name6 = "CommonDialog1"
        Me.CommonDialog1.OpenFileDialog = Nothing
        Me.CommonDialog1.ParentForm = Me
        Me.CommonDialog1.PrintDialog = Nothing
        Me.CommonDialog1.SaveFileDialog = Nothing
        '
        'VB6Frame1
        '
        Me.VB6Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Frame1.Controls.Add(Me.opt24Hr)
        Me.VB6Frame1.Controls.Add(Me.optAMPM)
        Me.VB6Frame1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Frame1.Location = New System.Drawing.Point(17, 105)
        Me.VB6Frame1.Name = "VB6Frame1"
        Me.VB6Frame1.Size = New System.Drawing.Size(141, 63)
        Me.VB6Frame1.TabIndex = 33
        Me.VB6Frame1.TabStop = False
        Me.VB6Frame1.Text = "Time"
        '
        'opt24Hr
        '
        Me.opt24Hr.BackColor = System.Drawing.SystemColors.Control
        Me.opt24Hr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opt24Hr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.opt24Hr.Location = New System.Drawing.Point(40, 40)
        Me.opt24Hr.Name = "opt24Hr"
        Me.opt24Hr.Size = New System.Drawing.Size(87, 17)
        Me.opt24Hr.TabIndex = 6
        Me.opt24Hr.TabStop = True
        Me.opt24Hr.Text = "24 Hour"
        Me.opt24Hr.UseVisualStyleBackColor = False
        '
        'optAMPM
        '
        Me.optAMPM.BackColor = System.Drawing.SystemColors.Control
        Me.optAMPM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAMPM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAMPM.Location = New System.Drawing.Point(40, 16)
        Me.optAMPM.Name = "optAMPM"
        Me.optAMPM.Size = New System.Drawing.Size(87, 17)
        Me.optAMPM.TabIndex = 5
        Me.optAMPM.TabStop = True
        Me.optAMPM.Text = "AM-PM"
        Me.optAMPM.UseVisualStyleBackColor = False
        '
        'VB6Frame2
        '
        Me.VB6Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Frame2.Controls.Add(Me.Frame5)
        Me.VB6Frame2.Controls.Add(Me.VB6Frame1)
        Me.VB6Frame2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Frame2.Location = New System.Drawing.Point(24, 14)
        Me.VB6Frame2.Name = "VB6Frame2"
        Me.VB6Frame2.Size = New System.Drawing.Size(177, 179)
        Me.VB6Frame2.TabIndex = 34
        Me.VB6Frame2.TabStop = False
        Me.VB6Frame2.Text = "Date/Time Display Preference"
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(443, 536)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.SSTab1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, -3)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.fraWizStartup.ResumeLayout(False)
        Me.fraModule.ResumeLayout(False)
        Me.Frame5.ResumeLayout(False)
        Me.fraServerSettings.ResumeLayout(False)
        Me.fraServerSettings.PerformLayout()
        Me.SSTab1_TabPage1.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.fraAccessButtons.ResumeLayout(False)
        Me.VB6Frame1.ResumeLayout(False)
        Me.VB6Frame2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents VB6Frame2 As DorteTia.VB6Library.VB6Frame
    Public WithEvents VB6Frame1 As DorteTia.VB6Library.VB6Frame
    Public WithEvents opt24Hr As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optAMPM As DorteTia.VB6Library.VB6OptionButton
#End Region 

End Class
