<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLockAlertConfig
    Inherits DorteTia.VB6Library.VB6Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLockAlertConfig))
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
        Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.fraAlertRepeat = New DorteTia.VB6Library.VB6Frame()
        Me.txtAlertRepeatMins_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtAlertRepeatTimes_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.chkEscalate_001 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkEscalate_002 = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraAlertRepeat2 = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtAlertRepeatTimes_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtAlertRepeatMins_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.Label8_012 = New DorteTia.VB6Library.VB6Label()
        Me.Label13_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label8_008 = New DorteTia.VB6Library.VB6Label()
        Me.Label8_007 = New DorteTia.VB6Library.VB6Label()
        Me.fraAlertRepeat3 = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.txtAlertRepeatTimes_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtAlertRepeatMins_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.Label8_011 = New DorteTia.VB6Library.VB6Label()
        Me.Label13_002 = New DorteTia.VB6Library.VB6Label()
        Me.Label8_010 = New DorteTia.VB6Library.VB6Label()
        Me.Label8_009 = New DorteTia.VB6Library.VB6Label()
        Me.Label12_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label8_004 = New DorteTia.VB6Library.VB6Label()
        Me.Label8_006 = New DorteTia.VB6Library.VB6Label()
        Me.Label13_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label14_000 = New DorteTia.VB6Library.VB6Label()
        Me.Label14_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label8_013 = New DorteTia.VB6Library.VB6Label()
        Me.optGlobal_001 = New DorteTia.VB6Library.VB6OptionButton()
        Me.optGlobal_000 = New DorteTia.VB6Library.VB6OptionButton()
        Me.fraAlerts = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.chkAuxAlerts = New DorteTia.VB6Library.VB6CheckBox()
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
        Me.Label2_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblAlertRepInstruct = New DorteTia.VB6Library.VB6Label()
        Me.Label2_004 = New DorteTia.VB6Library.VB6Label()
        Me.SSTab1_TabPage0_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        Me.fraAlertRepeat.SuspendLayout()
        Me.fraAlertRepeat2.SuspendLayout()
        Me.fraAlertRepeat3.SuspendLayout()
        Me.fraAlerts.SuspendLayout()
        Me.fraAux.SuspendLayout()
        Me.fraTemperature.SuspendLayout()
        Me.fraBattery.SuspendLayout()
        Me.fraOverdue.SuspendLayout()
        Me.SSTab1_TabPage0_ShapeContainer.SuspendLayout()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(87, 31)
        Me.cmdClose.Location = New System.Drawing.Point(620, 436)
        Me.cmdClose.Caption = "Exit"
        Me.cmdClose.TabIndex = 52
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdSave
        '
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(87, 31)
        Me.cmdSave.Location = New System.Drawing.Point(346, 436)
        Me.AcceptButton = Me.cmdSave
        Me.cmdSave.Caption = "Save"
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'SSTab1
        '
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.Size = New System.Drawing.Size(753, 425)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.TabIndex = 0
        Me.SSTab1.Tab = 0
        Me.SSTab1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Multiline = True
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Text = "Alert Triggers"
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'fraAlertRepeat
        '
        Me.fraAlertRepeat.Name = "fraAlertRepeat"
        Me.fraAlertRepeat.Size = New System.Drawing.Size(297, 255)
        Me.fraAlertRepeat.Location = New System.Drawing.Point(422, 80)
        Me.fraAlertRepeat.TabIndex = 26
        Me.fraAlertRepeat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAlertRepeat.BackColor = System.Drawing.SystemColors.Control
        Me.fraAlertRepeat.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtAlertRepeatMins_000
        '
        Me.txtAlertRepeatMins_000.Name = "txtAlertRepeatMins_000"
        Me.txtAlertRepeatMins_000.Size = New System.Drawing.Size(31, 19)
        Me.txtAlertRepeatMins_000.Location = New System.Drawing.Point(130, 30)
        Me.txtAlertRepeatMins_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtAlertRepeatMins_000.MaxLength = 3
        Me.txtAlertRepeatMins_000.TabIndex = 44
        Me.txtAlertRepeatMins_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtAlertRepeatTimes_000
        '
        Me.txtAlertRepeatTimes_000.Name = "txtAlertRepeatTimes_000"
        Me.txtAlertRepeatTimes_000.Size = New System.Drawing.Size(31, 19)
        Me.txtAlertRepeatTimes_000.Location = New System.Drawing.Point(130, 52)
        Me.txtAlertRepeatTimes_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtAlertRepeatTimes_000.MaxLength = 2
        Me.txtAlertRepeatTimes_000.TabIndex = 43
        Me.txtAlertRepeatTimes_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'chkEscalate_001
        '
        Me.chkEscalate_001.Name = "chkEscalate_001"
        Me.chkEscalate_001.Size = New System.Drawing.Size(253, 17)
        Me.chkEscalate_001.Location = New System.Drawing.Point(24, 94)
        Me.chkEscalate_001.Caption = "Send Alerts to 1st and 2nd Responders"
        Me.chkEscalate_001.TabIndex = 42
        Me.chkEscalate_001.Value = DorteTia.VB6Library.VBRUN.CheckBoxConstants.vbChecked
        Me.chkEscalate_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEscalate_001.BackColor = System.Drawing.SystemColors.Control
        Me.chkEscalate_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkEscalate_002
        '
        Me.chkEscalate_002.Name = "chkEscalate_002"
        Me.chkEscalate_002.Size = New System.Drawing.Size(253, 17)
        Me.chkEscalate_002.Location = New System.Drawing.Point(24, 184)
        Me.chkEscalate_002.Caption = "Send Alerts to 1st, 2nd and 3rd Responders"
        Me.chkEscalate_002.TabIndex = 41
        Me.chkEscalate_002.Value = DorteTia.VB6Library.VBRUN.CheckBoxConstants.vbChecked
        Me.chkEscalate_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEscalate_002.BackColor = System.Drawing.SystemColors.Control
        Me.chkEscalate_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraAlertRepeat2
        '
        Me.fraAlertRepeat2.Name = "fraAlertRepeat2"
        Me.fraAlertRepeat2.Size = New System.Drawing.Size(189, 49)
        Me.fraAlertRepeat2.Location = New System.Drawing.Point(96, 116)
        Me.fraAlertRepeat2.TabIndex = 34
        Me.fraAlertRepeat2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAlertRepeat2.BackColor = System.Drawing.SystemColors.Control
        Me.fraAlertRepeat2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtAlertRepeatTimes_001
        '
        Me.txtAlertRepeatTimes_001.Name = "txtAlertRepeatTimes_001"
        Me.txtAlertRepeatTimes_001.Size = New System.Drawing.Size(31, 19)
        Me.txtAlertRepeatTimes_001.Location = New System.Drawing.Point(32, 24)
        Me.txtAlertRepeatTimes_001.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtAlertRepeatTimes_001.MaxLength = 2
        Me.txtAlertRepeatTimes_001.TabIndex = 36
        Me.txtAlertRepeatTimes_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtAlertRepeatMins_001
        '
        Me.txtAlertRepeatMins_001.Name = "txtAlertRepeatMins_001"
        Me.txtAlertRepeatMins_001.Size = New System.Drawing.Size(31, 19)
        Me.txtAlertRepeatMins_001.Location = New System.Drawing.Point(32, 0)
        Me.txtAlertRepeatMins_001.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtAlertRepeatMins_001.MaxLength = 3
        Me.txtAlertRepeatMins_001.TabIndex = 35
        Me.txtAlertRepeatMins_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label8_012
        '
        Me.Label8_012.Name = "Label8_012"
        Me.Label8_012.Size = New System.Drawing.Size(27, 17)
        Me.Label8_012.Location = New System.Drawing.Point(2, 2)
        Me.Label8_012.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_012.Caption = "every"
        Me.Label8_012.TabIndex = 40
        Me.Label8_012.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_012.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8_012.AutoSize = False
        Me.Label8_012.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_012.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label13_001
        '
        Me.Label13_001.Name = "Label13_001"
        Me.Label13_001.Size = New System.Drawing.Size(119, 13)
        Me.Label13_001.Location = New System.Drawing.Point(66, 28)
        Me.Label13_001.Caption = "* alerts have been sent"
        Me.Label13_001.TabIndex = 39
        Me.Label13_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13_001.AutoSize = False
        Me.Label13_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label13_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_008
        '
        Me.Label8_008.Name = "Label8_008"
        Me.Label8_008.Size = New System.Drawing.Size(27, 17)
        Me.Label8_008.Location = New System.Drawing.Point(0, 28)
        Me.Label8_008.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_008.Caption = "until"
        Me.Label8_008.TabIndex = 38
        Me.Label8_008.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_008.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8_008.AutoSize = False
        Me.Label8_008.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_008.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_007
        '
        Me.Label8_007.Name = "Label8_007"
        Me.Label8_007.Size = New System.Drawing.Size(48, 17)
        Me.Label8_007.Location = New System.Drawing.Point(68, 2)
        Me.Label8_007.Caption = "minutes"
        Me.Label8_007.TabIndex = 37
        Me.Label8_007.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_007.AutoSize = False
        Me.Label8_007.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_007.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraAlertRepeat3
        '
        Me.fraAlertRepeat3.Name = "fraAlertRepeat3"
        Me.fraAlertRepeat3.Size = New System.Drawing.Size(191, 49)
        Me.fraAlertRepeat3.Location = New System.Drawing.Point(96, 202)
        Me.fraAlertRepeat3.TabIndex = 27
        Me.fraAlertRepeat3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAlertRepeat3.BackColor = System.Drawing.SystemColors.Control
        Me.fraAlertRepeat3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtAlertRepeatTimes_002
        '
        Me.txtAlertRepeatTimes_002.Name = "txtAlertRepeatTimes_002"
        Me.txtAlertRepeatTimes_002.Size = New System.Drawing.Size(31, 19)
        Me.txtAlertRepeatTimes_002.Location = New System.Drawing.Point(32, 22)
        Me.txtAlertRepeatTimes_002.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtAlertRepeatTimes_002.MaxLength = 2
        Me.txtAlertRepeatTimes_002.TabIndex = 29
        Me.txtAlertRepeatTimes_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtAlertRepeatMins_002
        '
        Me.txtAlertRepeatMins_002.Name = "txtAlertRepeatMins_002"
        Me.txtAlertRepeatMins_002.Size = New System.Drawing.Size(31, 19)
        Me.txtAlertRepeatMins_002.Location = New System.Drawing.Point(32, 0)
        Me.txtAlertRepeatMins_002.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtAlertRepeatMins_002.MaxLength = 3
        Me.txtAlertRepeatMins_002.TabIndex = 28
        Me.txtAlertRepeatMins_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label8_011
        '
        Me.Label8_011.Name = "Label8_011"
        Me.Label8_011.Size = New System.Drawing.Size(27, 17)
        Me.Label8_011.Location = New System.Drawing.Point(2, 2)
        Me.Label8_011.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_011.Caption = "every"
        Me.Label8_011.TabIndex = 33
        Me.Label8_011.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_011.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8_011.AutoSize = False
        Me.Label8_011.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_011.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label13_002
        '
        Me.Label13_002.Name = "Label13_002"
        Me.Label13_002.Size = New System.Drawing.Size(119, 13)
        Me.Label13_002.Location = New System.Drawing.Point(66, 26)
        Me.Label13_002.Caption = "* alerts have been sent"
        Me.Label13_002.TabIndex = 32
        Me.Label13_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13_002.AutoSize = False
        Me.Label13_002.BackColor = System.Drawing.SystemColors.Control
        Me.Label13_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_010
        '
        Me.Label8_010.Name = "Label8_010"
        Me.Label8_010.Size = New System.Drawing.Size(27, 17)
        Me.Label8_010.Location = New System.Drawing.Point(0, 26)
        Me.Label8_010.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_010.Caption = "until"
        Me.Label8_010.TabIndex = 31
        Me.Label8_010.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_010.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8_010.AutoSize = False
        Me.Label8_010.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_010.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_009
        '
        Me.Label8_009.Name = "Label8_009"
        Me.Label8_009.Size = New System.Drawing.Size(48, 17)
        Me.Label8_009.Location = New System.Drawing.Point(68, 2)
        Me.Label8_009.Caption = "minutes"
        Me.Label8_009.TabIndex = 30
        Me.Label8_009.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_009.AutoSize = False
        Me.Label8_009.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_009.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label12_000
        '
        Me.Label12_000.Name = "Label12_000"
        Me.Label12_000.Size = New System.Drawing.Size(155, 13)
        Me.Label12_000.Location = New System.Drawing.Point(42, 12)
        Me.Label12_000.Caption = "Send Alerts to 1st Responders"
        Me.Label12_000.TabIndex = 51
        Me.Label12_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12_000.AutoSize = False
        Me.Label12_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label12_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_004
        '
        Me.Label8_004.Name = "Label8_004"
        Me.Label8_004.Size = New System.Drawing.Size(48, 17)
        Me.Label8_004.Location = New System.Drawing.Point(166, 32)
        Me.Label8_004.Caption = "minutes"
        Me.Label8_004.TabIndex = 50
        Me.Label8_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_004.AutoSize = False
        Me.Label8_004.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_004.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_006
        '
        Me.Label8_006.Name = "Label8_006"
        Me.Label8_006.Size = New System.Drawing.Size(27, 17)
        Me.Label8_006.Location = New System.Drawing.Point(98, 56)
        Me.Label8_006.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_006.Caption = "until"
        Me.Label8_006.TabIndex = 49
        Me.Label8_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_006.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8_006.AutoSize = False
        Me.Label8_006.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_006.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label13_000
        '
        Me.Label13_000.Name = "Label13_000"
        Me.Label13_000.Size = New System.Drawing.Size(119, 13)
        Me.Label13_000.Location = New System.Drawing.Point(164, 56)
        Me.Label13_000.Caption = "* alerts have been sent"
        Me.Label13_000.TabIndex = 48
        Me.Label13_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13_000.AutoSize = False
        Me.Label13_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label13_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label14_000
        '
        Me.Label14_000.Name = "Label14_000"
        Me.Label14_000.Size = New System.Drawing.Size(69, 11)
        Me.Label14_000.Location = New System.Drawing.Point(20, 76)
        Me.Label14_000.Caption = "- - - Then - - -"
        Me.Label14_000.TabIndex = 47
        Me.Label14_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14_000.AutoSize = False
        Me.Label14_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label14_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label14_001
        '
        Me.Label14_001.Name = "Label14_001"
        Me.Label14_001.Size = New System.Drawing.Size(69, 11)
        Me.Label14_001.Location = New System.Drawing.Point(20, 166)
        Me.Label14_001.Caption = "- - - Then - - -"
        Me.Label14_001.TabIndex = 46
        Me.Label14_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14_001.AutoSize = False
        Me.Label14_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label14_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_013
        '
        Me.Label8_013.Name = "Label8_013"
        Me.Label8_013.Size = New System.Drawing.Size(27, 17)
        Me.Label8_013.Location = New System.Drawing.Point(100, 32)
        Me.Label8_013.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_013.Caption = "every"
        Me.Label8_013.TabIndex = 45
        Me.Label8_013.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_013.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8_013.AutoSize = False
        Me.Label8_013.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_013.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'optGlobal_001
        '
        Me.optGlobal_001.Name = "optGlobal_001"
        Me.optGlobal_001.Size = New System.Drawing.Size(297, 17)
        Me.optGlobal_001.Location = New System.Drawing.Point(42, 28)
        Me.optGlobal_001.Caption = "Use Custom Settings"
        Me.optGlobal_001.TabIndex = 22
        Me.optGlobal_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optGlobal_001.TabStop = True
        Me.optGlobal_001.BackColor = System.Drawing.SystemColors.Control
        Me.optGlobal_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'optGlobal_000
        '
        Me.optGlobal_000.Name = "optGlobal_000"
        Me.optGlobal_000.Size = New System.Drawing.Size(297, 17)
        Me.optGlobal_000.Location = New System.Drawing.Point(42, 10)
        Me.optGlobal_000.Caption = "Use Global Settings"
        Me.optGlobal_000.TabIndex = 21
        Me.optGlobal_000.Value = True
        Me.optGlobal_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optGlobal_000.TabStop = True
        Me.optGlobal_000.BackColor = System.Drawing.SystemColors.Control
        Me.optGlobal_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraAlerts
        '
        Me.fraAlerts.Name = "fraAlerts"
        Me.fraAlerts.Size = New System.Drawing.Size(369, 347)
        Me.fraAlerts.Location = New System.Drawing.Point(20, 50)
        Me.fraAlerts.TabIndex = 2
        Me.fraAlerts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAlerts.BackColor = System.Drawing.SystemColors.Control
        Me.fraAlerts.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkAuxAlerts
        '
        Me.chkAuxAlerts.Name = "chkAuxAlerts"
        Me.chkAuxAlerts.Size = New System.Drawing.Size(171, 17)
        Me.chkAuxAlerts.Location = New System.Drawing.Point(28, 212)
        Me.chkAuxAlerts.Caption = "Configure Door Switch Alert(s)*"
        Me.chkAuxAlerts.TabIndex = 25
        Me.chkAuxAlerts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAuxAlerts.BackColor = System.Drawing.SystemColors.Control
        Me.chkAuxAlerts.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraAux
        '
        Me.fraAux.Name = "fraAux"
        Me.fraAux.Size = New System.Drawing.Size(323, 79)
        Me.fraAux.Location = New System.Drawing.Point(22, 230)
        Me.fraAux.TabIndex = 7
        Me.fraAux.Visible = False
        Me.fraAux.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAux.BackColor = System.Drawing.SystemColors.Control
        Me.fraAux.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkBreakin
        '
        Me.chkBreakin.Name = "chkBreakin"
        Me.chkBreakin.Size = New System.Drawing.Size(207, 17)
        Me.chkBreakin.Location = New System.Drawing.Point(28, 18)
        Me.chkBreakin.Caption = "Unauthorized Entry"
        Me.chkBreakin.TabIndex = 10
        Me.chkBreakin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBreakin.BackColor = System.Drawing.SystemColors.Control
        Me.chkBreakin.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkAjar
        '
        Me.chkAjar.Name = "chkAjar"
        Me.chkAjar.Size = New System.Drawing.Size(207, 17)
        Me.chkAjar.Location = New System.Drawing.Point(28, 44)
        Me.chkAjar.Caption = "Door Ajar"
        Me.chkAjar.TabIndex = 9
        Me.chkAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAjar.BackColor = System.Drawing.SystemColors.Control
        Me.chkAjar.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtAjar
        '
        Me.txtAjar.Name = "txtAjar"
        Me.txtAjar.Size = New System.Drawing.Size(29, 19)
        Me.txtAjar.Location = New System.Drawing.Point(182, 70)
        Me.txtAjar.MaxLength = 3
        Me.txtAjar.TabIndex = 8
        Me.txtAjar.Visible = False
        Me.txtAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label8_002
        '
        Me.Label8_002.Name = "Label8_002"
        Me.Label8_002.Size = New System.Drawing.Size(137, 17)
        Me.Label8_002.Location = New System.Drawing.Point(38, 72)
        Me.Label8_002.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_002.Caption = "Send alert if door is ajar for"
        Me.Label8_002.TabIndex = 12
        Me.Label8_002.Visible = False
        Me.Label8_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_002.AutoSize = False
        Me.Label8_002.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_005
        '
        Me.Label8_005.Name = "Label8_005"
        Me.Label8_005.Size = New System.Drawing.Size(67, 17)
        Me.Label8_005.Location = New System.Drawing.Point(216, 72)
        Me.Label8_005.Caption = "minutes"
        Me.Label8_005.TabIndex = 11
        Me.Label8_005.Visible = False
        Me.Label8_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_005.AutoSize = False
        Me.Label8_005.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_005.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraTemperature
        '
        Me.fraTemperature.Name = "fraTemperature"
        Me.fraTemperature.Size = New System.Drawing.Size(323, 33)
        Me.fraTemperature.Location = New System.Drawing.Point(22, 164)
        Me.fraTemperature.TabIndex = 13
        Me.fraTemperature.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTemperature.BackColor = System.Drawing.SystemColors.Control
        Me.fraTemperature.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkTemp
        '
        Me.chkTemp.Name = "chkTemp"
        Me.chkTemp.Size = New System.Drawing.Size(245, 17)
        Me.chkTemp.Location = New System.Drawing.Point(6, 12)
        Me.chkTemp.Caption = "Temperature Outside Limits*"
        Me.chkTemp.TabIndex = 14
        Me.chkTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTemp.BackColor = System.Drawing.SystemColors.Control
        Me.chkTemp.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraBattery
        '
        Me.fraBattery.Name = "fraBattery"
        Me.fraBattery.Size = New System.Drawing.Size(323, 31)
        Me.fraBattery.Location = New System.Drawing.Point(22, 98)
        Me.fraBattery.TabIndex = 3
        Me.fraBattery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraBattery.BackColor = System.Drawing.SystemColors.Control
        Me.fraBattery.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkLowBat
        '
        Me.chkLowBat.Name = "chkLowBat"
        Me.chkLowBat.Size = New System.Drawing.Size(245, 17)
        Me.chkLowBat.Location = New System.Drawing.Point(4, 10)
        Me.chkLowBat.Caption = "Battery Low"
        Me.chkLowBat.TabIndex = 5
        Me.chkLowBat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLowBat.BackColor = System.Drawing.SystemColors.Control
        Me.chkLowBat.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmbBatteryState
        '
        Me.cmbBatteryState.Name = "cmbBatteryState"
        Me.cmbBatteryState.Size = New System.Drawing.Size(77, 21)
        Me.cmbBatteryState.Location = New System.Drawing.Point(284, 10)
        Me.cmbBatteryState.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbBatteryState.TabIndex = 4
        Me.cmbBatteryState.Visible = False
        Me.cmbBatteryState.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBatteryState.ItemDataValues = "Good\r0\rFair\r0\rLow\r0\rCritical\r0"
        '
        'Label8_001
        '
        Me.Label8_001.Name = "Label8_001"
        Me.Label8_001.Size = New System.Drawing.Size(177, 17)
        Me.Label8_001.Location = New System.Drawing.Point(100, 14)
        Me.Label8_001.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_001.Caption = "Send alert if battery power drops to"
        Me.Label8_001.TabIndex = 6
        Me.Label8_001.Visible = False
        Me.Label8_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_001.AutoSize = False
        Me.Label8_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraOverdue
        '
        Me.fraOverdue.Name = "fraOverdue"
        Me.fraOverdue.Size = New System.Drawing.Size(323, 59)
        Me.fraOverdue.Location = New System.Drawing.Point(22, 28)
        Me.fraOverdue.TabIndex = 15
        Me.fraOverdue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOverdue.BackColor = System.Drawing.SystemColors.Control
        Me.fraOverdue.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkOverdue
        '
        Me.chkOverdue.Name = "chkOverdue"
        Me.chkOverdue.Size = New System.Drawing.Size(207, 17)
        Me.chkOverdue.Location = New System.Drawing.Point(4, 10)
        Me.chkOverdue.Caption = "Overdue Network Check-In"
        Me.chkOverdue.TabIndex = 17
        Me.chkOverdue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOverdue.BackColor = System.Drawing.SystemColors.Control
        Me.chkOverdue.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtOverdue
        '
        Me.txtOverdue.Name = "txtOverdue"
        Me.txtOverdue.Size = New System.Drawing.Size(35, 19)
        Me.txtOverdue.Location = New System.Drawing.Point(140, 30)
        Me.txtOverdue.MaxLength = 4
        Me.txtOverdue.TabIndex = 16
        Me.txtOverdue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label8_000
        '
        Me.Label8_000.Name = "Label8_000"
        Me.Label8_000.Size = New System.Drawing.Size(97, 17)
        Me.Label8_000.Location = New System.Drawing.Point(38, 32)
        Me.Label8_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label8_000.Caption = "Send alert if lock is"
        Me.Label8_000.TabIndex = 19
        Me.Label8_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_000.AutoSize = False
        Me.Label8_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8_003
        '
        Me.Label8_003.Name = "Label8_003"
        Me.Label8_003.Size = New System.Drawing.Size(131, 17)
        Me.Label8_003.Location = New System.Drawing.Point(176, 32)
        Me.Label8_003.Caption = "minutes late checking in"
        Me.Label8_003.TabIndex = 18
        Me.Label8_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8_003.AutoSize = False
        Me.Label8_003.BackColor = System.Drawing.SystemColors.Control
        Me.Label8_003.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(337, 19)
        Me.Label4.Location = New System.Drawing.Point(16, 324)
        Me.Label4.Caption = "* Alerts are sent only if a lock has the corresponding alarm activated"
        Me.Label4.TabIndex = 53
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.AutoSize = False
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2_003
        '
        Me.Label2_003.Name = "Label2_003"
        Me.Label2_003.Size = New System.Drawing.Size(369, 19)
        Me.Label2_003.Location = New System.Drawing.Point(0, 6)
        Me.Label2_003.Caption = "Check boxes of events for which you want to send Alert(s):"
        Me.Label2_003.TabIndex = 20
        Me.Label2_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2_003.AutoSize = False
        Me.Label2_003.BackColor = System.Drawing.SystemColors.Control
        Me.Label2_003.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblAlertRepInstruct
        '
        Me.lblAlertRepInstruct.Name = "lblAlertRepInstruct"
        Me.lblAlertRepInstruct.Size = New System.Drawing.Size(243, 31)
        Me.lblAlertRepInstruct.Location = New System.Drawing.Point(442, 352)
        Me.lblAlertRepInstruct.TabIndex = 24
        Me.lblAlertRepInstruct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlertRepInstruct.AutoSize = False
        Me.lblAlertRepInstruct.BackColor = System.Drawing.SystemColors.Control
        Me.lblAlertRepInstruct.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2_004
        '
        Me.Label2_004.Name = "Label2_004"
        Me.Label2_004.Size = New System.Drawing.Size(167, 19)
        Me.Label2_004.Location = New System.Drawing.Point(436, 56)
        Me.Label2_004.Caption = "Alert Escalation Settings:"
        Me.Label2_004.TabIndex = 23
        Me.Label2_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2_004.AutoSize = False
        Me.Label2_004.BackColor = System.Drawing.SystemColors.Control
        Me.Label2_004.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'SSTab1_TabPage0_ShapeContainer
        '
        Me.SSTab1_TabPage0_ShapeContainer.Name = "SSTab1_TabPage0_ShapeContainer"
        Me.SSTab1_TabPage0_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line1.Name = "Line1"
        Me.Line1.X1_ = 390
        Me.Line1.X2_ = 390
        Me.Line1.Y1_ = 18
        Me.Line1.Y2_ = 386
        Me.SSTab1_TabPage0_ShapeContainer.Location = New System.Drawing.Point(3, 3)
        Me.SSTab1_TabPage0_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.SSTab1_TabPage0_ShapeContainer.Size = New System.Drawing.Size(2048, 2048)
        Me.SSTab1_TabPage0_ShapeContainer.TabStop = False
        Me.SSTab1_TabPage0_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1})
        '
        'frmLockAlertConfig
        '
        Me.Name = "frmLockAlertConfig"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.Caption = "Alert Configuration"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(752, 479)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.SSTab1)
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1_TabPage0.Controls.Add(Me.fraAlertRepeat)
        Me.fraAlertRepeat.Controls.Add(Me.txtAlertRepeatMins_000)
        Me.fraAlertRepeat.Controls.Add(Me.txtAlertRepeatTimes_000)
        Me.fraAlertRepeat.Controls.Add(Me.chkEscalate_001)
        Me.fraAlertRepeat.Controls.Add(Me.chkEscalate_002)
        Me.fraAlertRepeat.Controls.Add(Me.fraAlertRepeat2)
        Me.fraAlertRepeat2.Controls.Add(Me.txtAlertRepeatTimes_001)
        Me.fraAlertRepeat2.Controls.Add(Me.txtAlertRepeatMins_001)
        Me.fraAlertRepeat2.Controls.Add(Me.Label8_012)
        Me.fraAlertRepeat2.Controls.Add(Me.Label13_001)
        Me.fraAlertRepeat2.Controls.Add(Me.Label8_008)
        Me.fraAlertRepeat2.Controls.Add(Me.Label8_007)
        Me.fraAlertRepeat.Controls.Add(Me.fraAlertRepeat3)
        Me.fraAlertRepeat3.Controls.Add(Me.txtAlertRepeatTimes_002)
        Me.fraAlertRepeat3.Controls.Add(Me.txtAlertRepeatMins_002)
        Me.fraAlertRepeat3.Controls.Add(Me.Label8_011)
        Me.fraAlertRepeat3.Controls.Add(Me.Label13_002)
        Me.fraAlertRepeat3.Controls.Add(Me.Label8_010)
        Me.fraAlertRepeat3.Controls.Add(Me.Label8_009)
        Me.fraAlertRepeat.Controls.Add(Me.Label12_000)
        Me.fraAlertRepeat.Controls.Add(Me.Label8_004)
        Me.fraAlertRepeat.Controls.Add(Me.Label8_006)
        Me.fraAlertRepeat.Controls.Add(Me.Label13_000)
        Me.fraAlertRepeat.Controls.Add(Me.Label14_000)
        Me.fraAlertRepeat.Controls.Add(Me.Label14_001)
        Me.fraAlertRepeat.Controls.Add(Me.Label8_013)
        Me.SSTab1_TabPage0.Controls.Add(Me.optGlobal_001)
        Me.SSTab1_TabPage0.Controls.Add(Me.optGlobal_000)
        Me.SSTab1_TabPage0.Controls.Add(Me.fraAlerts)
        Me.fraAlerts.Controls.Add(Me.chkAuxAlerts)
        Me.fraAlerts.Controls.Add(Me.fraAux)
        Me.fraAux.Controls.Add(Me.chkBreakin)
        Me.fraAux.Controls.Add(Me.chkAjar)
        Me.fraAux.Controls.Add(Me.txtAjar)
        Me.fraAux.Controls.Add(Me.Label8_002)
        Me.fraAux.Controls.Add(Me.Label8_005)
        Me.fraAlerts.Controls.Add(Me.fraTemperature)
        Me.fraTemperature.Controls.Add(Me.chkTemp)
        Me.fraAlerts.Controls.Add(Me.fraBattery)
        Me.fraBattery.Controls.Add(Me.chkLowBat)
        Me.fraBattery.Controls.Add(Me.cmbBatteryState)
        Me.fraBattery.Controls.Add(Me.Label8_001)
        Me.fraAlerts.Controls.Add(Me.fraOverdue)
        Me.fraOverdue.Controls.Add(Me.chkOverdue)
        Me.fraOverdue.Controls.Add(Me.txtOverdue)
        Me.fraOverdue.Controls.Add(Me.Label8_000)
        Me.fraOverdue.Controls.Add(Me.Label8_003)
        Me.fraAlerts.Controls.Add(Me.Label4)
        Me.fraAlerts.Controls.Add(Me.Label2_003)
        Me.SSTab1_TabPage0.Controls.Add(Me.lblAlertRepInstruct)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label2_004)
        Me.SSTab1_TabPage0.Controls.Add(Me.SSTab1_TabPage0_ShapeContainer)
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.fraAlertRepeat.ResumeLayout(False)
        Me.fraAlertRepeat2.ResumeLayout(False)
        Me.fraAlertRepeat3.ResumeLayout(False)
        Me.fraAlerts.ResumeLayout(False)
        Me.fraAux.ResumeLayout(False)
        Me.fraTemperature.ResumeLayout(False)
        Me.fraBattery.ResumeLayout(False)
        Me.fraOverdue.ResumeLayout(False)
        Me.SSTab1_TabPage0_ShapeContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents fraAlertRepeat As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtAlertRepeatMins_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlertRepeatTimes_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkEscalate_001 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkEscalate_002 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraAlertRepeat2 As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents txtAlertRepeatTimes_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlertRepeatMins_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_012 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label13_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_008 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_007 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraAlertRepeat3 As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents txtAlertRepeatTimes_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlertRepeatMins_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_011 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label13_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_010 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_009 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label12_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_006 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label13_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label14_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label14_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_013 As DorteTia.VB6Library.VB6Label
    Public WithEvents optGlobal_001 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optGlobal_000 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents fraAlerts As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents chkAuxAlerts As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraAux As DorteTia.VB6Library.VB6Frame
    Public WithEvents chkBreakin As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkAjar As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtAjar As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_005 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraTemperature As DorteTia.VB6Library.VB6Frame
    Public WithEvents chkTemp As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraBattery As DorteTia.VB6Library.VB6Frame
    Public WithEvents chkLowBat As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmbBatteryState As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents Label8_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraOverdue As DorteTia.VB6Library.VB6Frame
    Public WithEvents chkOverdue As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtOverdue As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label8_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblAlertRepInstruct As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents SSTab1_TabPage0_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line1 As DorteTia.VBPowerPack.VB6LinePP
End Class
