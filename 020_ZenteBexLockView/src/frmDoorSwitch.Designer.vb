<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDoorSwitch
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
		lbl8 = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lbl8_001, lbl8_000})
		Me.ObjectIsInitializing = False
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdExit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraDoorSwitch As DorteTia.VB6Library.VB6FrameNoBorder
    Public WithEvents fraAlarm As DorteTia.VB6Library.VB6Frame
    Public WithEvents cmbDoorVolume As DorteTia.VB6Library.VB6ComboBox
    Public WithEvents txtAjar As DorteTia.VB6Library.VB6TextBox
    Public WithEvents chkAjar As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkBreakin As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents lbl1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblDVol As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl8_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lbl8_000 As DorteTia.VB6Library.VB6Label
    Public lbl8 As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Public WithEvents chkAuxSwitch As DorteTia.VB6Library.VB6CheckBox
#End Region
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDoorSwitch))
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdExit = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraDoorSwitch = New DorteTia.VB6Library.VB6FrameNoBorder()
        Me.fraAlarm = New DorteTia.VB6Library.VB6Frame()
        Me.cmbDoorVolume = New DorteTia.VB6Library.VB6ComboBox()
        Me.txtAjar = New DorteTia.VB6Library.VB6TextBox()
        Me.chkAjar = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkBreakin = New DorteTia.VB6Library.VB6CheckBox()
        Me.lbl1 = New DorteTia.VB6Library.VB6Label()
        Me.lblDVol = New DorteTia.VB6Library.VB6Label()
        Me.lbl8_001 = New DorteTia.VB6Library.VB6Label()
        Me.lbl8_000 = New DorteTia.VB6Library.VB6Label()
        Me.chkAuxSwitch = New DorteTia.VB6Library.VB6CheckBox()
        Me.fraDoorSwitch.SuspendLayout()
        Me.fraAlarm.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(83, 29)
        Me.cmdOK.Location = New System.Drawing.Point(68, 234)
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdExit
        '
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(83, 29)
        Me.cmdExit.Location = New System.Drawing.Point(172, 234)
        Me.cmdExit.Caption = "Exit"
        Me.cmdExit.TabIndex = 8
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraDoorSwitch
        '
        Me.fraDoorSwitch.Name = "fraDoorSwitch"
        Me.fraDoorSwitch.Size = New System.Drawing.Size(305, 213)
        Me.fraDoorSwitch.Location = New System.Drawing.Point(8, 12)
        Me.fraDoorSwitch.TabIndex = 0
        Me.fraDoorSwitch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDoorSwitch.BackColor = System.Drawing.SystemColors.Control
        Me.fraDoorSwitch.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraAlarm
        '
        Me.fraAlarm.Name = "fraAlarm"
        Me.fraAlarm.Size = New System.Drawing.Size(257, 157)
        Me.fraAlarm.Location = New System.Drawing.Point(26, 40)
        Me.fraAlarm.Caption = "Alarm Configuration - Alarm for:"
        Me.fraAlarm.TabIndex = 2
        Me.fraAlarm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAlarm.BackColor = System.Drawing.SystemColors.Control
        Me.fraAlarm.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmbDoorVolume
        '
        Me.cmbDoorVolume.Name = "cmbDoorVolume"
        Me.cmbDoorVolume.Size = New System.Drawing.Size(131, 21)
        Me.cmbDoorVolume.Location = New System.Drawing.Point(114, 122)
        Me.cmbDoorVolume.Enabled = False
        Me.cmbDoorVolume.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cmbDoorVolume.TabIndex = 10
        Me.cmbDoorVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDoorVolume.ItemDataValues = "Off\r0\rSoft\r0\rMedium\r0\rLoud\r0"
        '
        'txtAjar
        '
        Me.txtAjar.Name = "txtAjar"
        Me.txtAjar.Size = New System.Drawing.Size(37, 19)
        Me.txtAjar.Location = New System.Drawing.Point(152, 88)
        Me.txtAjar.MaxLength = 5
        Me.txtAjar.TabIndex = 5
        Me.txtAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'chkAjar
        '
        Me.chkAjar.Name = "chkAjar"
        Me.chkAjar.Size = New System.Drawing.Size(207, 17)
        Me.chkAjar.Location = New System.Drawing.Point(12, 66)
        Me.chkAjar.Caption = "Door Ajar"
        Me.chkAjar.TabIndex = 4
        Me.chkAjar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAjar.BackColor = System.Drawing.SystemColors.Control
        Me.chkAjar.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkBreakin
        '
        Me.chkBreakin.Name = "chkBreakin"
        Me.chkBreakin.Size = New System.Drawing.Size(243, 17)
        Me.chkBreakin.Location = New System.Drawing.Point(12, 26)
        Me.chkBreakin.Caption = "Unauthorized Entry"
        Me.chkBreakin.TabIndex = 3
        Me.chkBreakin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBreakin.BackColor = System.Drawing.SystemColors.Control
        Me.chkBreakin.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lbl1
        '
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(199, 17)
        Me.lbl1.Location = New System.Drawing.Point(30, 42)
        Me.lbl1.Caption = "(valid credential required to reset alarm)"
        Me.lbl1.TabIndex = 12
        Me.lbl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.AutoSize = False
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblDVol
        '
        Me.lblDVol.Name = "lblDVol"
        Me.lblDVol.Size = New System.Drawing.Size(101, 13)
        Me.lblDVol.Location = New System.Drawing.Point(10, 126)
        Me.lblDVol.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblDVol.Caption = "Door Alarm Volume:"
        Me.lblDVol.Enabled = False
        Me.lblDVol.TabIndex = 11
        Me.lblDVol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDVol.AutoSize = False
        Me.lblDVol.BackColor = System.Drawing.SystemColors.Control
        Me.lblDVol.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lbl8_001
        '
        Me.lbl8_001.Name = "lbl8_001"
        Me.lbl8_001.Size = New System.Drawing.Size(51, 17)
        Me.lbl8_001.Location = New System.Drawing.Point(194, 90)
        Me.lbl8_001.Caption = "seconds"
        Me.lbl8_001.TabIndex = 7
        Me.lbl8_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl8_001.AutoSize = False
        Me.lbl8_001.BackColor = System.Drawing.SystemColors.Control
        Me.lbl8_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lbl8_000
        '
        Me.lbl8_000.Name = "lbl8_000"
        Me.lbl8_000.Size = New System.Drawing.Size(129, 17)
        Me.lbl8_000.Location = New System.Drawing.Point(16, 90)
        Me.lbl8_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lbl8_000.Caption = "Alarm if door is ajar for"
        Me.lbl8_000.TabIndex = 6
        Me.lbl8_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl8_000.AutoSize = False
        Me.lbl8_000.BackColor = System.Drawing.SystemColors.Control
        Me.lbl8_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkAuxSwitch
        '
        Me.chkAuxSwitch.Name = "chkAuxSwitch"
        Me.chkAuxSwitch.Size = New System.Drawing.Size(155, 17)
        Me.chkAuxSwitch.Location = New System.Drawing.Point(20, 18)
        Me.chkAuxSwitch.Caption = "Door Switch(es) Installed"
        Me.chkAuxSwitch.Enabled = False
        Me.chkAuxSwitch.TabIndex = 1
        Me.chkAuxSwitch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAuxSwitch.BackColor = System.Drawing.SystemColors.Control
        Me.chkAuxSwitch.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmDoorSwitch
        '
        Me.Name = "frmDoorSwitch"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.Caption = "Door Switch"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(323, 274)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdExit)
        Me.Controls.Add(fraDoorSwitch)
        Me.fraDoorSwitch.Controls.Add(fraAlarm)
        Me.fraAlarm.Controls.Add(cmbDoorVolume)
        Me.fraAlarm.Controls.Add(txtAjar)
        Me.fraAlarm.Controls.Add(chkAjar)
        Me.fraAlarm.Controls.Add(chkBreakin)
        Me.fraAlarm.Controls.Add(lbl1)
        Me.fraAlarm.Controls.Add(lblDVol)
        Me.fraAlarm.Controls.Add(lbl8_001)
        Me.fraAlarm.Controls.Add(lbl8_000)
        Me.fraDoorSwitch.Controls.Add(chkAuxSwitch)
        Me.fraDoorSwitch.ResumeLayout(False)
        Me.fraAlarm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
