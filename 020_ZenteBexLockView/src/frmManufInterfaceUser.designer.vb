<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManufInterfaceUser
#Region "Windows Form Designer generated code "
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
	Public WithEvents cmdPrint As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
	Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents txtPassword2 As DorteTia.VB6Library.VB6TextBox
	Public WithEvents txtUserName As DorteTia.VB6Library.VB6TextBox
	Public WithEvents txtPassword1 As DorteTia.VB6Library.VB6TextBox
	Public WithEvents cmdAddUser As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdEditUser As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdDelUser As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents lstUsers As DorteTia.VB6Library.VB6ListBox
	Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label7 As DorteTia.VB6Library.VB6Label
	Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
	Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents framChangeUser As DorteTia.VB6Library.VB6Frame
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmManufInterfaceUser))
		Me.cmdPrint = New DorteTia.VB6Library.VB6CommandButton
		Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab
		Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.txtPassword2 = New DorteTia.VB6Library.VB6TextBox
		Me.txtUserName = New DorteTia.VB6Library.VB6TextBox
		Me.txtPassword1 = New DorteTia.VB6Library.VB6TextBox
		Me.cmdAddUser = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdEditUser = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdDelUser = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton
		Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton
		Me.lstUsers = New DorteTia.VB6Library.VB6ListBox
		Me.Label9 = New DorteTia.VB6Library.VB6Label
		Me.Label6 = New DorteTia.VB6Library.VB6Label
		Me.Label7 = New DorteTia.VB6Library.VB6Label
		Me.Label2 = New DorteTia.VB6Library.VB6Label
		Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton
		Me.framChangeUser = New DorteTia.VB6Library.VB6Frame
		Me.SSTab1.SuspendLayout()
		Me.SSTab1_TabPage0.SuspendLayout()
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdPrint
		'
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.Size = New System.Drawing.Size(25, 25)
		Me.cmdPrint.Location = New System.Drawing.Point(504, 224)
		Me.cmdPrint.Picture = CType(resources.GetObject("cmdPrint.Picture"), System.Drawing.Image)
		Me.cmdPrint.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
		Me.cmdPrint.TabIndex = 8
		Me.ToolTip1.SetToolTip(Me.cmdPrint, "Print Current Screen")
		Me.cmdPrint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'SSTab1
		'
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.Size = New System.Drawing.Size(639, 217)
		Me.SSTab1.Location = New System.Drawing.Point(0, 0)
		Me.SSTab1.TabIndex = 5
		Me.SSTab1.Tab = 0
		Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
		Me.SSTab1.Multiline = True
		Me.SSTab1.ShowToolTips = True
		Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
		'
		'SSTab1_TabPage0
		'
		Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
		Me.SSTab1_TabPage0.Text = "Administrator Editor"
		Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
		Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		'
		'txtPassword2
		'
		Me.txtPassword2.Name = "txtPassword2"
		Me.txtPassword2.Size = New System.Drawing.Size(153, 21)
		Me.txtPassword2.Location = New System.Drawing.Point(400, 104)
		Me.txtPassword2.Enabled = False
		Me.txtPassword2.ImeMode = System.Windows.Forms.ImeMode.Disable
		CType(Me.txtPassword2, System.Windows.Forms.TextBox).MaxLength = 14
		Me.txtPassword2.PasswordChar_ = "*"c
		Me.txtPassword2.TabIndex = 11
		Me.txtPassword2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		'
		'txtUserName
		'
		Me.txtUserName.Name = "txtUserName"
		Me.txtUserName.Size = New System.Drawing.Size(153, 21)
		Me.txtUserName.Location = New System.Drawing.Point(400, 44)
		Me.txtUserName.Enabled = False
		CType(Me.txtUserName, System.Windows.Forms.TextBox).MaxLength = 14
		Me.txtUserName.TabIndex = 9
		Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		'
		'txtPassword1
		'
		Me.txtPassword1.Name = "txtPassword1"
		Me.txtPassword1.Size = New System.Drawing.Size(153, 21)
		Me.txtPassword1.Location = New System.Drawing.Point(400, 76)
		Me.txtPassword1.Enabled = False
		Me.txtPassword1.ImeMode = System.Windows.Forms.ImeMode.Disable
		CType(Me.txtPassword1, System.Windows.Forms.TextBox).MaxLength = 14
		Me.txtPassword1.PasswordChar_ = "*"c
		Me.txtPassword1.TabIndex = 10
		Me.txtPassword1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		'
		'cmdAddUser
		'
		Me.cmdAddUser.Name = "cmdAddUser"
		Me.cmdAddUser.Size = New System.Drawing.Size(101, 33)
		Me.cmdAddUser.Location = New System.Drawing.Point(7, 32)
		Me.cmdAddUser.Caption = "Add Administrator "
		Me.cmdAddUser.TabIndex = 1
		Me.cmdAddUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddUser.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdAddUser.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddUser.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdEditUser
		'
		Me.cmdEditUser.Name = "cmdEditUser"
		Me.cmdEditUser.Size = New System.Drawing.Size(101, 33)
		Me.cmdEditUser.Location = New System.Drawing.Point(7, 80)
		Me.cmdEditUser.Caption = "Edit Administrator "
		Me.cmdEditUser.TabIndex = 2
		Me.cmdEditUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEditUser.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdEditUser.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEditUser.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdDelUser
		'
		Me.cmdDelUser.Name = "cmdDelUser"
		Me.cmdDelUser.Size = New System.Drawing.Size(101, 33)
		Me.cmdDelUser.Location = New System.Drawing.Point(7, 128)
		Me.cmdDelUser.Caption = "Delete Administrator "
		Me.cmdDelUser.TabIndex = 3
		Me.cmdDelUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelUser.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdDelUser.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelUser.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdOK
		'
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(57, 25)
		Me.cmdOK.Location = New System.Drawing.Point(560, 48)
		Me.cmdOK.Caption = "OK"
		Me.cmdOK.Enabled = False
		Me.cmdOK.TabIndex = 12
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdCancel
		'
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(560, 88)
		Me.cmdCancel.Caption = "Cancel"
		Me.cmdCancel.Enabled = False
		Me.cmdCancel.TabIndex = 14
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'lstUsers
		'
		Me.lstUsers.Name = "lstUsers"
		Me.lstUsers.Size = New System.Drawing.Size(153, 160)
		Me.lstUsers.Location = New System.Drawing.Point(112, 20)
		Me.lstUsers.TabIndex = 4
		CType(Me.lstUsers, System.Windows.Forms.ListBox).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(255, Byte))
		'
		'Label9
		'
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(125, 17)
		Me.Label9.Location = New System.Drawing.Point(272, 108)
		Me.Label9.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
		Me.Label9.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label9.Caption = "Repeat Password:"
		Me.Label9.TabIndex = 16
		Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.AutoSize = False
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'Label6
		'
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(125, 17)
		Me.Label6.Location = New System.Drawing.Point(272, 48)
		Me.Label6.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
		Me.Label6.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label6.Caption = "Administrator Name:"
		Me.Label6.TabIndex = 15
		Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.AutoSize = False
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'Label7
		'
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(101, 17)
		Me.Label7.Location = New System.Drawing.Point(296, 80)
		Me.Label7.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
		Me.Label7.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label7.Caption = "Password:"
		Me.Label7.TabIndex = 13
		Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.AutoSize = False
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'Label2
		'
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(153, 17)
		Me.Label2.Location = New System.Drawing.Point(112, 4)
		Me.Label2.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
		Me.Label2.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
		Me.Label2.Caption = "ADMINISTRATOR NAME"
		Me.Label2.TabIndex = 6
		Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.AutoSize = False
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdClose
		'
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(73, 25)
		Me.cmdClose.Location = New System.Drawing.Point(552, 224)
		Me.cmdClose.Caption = "Close"
		Me.cmdClose.TabIndex = 0
		Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'framChangeUser
		'
		Me.framChangeUser.Name = "framChangeUser"
		Me.framChangeUser.Size = New System.Drawing.Size(81, 17)
		Me.framChangeUser.Location = New System.Drawing.Point(352, 176)
		Me.framChangeUser.Caption = "Frame1"
		Me.framChangeUser.TabIndex = 7
		Me.framChangeUser.Visible = False
		Me.framChangeUser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.framChangeUser.BackColor = System.Drawing.SystemColors.Control
		Me.framChangeUser.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'frmManufInterfaceUser
		'
		Me.Name = "frmManufInterfaceUser"
		Me.Caption = "Administrator Editor"
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaxButton = False
		Me.MinButton = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpOwner
		Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Location = New System.Drawing.Point(-4, -7)
		Me.ClientSize = New System.Drawing.Size(638, 253)
		Me.Controls.Add(cmdPrint)
		Me.Controls.Add(SSTab1)
		Me.SSTab1.Controls.Add(SSTab1_TabPage0)
		Me.SSTab1_TabPage0.Controls.Add(txtPassword2)
		Me.SSTab1_TabPage0.Controls.Add(txtUserName)
		Me.SSTab1_TabPage0.Controls.Add(txtPassword1)
		Me.SSTab1_TabPage0.Controls.Add(cmdAddUser)
		Me.SSTab1_TabPage0.Controls.Add(cmdEditUser)
		Me.SSTab1_TabPage0.Controls.Add(cmdDelUser)
		Me.SSTab1_TabPage0.Controls.Add(cmdOK)
		Me.SSTab1_TabPage0.Controls.Add(cmdCancel)
		Me.SSTab1_TabPage0.Controls.Add(lstUsers)
		Me.SSTab1_TabPage0.Controls.Add(Label9)
		Me.SSTab1_TabPage0.Controls.Add(Label6)
		Me.SSTab1_TabPage0.Controls.Add(Label7)
		Me.SSTab1_TabPage0.Controls.Add(Label2)
		Me.Controls.Add(cmdClose)
		Me.Controls.Add(framChangeUser)
		CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab1.ResumeLayout(False)
		Me.SSTab1_TabPage0.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
