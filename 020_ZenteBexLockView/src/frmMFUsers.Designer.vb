<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMFUsers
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

    Public WithEvents txtDual_004 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtDual_003 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtDual_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtDual_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtDual_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkUser_004 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkUser_003 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkUser_002 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkUser_001 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkUser_000 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmbUser_004 As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtUser_004 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmbUser_003 As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtUser_003 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmbUser_002 As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtUser_002 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmbUser_001 As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtUser_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmbUser_000 As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtUser_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label8 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label7 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label5 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMFUsers))
        Me.txtDual_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtDual_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtDual_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtDual_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtDual_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.chkUser_004 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkUser_003 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkUser_002 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkUser_001 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkUser_000 = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmbUser_004 = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtUser_004 = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbUser_003 = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtUser_003 = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbUser_002 = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtUser_002 = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbUser_001 = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtUser_001 = New DorteTia.VB6Library.VB6TextBox()
        Me.cmbUser_000 = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtUser_000 = New DorteTia.VB6Library.VB6TextBox()
        Me.Label9 = New DorteTia.VB6Library.VB6Label()
        Me.Label8 = New DorteTia.VB6Library.VB6Label()
        Me.Label7 = New DorteTia.VB6Library.VB6Label()
        Me.Label6 = New DorteTia.VB6Library.VB6Label()
        Me.Label5 = New DorteTia.VB6Library.VB6Label()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'txtDual_004
        '
        Me.txtDual_004.Name = "txtDual_004"
        Me.txtDual_004.Size = New System.Drawing.Size(165, 21)
        Me.txtDual_004.Location = New System.Drawing.Point(356, 112)
        Me.txtDual_004.TabIndex = 29
        Me.txtDual_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtDual_003
        '
        Me.txtDual_003.Name = "txtDual_003"
        Me.txtDual_003.Size = New System.Drawing.Size(165, 21)
        Me.txtDual_003.Location = New System.Drawing.Point(356, 88)
        Me.txtDual_003.TabIndex = 28
        Me.txtDual_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtDual_002
        '
        Me.txtDual_002.Name = "txtDual_002"
        Me.txtDual_002.Size = New System.Drawing.Size(165, 21)
        Me.txtDual_002.Location = New System.Drawing.Point(356, 64)
        Me.txtDual_002.TabIndex = 27
        Me.txtDual_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtDual_001
        '
        Me.txtDual_001.Name = "txtDual_001"
        Me.txtDual_001.Size = New System.Drawing.Size(165, 21)
        Me.txtDual_001.Location = New System.Drawing.Point(356, 40)
        Me.txtDual_001.TabIndex = 26
        Me.txtDual_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtDual_000
        '
        Me.txtDual_000.Name = "txtDual_000"
        Me.txtDual_000.Size = New System.Drawing.Size(165, 21)
        Me.txtDual_000.Location = New System.Drawing.Point(356, 16)
        Me.txtDual_000.TabIndex = 25
        Me.txtDual_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'chkUser_004
        '
        Me.chkUser_004.Name = "chkUser_004"
        Me.chkUser_004.Size = New System.Drawing.Size(17, 17)
        Me.chkUser_004.Location = New System.Drawing.Point(538, 112)
        Me.chkUser_004.Caption = "Check1"
        Me.chkUser_004.TabIndex = 24
        Me.chkUser_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUser_004.BackColor = System.Drawing.SystemColors.Control
        Me.chkUser_004.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkUser_003
        '
        Me.chkUser_003.Name = "chkUser_003"
        Me.chkUser_003.Size = New System.Drawing.Size(17, 17)
        Me.chkUser_003.Location = New System.Drawing.Point(538, 88)
        Me.chkUser_003.Caption = "Check1"
        Me.chkUser_003.TabIndex = 23
        Me.chkUser_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUser_003.BackColor = System.Drawing.SystemColors.Control
        Me.chkUser_003.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkUser_002
        '
        Me.chkUser_002.Name = "chkUser_002"
        Me.chkUser_002.Size = New System.Drawing.Size(17, 17)
        Me.chkUser_002.Location = New System.Drawing.Point(538, 64)
        Me.chkUser_002.Caption = "Check1"
        Me.chkUser_002.TabIndex = 22
        Me.chkUser_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUser_002.BackColor = System.Drawing.SystemColors.Control
        Me.chkUser_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkUser_001
        '
        Me.chkUser_001.Name = "chkUser_001"
        Me.chkUser_001.Size = New System.Drawing.Size(17, 17)
        Me.chkUser_001.Location = New System.Drawing.Point(538, 40)
        Me.chkUser_001.Caption = "Check1"
        Me.chkUser_001.TabIndex = 21
        Me.chkUser_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUser_001.BackColor = System.Drawing.SystemColors.Control
        Me.chkUser_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkUser_000
        '
        Me.chkUser_000.Name = "chkUser_000"
        Me.chkUser_000.Size = New System.Drawing.Size(17, 17)
        Me.chkUser_000.Location = New System.Drawing.Point(538, 16)
        Me.chkUser_000.Caption = "Check1"
        Me.chkUser_000.TabIndex = 20
        Me.chkUser_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUser_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkUser_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 25)
        Me.cmdOK.Location = New System.Drawing.Point(196, 146)
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 18
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.Location = New System.Drawing.Point(316, 146)
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmbUser_004
        '
        Me.cmbUser_004.Name = "cmbUser_004"
        Me.cmbUser_004.Size = New System.Drawing.Size(89, 21)
        Me.cmbUser_004.Location = New System.Drawing.Point(264, 112)
        Me.cmbUser_004.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbUser_004.TabIndex = 14
        Me.cmbUser_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUser_004
        '
        Me.txtUser_004.Name = "txtUser_004"
        Me.txtUser_004.Size = New System.Drawing.Size(185, 21)
        Me.txtUser_004.Location = New System.Drawing.Point(72, 112)
        Me.txtUser_004.TabIndex = 12
        Me.txtUser_004.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmbUser_003
        '
        Me.cmbUser_003.Name = "cmbUser_003"
        Me.cmbUser_003.Size = New System.Drawing.Size(89, 21)
        Me.cmbUser_003.Location = New System.Drawing.Point(264, 88)
        Me.cmbUser_003.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbUser_003.TabIndex = 11
        Me.cmbUser_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUser_003
        '
        Me.txtUser_003.Name = "txtUser_003"
        Me.txtUser_003.Size = New System.Drawing.Size(185, 21)
        Me.txtUser_003.Location = New System.Drawing.Point(72, 88)
        Me.txtUser_003.TabIndex = 9
        Me.txtUser_003.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmbUser_002
        '
        Me.cmbUser_002.Name = "cmbUser_002"
        Me.cmbUser_002.Size = New System.Drawing.Size(89, 21)
        Me.cmbUser_002.Location = New System.Drawing.Point(264, 64)
        Me.cmbUser_002.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbUser_002.TabIndex = 8
        Me.cmbUser_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUser_002
        '
        Me.txtUser_002.Name = "txtUser_002"
        Me.txtUser_002.Size = New System.Drawing.Size(185, 21)
        Me.txtUser_002.Location = New System.Drawing.Point(72, 64)
        Me.txtUser_002.TabIndex = 6
        Me.txtUser_002.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmbUser_001
        '
        Me.cmbUser_001.Name = "cmbUser_001"
        Me.cmbUser_001.Size = New System.Drawing.Size(89, 21)
        Me.cmbUser_001.Location = New System.Drawing.Point(264, 40)
        Me.cmbUser_001.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbUser_001.TabIndex = 5
        Me.cmbUser_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUser_001
        '
        Me.txtUser_001.Name = "txtUser_001"
        Me.txtUser_001.Size = New System.Drawing.Size(185, 21)
        Me.txtUser_001.Location = New System.Drawing.Point(72, 40)
        Me.txtUser_001.TabIndex = 3
        Me.txtUser_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmbUser_000
        '
        Me.cmbUser_000.Name = "cmbUser_000"
        Me.cmbUser_000.Size = New System.Drawing.Size(89, 21)
        Me.cmbUser_000.Location = New System.Drawing.Point(264, 16)
        Me.cmbUser_000.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbUser_000.TabIndex = 2
        Me.cmbUser_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUser_000
        '
        Me.txtUser_000.Name = "txtUser_000"
        Me.txtUser_000.Size = New System.Drawing.Size(185, 21)
        Me.txtUser_000.Location = New System.Drawing.Point(72, 16)
        Me.txtUser_000.TabIndex = 0
        Me.txtUser_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label9
        '
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 15)
        Me.Label9.Location = New System.Drawing.Point(358, 2)
        Me.Label9.Caption = "Dual Pin:"
        Me.Label9.TabIndex = 30
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.AutoSize = False
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label8
        '
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 17)
        Me.Label8.Location = New System.Drawing.Point(514, 0)
        Me.Label8.Caption = "Supervisor:"
        Me.Label8.TabIndex = 19
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.AutoSize = False
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label7
        '
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 17)
        Me.Label7.Location = New System.Drawing.Point(266, 0)
        Me.Label7.Caption = "Type:"
        Me.Label7.TabIndex = 16
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.AutoSize = False
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 17)
        Me.Label6.Location = New System.Drawing.Point(72, 0)
        Me.Label6.Caption = "Cred:"
        Me.Label6.TabIndex = 15
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.AutoSize = False
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 17)
        Me.Label5.Location = New System.Drawing.Point(8, 112)
        Me.Label5.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label5.Caption = "User #5:"
        Me.Label5.TabIndex = 13
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.AutoSize = False
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 17)
        Me.Label4.Location = New System.Drawing.Point(8, 88)
        Me.Label4.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label4.Caption = "User #4:"
        Me.Label4.TabIndex = 10
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.AutoSize = False
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label2.Caption = "User #3:"
        Me.Label2.TabIndex = 7
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.AutoSize = False
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 17)
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label1.Caption = "User #2:"
        Me.Label1.TabIndex = 4
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.AutoSize = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 17)
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label3.Caption = "User #1:"
        Me.Label3.TabIndex = 1
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.AutoSize = False
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmMFUsers
        '
        Me.Name = "frmMFUsers"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDouble
        Me.Caption = "Users"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(0, -3)
        Me.ClientSize = New System.Drawing.Size(600, 184)
        Me.Controls.Add(Me.txtDual_004)
        Me.Controls.Add(Me.txtDual_003)
        Me.Controls.Add(Me.txtDual_002)
        Me.Controls.Add(Me.txtDual_001)
        Me.Controls.Add(Me.txtDual_000)
        Me.Controls.Add(Me.chkUser_004)
        Me.Controls.Add(Me.chkUser_003)
        Me.Controls.Add(Me.chkUser_002)
        Me.Controls.Add(Me.chkUser_001)
        Me.Controls.Add(Me.chkUser_000)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmbUser_004)
        Me.Controls.Add(Me.txtUser_004)
        Me.Controls.Add(Me.cmbUser_003)
        Me.Controls.Add(Me.txtUser_003)
        Me.Controls.Add(Me.cmbUser_002)
        Me.Controls.Add(Me.txtUser_002)
        Me.Controls.Add(Me.cmbUser_001)
        Me.Controls.Add(Me.txtUser_001)
        Me.Controls.Add(Me.cmbUser_000)
        Me.Controls.Add(Me.txtUser_000)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
