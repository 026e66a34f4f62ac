<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManufNetwMod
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
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents optEthernet As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents optWireless As DorteTia.VB6Library.VB6OptionButton
	Public WithEvents chkTwice As DorteTia.VB6Library.VB6CheckBox
	Public WithEvents CancelButton_RENAMED As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdContinue As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmManufNetwMod))
		Me.optEthernet = New DorteTia.VB6Library.VB6OptionButton()
		Me.optWireless = New DorteTia.VB6Library.VB6OptionButton()
		Me.chkTwice = New DorteTia.VB6Library.VB6CheckBox()
		Me.CancelButton_RENAMED = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdContinue = New DorteTia.VB6Library.VB6CommandButton()
		Me.Label2 = New DorteTia.VB6Library.VB6Label()
		Me.Label1 = New DorteTia.VB6Library.VB6Label()
		Me.SuspendLayout()
		'
		'optEthernet
		'
		Me.optEthernet.Name = "optEthernet"
		Me.optEthernet.Size = New System.Drawing.Size(101, 17)
		Me.optEthernet.Location = New System.Drawing.Point(140, 146)
		Me.optEthernet.Caption = "Ethernet"
		Me.optEthernet.TabIndex = 6
		Me.optEthernet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optEthernet.TabStop = True
		Me.optEthernet.BackColor = System.Drawing.SystemColors.Control
		Me.optEthernet.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'optWireless
		'
		Me.optWireless.Name = "optWireless"
		Me.optWireless.Size = New System.Drawing.Size(101, 17)
		Me.optWireless.Location = New System.Drawing.Point(142, 118)
		Me.optWireless.Caption = "Wireless"
		Me.optWireless.TabIndex = 5
		Me.optWireless.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optWireless.TabStop = True
		Me.optWireless.BackColor = System.Drawing.SystemColors.Control
		Me.optWireless.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'chkTwice
		'
		Me.chkTwice.Name = "chkTwice"
		Me.chkTwice.Size = New System.Drawing.Size(147, 19)
		Me.chkTwice.Location = New System.Drawing.Point(132, 52)
		Me.chkTwice.Caption = "Yes - Program Twice"
		Me.chkTwice.TabIndex = 4
		Me.chkTwice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTwice.BackColor = System.Drawing.SystemColors.Control
		Me.chkTwice.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'CancelButton_RENAMED
		'
		Me.CancelButton_RENAMED.Name = "CancelButton_RENAMED"
		Me.CancelButton_RENAMED.Size = New System.Drawing.Size(81, 25)
		Me.CancelButton_RENAMED.Location = New System.Drawing.Point(306, 190)
		Me.CancelButton_RENAMED.Caption = "Cancel"
		Me.CancelButton_RENAMED.TabIndex = 1
		Me.CancelButton_RENAMED.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CancelButton_RENAMED.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton_RENAMED.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdContinue
		'
		Me.cmdContinue.Name = "cmdContinue"
		Me.cmdContinue.Size = New System.Drawing.Size(81, 25)
		Me.cmdContinue.Location = New System.Drawing.Point(167, 190)
		Me.cmdContinue.Caption = "Continue"
		Me.cmdContinue.TabIndex = 0
		Me.cmdContinue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdContinue.BackColor = System.Drawing.SystemColors.Control
		Me.cmdContinue.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'Label2
		'
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(373, 39)
		Me.Label2.Location = New System.Drawing.Point(16, 6)
		Me.Label2.Caption = "1) After testing, do you need to re-program the module with customer settings?"
		Me.Label2.TabIndex = 3
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.AutoSize = False
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'Label1
		'
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(373, 23)
		Me.Label1.Location = New System.Drawing.Point(12, 84)
		Me.Label1.Caption = "2) Select the type of module to be programmed:"
		Me.Label1.TabIndex = 2
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.AutoSize = False
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'frmManufNetwMod
		'
		Me.Name = "frmManufNetwMod"
		Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.FixedDialog
		Me.Caption = " LAN Module Test / Program"
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaxButton = False
		Me.MinButton = False
		Me.ShowInTaskbar = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.CenterScreen
		Me.Location = New System.Drawing.Point(181, 225)
		Me.ClientSize = New System.Drawing.Size(407, 225)
		Me.Controls.Add(optEthernet)
		Me.Controls.Add(optWireless)
		Me.Controls.Add(chkTwice)
		Me.Controls.Add(CancelButton_RENAMED)
		Me.Controls.Add(cmdContinue)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
