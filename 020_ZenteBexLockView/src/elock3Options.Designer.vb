<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class elock3Options
    Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Control"
    'Component overrides dispose to clean up component list.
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
    Private components As System.ComponentModel.IContainer
#End Region
#Region "Windows Form Designer"
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(elock3Options))
        Me.cmdTempGraph = New DorteTia.VB6Library.VB6CommandButton()
        Me.lstLocks = New DorteTia.VB6Library.VB6ListBox()
        Me.fraHider = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraUnits = New DorteTia.VB6Library.VB6Frame()
        Me.optC = New DorteTia.VB6Library.VB6OptionButton()
        Me.optF = New DorteTia.VB6Library.VB6OptionButton()
        Me.chkAlarm = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraPermission = New DorteTia.VB6Library.VB6Frame()
        Me.txtSL_006 = New DorteTia.VB6Library.VB6TextBox()
        Me.chkSU_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtSL_005 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtSL_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.lblPermType_006 = New DorteTia.VB6Library.VB6Label()
        Me.Label8 = New DorteTia.VB6Library.VB6Label()
        Me.Label5 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_005 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_004 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_003 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblPermType_000 = New DorteTia.VB6Library.VB6Label()
        Me.FraLoggingFrequency = New DorteTia.VB6Library.VB6Frame()
        Me.txtLogfOutMM = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLogfInMM = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLogfInHH = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLogfOutHH = New DorteTia.VB6Library.VB6TextBox()
        Me.Label11 = New DorteTia.VB6Library.VB6Label()
        Me.Label10_001 = New DorteTia.VB6Library.VB6Label()
        Me.Label10_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblWhenIn = New DorteTia.VB6Library.VB6Label()
        Me.lblWhenOut = New DorteTia.VB6Library.VB6Label()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraMinMax = New DorteTia.VB6Library.VB6Frame()
        Me.txtMin = New DorteTia.VB6Library.VB6TextBox()
        Me.txtMax = New DorteTia.VB6Library.VB6TextBox()
        Me.txtAlDelay = New DorteTia.VB6Library.VB6TextBox()
        Me.txtAlTime = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbAlVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label6 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.Label9 = New DorteTia.VB6Library.VB6Label()
        Me.Label7 = New DorteTia.VB6Library.VB6Label()
        Me.fraHider.SuspendLayout()
        Me.fraUnits.SuspendLayout()
        Me.fraPermission.SuspendLayout()
        Me.FraLoggingFrequency.SuspendLayout()
        Me.fraMinMax.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdTempGraph
        '
        Me.cmdTempGraph.Name = "cmdTempGraph"
        Me.cmdTempGraph.Size = New System.Drawing.Size(139, 25)
        Me.cmdTempGraph.Location = New System.Drawing.Point(46, 462)
        Me.cmdTempGraph.Caption = "View Temperature Data"
        Me.cmdTempGraph.TabIndex = 34
        Me.cmdTempGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTempGraph.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTempGraph.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lstLocks
        '
        Me.lstLocks.Name = "lstLocks"
        Me.lstLocks.Size = New System.Drawing.Size(203, 400)
        Me.lstLocks.Location = New System.Drawing.Point(14, 42)
        Me.lstLocks.Sorted = True
        Me.lstLocks.TabIndex = 20
        Me.lstLocks.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(255, Byte))
        '
        'fraHider
        '
        Me.fraHider.Name = "fraHider"
        Me.fraHider.Size = New System.Drawing.Size(283, 491)
        Me.fraHider.Location = New System.Drawing.Point(238, 14)
        Me.fraHider.Caption = "Frame1"
        Me.fraHider.TabIndex = 0
        Me.fraHider.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraHider.BackColor = System.Drawing.SystemColors.Control
        Me.fraHider.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(65, 25)
        Me.cmdClose.Location = New System.Drawing.Point(206, 450)
        Me.cmdClose.Caption = "Exit"
        Me.cmdClose.TabIndex = 44
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraUnits
        '
        Me.fraUnits.Name = "fraUnits"
        Me.fraUnits.Size = New System.Drawing.Size(257, 41)
        Me.fraUnits.Location = New System.Drawing.Point(12, 218)
        Me.fraUnits.Caption = "Display Temperature Units"
        Me.fraUnits.TabIndex = 41
        Me.fraUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUnits.BackColor = System.Drawing.SystemColors.Control
        Me.fraUnits.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'optC
        '
        Me.optC.Name = "optC"
        Me.optC.Size = New System.Drawing.Size(89, 17)
        Me.optC.Location = New System.Drawing.Point(136, 18)
        Me.optC.Caption = "Celsius"
        Me.optC.TabIndex = 43
        Me.optC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optC.TabStop = True
        Me.optC.BackColor = System.Drawing.SystemColors.Control
        Me.optC.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'optF
        '
        Me.optF.Name = "optF"
        Me.optF.Size = New System.Drawing.Size(89, 17)
        Me.optF.Location = New System.Drawing.Point(48, 18)
        Me.optF.Caption = "Fahrenheit"
        Me.optF.TabIndex = 42
        Me.optF.Value = True
        Me.optF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optF.TabStop = True
        Me.optF.BackColor = System.Drawing.SystemColors.Control
        Me.optF.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkAlarm
        '
        Me.chkAlarm.Name = "chkAlarm"
        Me.chkAlarm.Size = New System.Drawing.Size(85, 17)
        Me.chkAlarm.Location = New System.Drawing.Point(22, 268)
        Me.chkAlarm.Caption = "Enable Alarm"
        Me.chkAlarm.TabIndex = 38
        Me.chkAlarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlarm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.chkAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraPermission
        '
        Me.fraPermission.Name = "fraPermission"
        Me.fraPermission.Size = New System.Drawing.Size(257, 213)
        Me.fraPermission.Location = New System.Drawing.Point(10, 0)
        Me.fraPermission.Caption = "Permission Levels"
        Me.fraPermission.TabIndex = 7
        Me.fraPermission.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPermission.BackColor = System.Drawing.SystemColors.Control
        Me.fraPermission.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtSL_006
        '
        Me.txtSL_006.Name = "txtSL_006"
        Me.txtSL_006.Size = New System.Drawing.Size(15, 19)
        Me.txtSL_006.Location = New System.Drawing.Point(48, 185)
        Me.txtSL_006.TabIndex = 39
        Me.txtSL_006.Text = "9"
        Me.txtSL_006.Visible = False
        Me.txtSL_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'chkSU_000
        '
        Me.chkSU_000.Name = "chkSU_000"
        Me.chkSU_000.Size = New System.Drawing.Size(13, 17)
        Me.chkSU_000.Location = New System.Drawing.Point(16, 42)
        Me.chkSU_000.TabIndex = 37
        Me.chkSU_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSU_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkSU_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtSL_005
        '
        Me.txtSL_005.Name = "txtSL_005"
        Me.txtSL_005.Size = New System.Drawing.Size(15, 19)
        Me.txtSL_005.Location = New System.Drawing.Point(48, 161)
        Me.txtSL_005.TabIndex = 32
        Me.txtSL_005.Text = "9"
        Me.txtSL_005.Visible = False
        Me.txtSL_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtSL_004
        '
        Me.txtSL_004.Name = "txtSL_004"
        Me.txtSL_004.Size = New System.Drawing.Size(15, 19)
        Me.txtSL_004.Location = New System.Drawing.Point(48, 137)
        Me.txtSL_004.TabIndex = 30
        Me.txtSL_004.Text = "9"
        Me.txtSL_004.Visible = False
        Me.txtSL_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtSL_003
        '
        Me.txtSL_003.Name = "txtSL_003"
        Me.txtSL_003.Size = New System.Drawing.Size(15, 19)
        Me.txtSL_003.Location = New System.Drawing.Point(48, 112)
        Me.txtSL_003.TabIndex = 28
        Me.txtSL_003.Text = "9"
        Me.txtSL_003.Visible = False
        Me.txtSL_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtSL_002
        '
        Me.txtSL_002.Name = "txtSL_002"
        Me.txtSL_002.Size = New System.Drawing.Size(15, 19)
        Me.txtSL_002.Location = New System.Drawing.Point(48, 88)
        Me.txtSL_002.TabIndex = 26
        Me.txtSL_002.Text = "9"
        Me.txtSL_002.Visible = False
        Me.txtSL_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtSL_001
        '
        Me.txtSL_001.Name = "txtSL_001"
        Me.txtSL_001.Size = New System.Drawing.Size(15, 19)
        Me.txtSL_001.Location = New System.Drawing.Point(48, 64)
        Me.txtSL_001.TabIndex = 24
        Me.txtSL_001.Text = "9"
        Me.txtSL_001.Visible = False
        Me.txtSL_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtSL_000
        '
        Me.txtSL_000.Name = "txtSL_000"
        Me.txtSL_000.Size = New System.Drawing.Size(15, 19)
        Me.txtSL_000.Location = New System.Drawing.Point(48, 40)
        Me.txtSL_000.TabIndex = 22
        Me.txtSL_000.Text = "9"
        Me.txtSL_000.Visible = False
        Me.txtSL_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblPermType_006
        '
        Me.lblPermType_006.Name = "lblPermType_006"
        Me.lblPermType_006.Size = New System.Drawing.Size(147, 17)
        Me.lblPermType_006.Location = New System.Drawing.Point(80, 187)
        Me.lblPermType_006.Caption = "Open while alarm sounding"
        Me.lblPermType_006.TabIndex = 40
        Me.lblPermType_006.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_006.AutoSize = False
        Me.lblPermType_006.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_006.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8
        '
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(191, 17)
        Me.Label8.Location = New System.Drawing.Point(8, 20)
        Me.Label8.Caption = "User / Supervisor may:"
        Me.Label8.TabIndex = 36
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.AutoSize = False
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(185, 17)
        Me.Label5.Location = New System.Drawing.Point(12, 16)
        Me.Label5.Alignment = CType(2, DorteTia.VB6Library.VBRUN.AlignmentConstants)
        Me.Label5.Appearance = CType(0, DorteTia.VB6Library.VB6AppearanceConstants)
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.BorderStyle = CType(1, DorteTia.VB6Library.VB6BorderStyleConstants)
        Me.Label5.Caption = "Supervisors level ? and above may..."
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.TabIndex = 35
        Me.Label5.Visible = False
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.AutoSize = False
        '
        'lblPermType_005
        '
        Me.lblPermType_005.Name = "lblPermType_005"
        Me.lblPermType_005.Size = New System.Drawing.Size(147, 17)
        Me.lblPermType_005.Location = New System.Drawing.Point(80, 163)
        Me.lblPermType_005.Caption = "Select Display Formats"
        Me.lblPermType_005.TabIndex = 31
        ToolTip1.SetToolTip(Me.lblPermType_005, "°F/°C, AM/PM/24HR, MM/DD/YY")
        Me.lblPermType_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_005.AutoSize = False
        Me.lblPermType_005.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_005.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblPermType_004
        '
        Me.lblPermType_004.Name = "lblPermType_004"
        Me.lblPermType_004.Size = New System.Drawing.Size(147, 17)
        Me.lblPermType_004.Location = New System.Drawing.Point(80, 139)
        Me.lblPermType_004.Caption = "Enable/disable the alarm"
        Me.lblPermType_004.TabIndex = 29
        Me.lblPermType_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_004.AutoSize = False
        Me.lblPermType_004.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_004.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblPermType_003
        '
        Me.lblPermType_003.Name = "lblPermType_003"
        Me.lblPermType_003.Size = New System.Drawing.Size(147, 17)
        Me.lblPermType_003.Location = New System.Drawing.Point(80, 114)
        Me.lblPermType_003.Caption = "Set alarm volume"
        Me.lblPermType_003.TabIndex = 27
        Me.lblPermType_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_003.AutoSize = False
        Me.lblPermType_003.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_003.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblPermType_002
        '
        Me.lblPermType_002.Name = "lblPermType_002"
        Me.lblPermType_002.Size = New System.Drawing.Size(147, 17)
        Me.lblPermType_002.Location = New System.Drawing.Point(80, 90)
        Me.lblPermType_002.Caption = "Mute the alarm"
        Me.lblPermType_002.TabIndex = 25
        Me.lblPermType_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_002.AutoSize = False
        Me.lblPermType_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblPermType_001
        '
        Me.lblPermType_001.Name = "lblPermType_001"
        Me.lblPermType_001.Size = New System.Drawing.Size(147, 17)
        Me.lblPermType_001.Location = New System.Drawing.Point(80, 66)
        Me.lblPermType_001.Caption = "Set upper/lower alarm limits"
        Me.lblPermType_001.TabIndex = 23
        Me.lblPermType_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_001.AutoSize = False
        Me.lblPermType_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblPermType_000
        '
        Me.lblPermType_000.Name = "lblPermType_000"
        Me.lblPermType_000.Size = New System.Drawing.Size(147, 17)
        Me.lblPermType_000.Location = New System.Drawing.Point(80, 42)
        Me.lblPermType_000.Caption = "Reset Min/Max observations"
        Me.lblPermType_000.TabIndex = 21
        Me.lblPermType_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermType_000.AutoSize = False
        Me.lblPermType_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblPermType_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'FraLoggingFrequency
        '
        Me.FraLoggingFrequency.Name = "FraLoggingFrequency"
        Me.FraLoggingFrequency.Size = New System.Drawing.Size(189, 85)
        Me.FraLoggingFrequency.Location = New System.Drawing.Point(10, 392)
        Me.FraLoggingFrequency.Caption = "Logging Frequency"
        Me.FraLoggingFrequency.TabIndex = 2
        Me.FraLoggingFrequency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraLoggingFrequency.BackColor = System.Drawing.SystemColors.Control
        Me.FraLoggingFrequency.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtLogfOutMM
        '
        Me.txtLogfOutMM.Name = "txtLogfOutMM"
        Me.txtLogfOutMM.Size = New System.Drawing.Size(24, 19)
        Me.txtLogfOutMM.Location = New System.Drawing.Point(134, 56)
        Me.txtLogfOutMM.Alignment = CType(1, DorteTia.VB6Library.VBRUN.AlignmentConstants)
        Me.txtLogfOutMM.MaxLength = 2
        Me.txtLogfOutMM.TabIndex = 48
        Me.txtLogfOutMM.Text = "1"
        Me.txtLogfOutMM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtLogfInMM
        '
        Me.txtLogfInMM.Name = "txtLogfInMM"
        Me.txtLogfInMM.Size = New System.Drawing.Size(24, 19)
        Me.txtLogfInMM.Location = New System.Drawing.Point(134, 30)
        Me.txtLogfInMM.Alignment = CType(1, DorteTia.VB6Library.VBRUN.AlignmentConstants)
        Me.txtLogfInMM.MaxLength = 2
        Me.txtLogfInMM.TabIndex = 47
        Me.txtLogfInMM.Text = "2"
        Me.txtLogfInMM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtLogfInHH
        '
        Me.txtLogfInHH.Name = "txtLogfInHH"
        Me.txtLogfInHH.Size = New System.Drawing.Size(24, 19)
        Me.txtLogfInHH.Location = New System.Drawing.Point(104, 30)
        Me.txtLogfInHH.Alignment = CType(1, DorteTia.VB6Library.VBRUN.AlignmentConstants)
        Me.txtLogfInHH.MaxLength = 2
        Me.txtLogfInHH.TabIndex = 4
        Me.txtLogfInHH.Text = "2"
        Me.txtLogfInHH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtLogfOutHH
        '
        Me.txtLogfOutHH.Name = "txtLogfOutHH"
        Me.txtLogfOutHH.Size = New System.Drawing.Size(24, 19)
        Me.txtLogfOutHH.Location = New System.Drawing.Point(104, 56)
        Me.txtLogfOutHH.Alignment = CType(1, DorteTia.VB6Library.VBRUN.AlignmentConstants)
        Me.txtLogfOutHH.MaxLength = 2
        Me.txtLogfOutHH.TabIndex = 3
        Me.txtLogfOutHH.Text = "1"
        Me.txtLogfOutHH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label11
        '
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 17)
        Me.Label11.Location = New System.Drawing.Point(115, 12)
        Me.Label11.Caption = "hh : mm"
        Me.Label11.TabIndex = 49
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.AutoSize = False
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label10_001
        '
        Me.Label10_001.Name = "Label10_001"
        Me.Label10_001.Size = New System.Drawing.Size(2, 17)
        Me.Label10_001.Location = New System.Drawing.Point(130, 58)
        Me.Label10_001.Caption = ":"
        Me.Label10_001.TabIndex = 46
        Me.Label10_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10_001.AutoSize = False
        Me.Label10_001.BackColor = System.Drawing.SystemColors.Control
        Me.Label10_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label10_000
        '
        Me.Label10_000.Name = "Label10_000"
        Me.Label10_000.Size = New System.Drawing.Size(2, 17)
        Me.Label10_000.Location = New System.Drawing.Point(130, 32)
        Me.Label10_000.Caption = ":"
        Me.Label10_000.TabIndex = 45
        Me.Label10_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10_000.AutoSize = False
        Me.Label10_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label10_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblWhenIn
        '
        Me.lblWhenIn.Name = "lblWhenIn"
        Me.lblWhenIn.Size = New System.Drawing.Size(81, 17)
        Me.lblWhenIn.Location = New System.Drawing.Point(8, 32)
        Me.lblWhenIn.Caption = "When in range"
        Me.lblWhenIn.TabIndex = 6
        Me.lblWhenIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhenIn.AutoSize = False
        Me.lblWhenIn.BackColor = System.Drawing.SystemColors.Control
        Me.lblWhenIn.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblWhenOut
        '
        Me.lblWhenOut.Name = "lblWhenOut"
        Me.lblWhenOut.Size = New System.Drawing.Size(89, 17)
        Me.lblWhenOut.Location = New System.Drawing.Point(8, 58)
        Me.lblWhenOut.Caption = "When out of range"
        Me.lblWhenOut.TabIndex = 5
        Me.lblWhenOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhenOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWhenOut.AutoSize = False
        Me.lblWhenOut.BackColor = System.Drawing.SystemColors.Control
        Me.lblWhenOut.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(65, 25)
        Me.cmdOK.Location = New System.Drawing.Point(206, 400)
        Me.cmdOK.Caption = "Save"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraMinMax
        '
        Me.fraMinMax.Name = "fraMinMax"
        Me.fraMinMax.Size = New System.Drawing.Size(257, 95)
        Me.fraMinMax.Location = New System.Drawing.Point(10, 268)
        Me.fraMinMax.TabIndex = 8
        Me.fraMinMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMinMax.BackColor = System.Drawing.SystemColors.Control
        Me.fraMinMax.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtMin
        '
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(41, 19)
        Me.txtMin.Location = New System.Drawing.Point(74, 20)
        Me.txtMin.MaxLength = 6
        Me.txtMin.TabIndex = 13
        Me.txtMin.Text = "0"
        Me.txtMin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtMax
        '
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(41, 19)
        Me.txtMax.Location = New System.Drawing.Point(198, 20)
        Me.txtMax.MaxLength = 6
        Me.txtMax.TabIndex = 12
        Me.txtMax.Text = "5"
        Me.txtMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtAlDelay
        '
        Me.txtAlDelay.Name = "txtAlDelay"
        Me.txtAlDelay.Size = New System.Drawing.Size(41, 19)
        Me.txtAlDelay.Location = New System.Drawing.Point(74, 44)
        Me.txtAlDelay.MaxLength = 2
        Me.txtAlDelay.TabIndex = 11
        Me.txtAlDelay.Text = "1"
        Me.txtAlDelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtAlTime
        '
        Me.txtAlTime.Name = "txtAlTime"
        Me.txtAlTime.Size = New System.Drawing.Size(41, 19)
        Me.txtAlTime.Location = New System.Drawing.Point(198, 44)
        Me.txtAlTime.MaxLength = 2
        Me.txtAlTime.TabIndex = 10
        Me.txtAlTime.Text = "1"
        Me.txtAlTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmbAlVolume
        '
        Me.cmbAlVolume.Name = "cmbAlVolume"
        Me.cmbAlVolume.Size = New System.Drawing.Size(97, 21)
        Me.cmbAlVolume.Location = New System.Drawing.Point(74, 68)
        Me.cmbAlVolume.Style = CType(2, DorteTia.VB6Library.VBRUN.ComboBoxConstants)
        Me.cmbAlVolume.TabIndex = 9
        Me.cmbAlVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAlVolume.ItemDataValues = "Off\r0\rSoft\r0\rMed\r0\rLoud\r0"
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 17)
        Me.Label1.Location = New System.Drawing.Point(20, 22)
        Me.Label1.Caption = "Low Limit"
        Me.Label1.TabIndex = 18
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.AutoSize = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.Location = New System.Drawing.Point(144, 20)
        Me.Label2.Caption = "High Limit"
        Me.Label2.TabIndex = 17
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.AutoSize = False
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 17)
        Me.Label6.Location = New System.Drawing.Point(10, 46)
        Me.Label6.Caption = "Alarm Delay*"
        Me.Label6.TabIndex = 16
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.AutoSize = False
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 17)
        Me.Label3.Location = New System.Drawing.Point(136, 46)
        Me.Label3.Caption = "Alarm Time*"
        Me.Label3.TabIndex = 15
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.AutoSize = False
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 17)
        Me.Label4.Location = New System.Drawing.Point(32, 72)
        Me.Label4.Caption = "Volume"
        Me.Label4.TabIndex = 14
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.AutoSize = False
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label9
        '
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(257, 17)
        Me.Label9.Location = New System.Drawing.Point(10, 368)
        Me.Label9.Alignment = CType(2, DorteTia.VB6Library.VBRUN.AlignmentConstants)
        Me.Label9.Caption = "*Alarm times are expressed in minutes."
        Me.Label9.TabIndex = 19
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.AutoSize = False
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label7
        '
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(157, 17)
        Me.Label7.Location = New System.Drawing.Point(32, 16)
        Me.Label7.Caption = "Temperature Locks"
        Me.Label7.TabIndex = 33
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.AutoSize = False
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'elock3Options
        '
        Me.Name = "elock3Options"
        Me.BorderStyle = CType(1, DorteTia.VB6Library.VBRUN.FormBorderStyleConstants)
        Me.Caption = "Temperature Lock Options"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = CType(2, DorteTia.VB6Library.VBRUN.StartUpPositionConstants)
        Me.ShowInTaskbar = False
        Me.Location = New System.Drawing.Point(0, -3)
        Me.ClientSize = New System.Drawing.Size(535, 513)
        Me.Controls.Add(Me.cmdTempGraph)
        Me.Controls.Add(Me.lstLocks)
        Me.Controls.Add(Me.fraHider)
        Me.fraHider.Controls.Add(Me.cmdClose)
        Me.fraHider.Controls.Add(Me.fraUnits)
        Me.fraUnits.Controls.Add(Me.optC)
        Me.fraUnits.Controls.Add(Me.optF)
        Me.fraHider.Controls.Add(Me.chkAlarm)
        Me.fraHider.Controls.Add(Me.fraPermission)
        Me.fraPermission.Controls.Add(Me.txtSL_006)
        Me.fraPermission.Controls.Add(Me.chkSU_000)
        Me.fraPermission.Controls.Add(Me.txtSL_005)
        Me.fraPermission.Controls.Add(Me.txtSL_004)
        Me.fraPermission.Controls.Add(Me.txtSL_003)
        Me.fraPermission.Controls.Add(Me.txtSL_002)
        Me.fraPermission.Controls.Add(Me.txtSL_001)
        Me.fraPermission.Controls.Add(Me.txtSL_000)
        Me.fraPermission.Controls.Add(Me.lblPermType_006)
        Me.fraPermission.Controls.Add(Me.Label8)
        Me.fraPermission.Controls.Add(Me.Label5)
        Me.fraPermission.Controls.Add(Me.lblPermType_005)
        Me.fraPermission.Controls.Add(Me.lblPermType_004)
        Me.fraPermission.Controls.Add(Me.lblPermType_003)
        Me.fraPermission.Controls.Add(Me.lblPermType_002)
        Me.fraPermission.Controls.Add(Me.lblPermType_001)
        Me.fraPermission.Controls.Add(Me.lblPermType_000)
        Me.fraHider.Controls.Add(Me.FraLoggingFrequency)
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfOutMM)
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfInMM)
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfInHH)
        Me.FraLoggingFrequency.Controls.Add(Me.txtLogfOutHH)
        Me.FraLoggingFrequency.Controls.Add(Me.Label11)
        Me.FraLoggingFrequency.Controls.Add(Me.Label10_001)
        Me.FraLoggingFrequency.Controls.Add(Me.Label10_000)
        Me.FraLoggingFrequency.Controls.Add(Me.lblWhenIn)
        Me.FraLoggingFrequency.Controls.Add(Me.lblWhenOut)
        Me.fraHider.Controls.Add(Me.cmdOK)
        Me.fraHider.Controls.Add(Me.fraMinMax)
        Me.fraMinMax.Controls.Add(Me.txtMin)
        Me.fraMinMax.Controls.Add(Me.txtMax)
        Me.fraMinMax.Controls.Add(Me.txtAlDelay)
        Me.fraMinMax.Controls.Add(Me.txtAlTime)
        Me.fraMinMax.Controls.Add(Me.cmbAlVolume)
        Me.fraMinMax.Controls.Add(Me.Label1)
        Me.fraMinMax.Controls.Add(Me.Label2)
        Me.fraMinMax.Controls.Add(Me.Label6)
        Me.fraMinMax.Controls.Add(Me.Label3)
        Me.fraMinMax.Controls.Add(Me.Label4)
        Me.fraHider.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.fraHider.ResumeLayout(False)
        Me.fraUnits.ResumeLayout(False)
        Me.fraPermission.ResumeLayout(False)
        Me.FraLoggingFrequency.ResumeLayout(False)
        Me.fraMinMax.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    Public WithEvents cmdTempGraph As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lstLocks As DorteTia.VB6Library.VB6ListBox
    Public WithEvents fraHider As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraUnits As DorteTia.VB6Library.VB6Frame
    Public WithEvents optC As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents optF As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents chkAlarm As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents fraPermission As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtSL_006 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkSU_000 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtSL_005 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_004 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_003 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtSL_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblPermType_006 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label5 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPermType_005 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPermType_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPermType_003 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPermType_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPermType_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblPermType_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents FraLoggingFrequency As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtLogfOutMM As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLogfInMM As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLogfInHH As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLogfOutHH As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label11 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label10_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label10_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblWhenIn As DorteTia.VB6Library.VB6Label
    Public WithEvents lblWhenOut As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraMinMax As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtMin As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtMax As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlDelay As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtAlTime As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmbAlVolume As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label7 As DorteTia.VB6Library.VB6Label
End Class
