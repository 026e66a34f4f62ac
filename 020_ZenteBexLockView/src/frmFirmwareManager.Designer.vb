<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFirmwareManager
    Inherits DorteTia.VB6Library.VB6Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents cmbLocktype As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents cmdExit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents Frame2 As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtNameSN As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Option1_000 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents Option1_001 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents Option1_002 As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents lblOpt_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblOpt_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblOpt_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents Frame2_ShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents Line1_000 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Line1_001 As DorteTia.VBPowerPack.VB6LinePP
    Public WithEvents Frame1 As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtFirmwareType As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdFileSelect As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtFileName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtFirmwareDate As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Frame3 As DorteTia.VB6Library.VB6Frame
    Public WithEvents lblCurrStat As DorteTia.VB6Library.VB6Label
    Public WithEvents Label6_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblCurrFD As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdCommit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cdlgFile As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents lblLockType As DorteTia.VB6Library.VB6Label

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFirmwareManager))
        Me.cmbLocktype = New DorteTia.VB6Library.VB6ComboBox()
        Me.cmdExit = New DorteTia.VB6Library.VB6CommandButton()
        Me.Frame2 = New DorteTia.VB6Library.VB6Frame()
        Me.txtNameSN = New DorteTia.VB6Library.VB6TextBox()
        Me.Option1_000 = New DorteTia.VB6Library.VB6OptionButton()
        Me.Option1_001 = New DorteTia.VB6Library.VB6OptionButton()
        Me.Option1_002 = New DorteTia.VB6Library.VB6OptionButton()
        Me.lblOpt_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblOpt_002 = New DorteTia.VB6Library.VB6Label()
        Me.lblOpt_000 = New DorteTia.VB6Library.VB6Label()
        Me.Frame2_ShapeContainer = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.Line1_000 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Line1_001 = New DorteTia.VBPowerPack.VB6LinePP()
        Me.Frame1 = New DorteTia.VB6Library.VB6Frame()
        Me.txtFirmwareType = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdFileSelect = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtFileName = New DorteTia.VB6Library.VB6TextBox()
        Me.txtFirmwareDate = New DorteTia.VB6Library.VB6TextBox()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Frame3 = New DorteTia.VB6Library.VB6Frame()
        Me.lblCurrStat = New DorteTia.VB6Library.VB6Label()
        Me.Label6_000 = New DorteTia.VB6Library.VB6Label()
        Me.lblCurrFD = New DorteTia.VB6Library.VB6Label()
        Me.cmdCommit = New DorteTia.VB6Library.VB6CommandButton()
        Me.cdlgFile = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.lblLockType = New DorteTia.VB6Library.VB6Label()
        Me.Frame2.SuspendLayout()
        Me.Frame2_ShapeContainer.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbLocktype
        '
        Me.cmbLocktype.Name = "cmbLocktype"
        Me.cmbLocktype.Size = New System.Drawing.Size(149, 21)
        Me.cmbLocktype.Location = New System.Drawing.Point(172, 4)
        Me.cmbLocktype.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbLocktype.TabIndex = 21
        Me.cmbLocktype.Visible = False
        Me.cmbLocktype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdExit
        '
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdExit.Size = New System.Drawing.Size(97, 33)
        Me.cmdExit.Location = New System.Drawing.Point(260, 408)
        Me.cmdExit.Caption = "Exit"
        Me.cmdExit.TabIndex = 18
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Frame2
        '
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(447, 185)
        Me.Frame2.Location = New System.Drawing.Point(10, 210)
        Me.Frame2.Caption = "Lock Update Options"
        Me.Frame2.TabIndex = 10
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtNameSN
        '
        Me.txtNameSN.Name = "txtNameSN"
        Me.txtNameSN.Size = New System.Drawing.Size(331, 19)
        Me.txtNameSN.Location = New System.Drawing.Point(54, 154)
        Me.txtNameSN.TabIndex = 14
        Me.txtNameSN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Option1_000
        '
        Me.Option1_000.Name = "Option1_000"
        Me.Option1_000.Size = New System.Drawing.Size(17, 15)
        Me.Option1_000.Location = New System.Drawing.Point(38, 30)
        Me.Option1_000.TabIndex = 13
        Me.Option1_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_000.TabStop = True
        Me.Option1_000.BackColor = System.Drawing.SystemColors.Control
        Me.Option1_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Option1_001
        '
        Me.Option1_001.Name = "Option1_001"
        Me.Option1_001.Size = New System.Drawing.Size(17, 15)
        Me.Option1_001.Location = New System.Drawing.Point(38, 74)
        Me.Option1_001.TabIndex = 12
        Me.Option1_001.Value = True
        Me.Option1_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_001.TabStop = True
        Me.Option1_001.BackColor = System.Drawing.SystemColors.Control
        Me.Option1_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Option1_002
        '
        Me.Option1_002.Name = "Option1_002"
        Me.Option1_002.Size = New System.Drawing.Size(17, 15)
        Me.Option1_002.Location = New System.Drawing.Point(38, 118)
        Me.Option1_002.TabIndex = 11
        Me.Option1_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1_002.TabStop = True
        Me.Option1_002.BackColor = System.Drawing.SystemColors.Control
        Me.Option1_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblOpt_001
        '
        Me.lblOpt_001.Name = "lblOpt_001"
        Me.lblOpt_001.Size = New System.Drawing.Size(345, 15)
        Me.lblOpt_001.Location = New System.Drawing.Point(78, 74)
        Me.lblOpt_001.Caption = "ALL locks will be updated with the firmware selected above."
        Me.lblOpt_001.TabIndex = 17
        Me.lblOpt_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpt_001.AutoSize = False
        Me.lblOpt_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpt_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblOpt_002
        '
        Me.lblOpt_002.Name = "lblOpt_002"
        Me.lblOpt_002.Size = New System.Drawing.Size(291, 25)
        Me.lblOpt_002.Location = New System.Drawing.Point(78, 118)
        Me.lblOpt_002.Caption = "ONE CONNECTED lock (listed below) will be updated with the firmware selected above."
        Me.lblOpt_002.TabIndex = 16
        Me.lblOpt_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpt_002.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOpt_002.AutoSize = False
        Me.lblOpt_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpt_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblOpt_000
        '
        Me.lblOpt_000.Name = "lblOpt_000"
        Me.lblOpt_000.Size = New System.Drawing.Size(345, 15)
        Me.lblOpt_000.Location = New System.Drawing.Point(78, 28)
        Me.lblOpt_000.Caption = "HALT lock updates to selected firmware."
        Me.lblOpt_000.TabIndex = 15
        Me.lblOpt_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpt_000.AutoSize = False
        Me.lblOpt_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpt_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Frame2_ShapeContainer
        '
        Me.Frame2_ShapeContainer.Name = "Frame2_ShapeContainer"
        Me.Frame2_ShapeContainer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Line1_000
        '
        Me.Line1_000.Name = "Line1_000"
        Me.Line1_000.X1_ = 16
        Me.Line1_000.X2_ = 436
        Me.Line1_000.Y1_ = 89
        Me.Line1_000.Y2_ = 89
        Me.Frame2_ShapeContainer.Location = New System.Drawing.Point(3, 3)
        Me.Frame2_ShapeContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.Frame2_ShapeContainer.Size = New System.Drawing.Size(2048, 2048)
        Me.Frame2_ShapeContainer.TabStop = False
        Me.Frame2_ShapeContainer.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line1_000, Me.Line1_001})
        '
        'Line1_001
        '
        Me.Line1_001.Name = "Line1_001"
        Me.Line1_001.X1_ = 16
        Me.Line1_001.X2_ = 436
        Me.Line1_001.Y1_ = 43
        Me.Line1_001.Y2_ = 43
        '
        'Frame1
        '
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(447, 113)
        Me.Frame1.Location = New System.Drawing.Point(10, 88)
        Me.Frame1.Caption = "Firmware File Selection"
        Me.Frame1.TabIndex = 4
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtFirmwareType
        '
        Me.txtFirmwareType.Name = "txtFirmwareType"
        Me.txtFirmwareType.Size = New System.Drawing.Size(107, 19)
        Me.txtFirmwareType.Location = New System.Drawing.Point(242, 84)
        Me.txtFirmwareType.ReadOnly = True
        Me.txtFirmwareType.TabIndex = 22
        Me.txtFirmwareType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdFileSelect
        '
        Me.cmdFileSelect.Name = "cmdFileSelect"
        Me.cmdFileSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFileSelect.Size = New System.Drawing.Size(63, 23)
        Me.cmdFileSelect.Location = New System.Drawing.Point(346, 34)
        Me.cmdFileSelect.Caption = "Browse..."
        Me.cmdFileSelect.TabIndex = 7
        Me.cmdFileSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFileSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFileSelect.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtFileName
        '
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(317, 19)
        Me.txtFileName.Location = New System.Drawing.Point(18, 38)
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.TabIndex = 6
        Me.txtFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtFirmwareDate
        '
        Me.txtFirmwareDate.Name = "txtFirmwareDate"
        Me.txtFirmwareDate.Size = New System.Drawing.Size(217, 19)
        Me.txtFirmwareDate.Location = New System.Drawing.Point(20, 84)
        Me.txtFirmwareDate.ReadOnly = True
        Me.txtFirmwareDate.TabIndex = 5
        Me.txtFirmwareDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.Location = New System.Drawing.Point(246, 68)
        Me.Label3.Caption = "Type:"
        Me.Label3.TabIndex = 23
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.AutoSize = False
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 13)
        Me.Label1.Location = New System.Drawing.Point(22, 22)
        Me.Label1.Caption = "Firmware File Name:"
        Me.Label1.TabIndex = 9
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.AutoSize = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 13)
        Me.Label2.Location = New System.Drawing.Point(24, 68)
        Me.Label2.Caption = "Firmware Date:"
        Me.Label2.TabIndex = 8
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.AutoSize = False
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'Frame3
        '
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(449, 51)
        Me.Frame3.Location = New System.Drawing.Point(10, 28)
        Me.Frame3.Caption = "Current Status"
        Me.Frame3.TabIndex = 1
        Me.Frame3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblCurrStat
        '
        Me.lblCurrStat.Name = "lblCurrStat"
        Me.lblCurrStat.Size = New System.Drawing.Size(69, 17)
        Me.lblCurrStat.Location = New System.Drawing.Point(372, 22)
        Me.lblCurrStat.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat
        Me.lblCurrStat.BackColor = System.Drawing.SystemColors.Window
        Me.lblCurrStat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCurrStat.TabIndex = 19
        Me.lblCurrStat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrStat.AutoSize = False
        '
        'Label6_000
        '
        Me.Label6_000.Name = "Label6_000"
        Me.Label6_000.Size = New System.Drawing.Size(137, 17)
        Me.Label6_000.Location = New System.Drawing.Point(6, 22)
        Me.Label6_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.Label6_000.Caption = "Most recent firmware in use:"
        Me.Label6_000.TabIndex = 3
        Me.Label6_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6_000.AutoSize = True
        Me.Label6_000.BackColor = System.Drawing.SystemColors.Control
        Me.Label6_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblCurrFD
        '
        Me.lblCurrFD.Name = "lblCurrFD"
        Me.lblCurrFD.Size = New System.Drawing.Size(217, 17)
        Me.lblCurrFD.Location = New System.Drawing.Point(150, 22)
        Me.lblCurrFD.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat
        Me.lblCurrFD.BackColor = System.Drawing.SystemColors.Window
        Me.lblCurrFD.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCurrFD.TabIndex = 2
        Me.lblCurrFD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrFD.AutoSize = False
        '
        'cmdCommit
        '
        Me.cmdCommit.Name = "cmdCommit"
        Me.cmdCommit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCommit.Size = New System.Drawing.Size(121, 35)
        Me.cmdCommit.Location = New System.Drawing.Point(90, 406)
        Me.cmdCommit.Caption = "C&ommit the Update Option"
        Me.cmdCommit.TabIndex = 0
        Me.cmdCommit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCommit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCommit.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cdlgFile
        '
        Me.cdlgFile.Name = "cdlgFile"
        Me.cdlgFile.ParentForm = Me
        Me.cdlgFile.Name6 = "cdlgFile"
        '
        'lblLockType
        '
        Me.lblLockType.Name = "lblLockType"
        Me.lblLockType.Size = New System.Drawing.Size(85, 17)
        Me.lblLockType.Location = New System.Drawing.Point(80, 8)
        Me.lblLockType.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblLockType.Caption = "FirmwareType:"
        Me.lblLockType.TabIndex = 20
        Me.lblLockType.Visible = False
        Me.lblLockType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockType.AutoSize = False
        Me.lblLockType.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockType.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmFirmwareManager
        '
        Me.Name = "frmFirmwareManager"
        Me.Caption = "Firmware Manager"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
        Me.ShowInTaskbar = False
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.ClientSize = New System.Drawing.Size(468, 456)
        Me.Controls.Add(Me.cmbLocktype)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.Frame2)
        Me.Frame2.Controls.Add(Me.txtNameSN)
        Me.Frame2.Controls.Add(Me.Option1_000)
        Me.Frame2.Controls.Add(Me.Option1_001)
        Me.Frame2.Controls.Add(Me.Option1_002)
        Me.Frame2.Controls.Add(Me.lblOpt_001)
        Me.Frame2.Controls.Add(Me.lblOpt_002)
        Me.Frame2.Controls.Add(Me.lblOpt_000)
        Me.Frame2.Controls.Add(Me.Frame2_ShapeContainer)
        Me.Controls.Add(Me.Frame1)
        Me.Frame1.Controls.Add(Me.txtFirmwareType)
        Me.Frame1.Controls.Add(Me.cmdFileSelect)
        Me.Frame1.Controls.Add(Me.txtFileName)
        Me.Frame1.Controls.Add(Me.txtFirmwareDate)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Frame3)
        Me.Frame3.Controls.Add(Me.lblCurrStat)
        Me.Frame3.Controls.Add(Me.Label6_000)
        Me.Frame3.Controls.Add(Me.lblCurrFD)
        Me.Controls.Add(Me.cmdCommit)
        Me.Controls.Add(Me.lblLockType)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2_ShapeContainer.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
