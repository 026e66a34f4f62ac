<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecycleBinUser
  Inherits DorteTia.VB6Library.VB6Form
#Region "Windows Form Designer generated code "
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
	Public WithEvents txtCACRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents Timer1RB As DorteTia.VB6Library.VB6Timer
  Public WithEvents cmdCloseRB As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdRestoreRB As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdEmptyRB As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents cmdDeleteRB As DorteTia.VB6Library.VB6CommandButton
  Public WithEvents lstUserEditRB As DorteTia.VB6Library.VB6ListBox
  Public WithEvents txtUserNameRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtFullNameRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtCompanyRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtPushbuttonRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtBarcodeRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtMagstripeRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents txtProxCardRB As DorteTia.VB6Library.VB6TextBox
  Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label5 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label7 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label19 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label20 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label21 As DorteTia.VB6Library.VB6Label
  Public WithEvents Label22 As DorteTia.VB6Library.VB6Label
#End Region 
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRecycleBinUser))
    Me.txtCACRB = New DorteTia.VB6Library.VB6TextBox()
    Me.Timer1RB = New DorteTia.VB6Library.VB6Timer(Me.components)
    Me.cmdCloseRB = New DorteTia.VB6Library.VB6CommandButton()
    Me.cmdRestoreRB = New DorteTia.VB6Library.VB6CommandButton()
    Me.cmdEmptyRB = New DorteTia.VB6Library.VB6CommandButton()
    Me.cmdDeleteRB = New DorteTia.VB6Library.VB6CommandButton()
    Me.lstUserEditRB = New DorteTia.VB6Library.VB6ListBox()
    Me.txtUserNameRB = New DorteTia.VB6Library.VB6TextBox()
    Me.txtFullNameRB = New DorteTia.VB6Library.VB6TextBox()
    Me.txtCompanyRB = New DorteTia.VB6Library.VB6TextBox()
    Me.txtPushbuttonRB = New DorteTia.VB6Library.VB6TextBox()
    Me.txtBarcodeRB = New DorteTia.VB6Library.VB6TextBox()
    Me.txtMagstripeRB = New DorteTia.VB6Library.VB6TextBox()
    Me.txtProxCardRB = New DorteTia.VB6Library.VB6TextBox()
    Me.Label1 = New DorteTia.VB6Library.VB6Label()
    Me.Label5 = New DorteTia.VB6Library.VB6Label()
    Me.Label6 = New DorteTia.VB6Library.VB6Label()
    Me.Label7 = New DorteTia.VB6Library.VB6Label()
    Me.Label19 = New DorteTia.VB6Library.VB6Label()
    Me.Label20 = New DorteTia.VB6Library.VB6Label()
    Me.Label21 = New DorteTia.VB6Library.VB6Label()
    Me.Label22 = New DorteTia.VB6Library.VB6Label()
    Me.cmdResidual = New DorteTia.VB6Library.VB6CommandButton()
    Me.SuspendLayout()
    '
    'txtCACRB
    '
    Me.txtCACRB.Enabled = False
    Me.txtCACRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtCACRB.ImeMode = System.Windows.Forms.ImeMode.Disable
    Me.txtCACRB.Location = New System.Drawing.Point(272, 184)
    Me.txtCACRB.MaxLength = 14
    Me.txtCACRB.Name = "txtCACRB"
    Me.txtCACRB.Size = New System.Drawing.Size(153, 21)
    Me.txtCACRB.TabIndex = 19
    '
    'Timer1RB
    '
    Me.Timer1RB.Interval = 100
    Me.Timer1RB.Name6 = "Timer1RB"
    Me.Timer1RB.ParentForm = Me
    '
    'cmdCloseRB
    '
    Me.cmdCloseRB.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCloseRB.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdCloseRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdCloseRB.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCloseRB.Location = New System.Drawing.Point(352, 224)
    Me.cmdCloseRB.Name = "cmdCloseRB"
    Me.cmdCloseRB.Size = New System.Drawing.Size(73, 25)
    Me.cmdCloseRB.TabIndex = 18
    Me.cmdCloseRB.Text = "Close"
    Me.cmdCloseRB.UseVisualStyleBackColor = False
    '
    'cmdRestoreRB
    '
    Me.cmdRestoreRB.BackColor = System.Drawing.SystemColors.Control
    Me.cmdRestoreRB.Enabled = False
    Me.cmdRestoreRB.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdRestoreRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdRestoreRB.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdRestoreRB.Location = New System.Drawing.Point(8, 224)
    Me.cmdRestoreRB.Name = "cmdRestoreRB"
    Me.cmdRestoreRB.Size = New System.Drawing.Size(89, 25)
    Me.cmdRestoreRB.TabIndex = 17
    Me.cmdRestoreRB.Text = "Restore User"
    Me.cmdRestoreRB.UseVisualStyleBackColor = False
    '
    'cmdEmptyRB
    '
    Me.cmdEmptyRB.BackColor = System.Drawing.SystemColors.Control
    Me.cmdEmptyRB.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdEmptyRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdEmptyRB.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdEmptyRB.Location = New System.Drawing.Point(200, 224)
    Me.cmdEmptyRB.Name = "cmdEmptyRB"
    Me.cmdEmptyRB.Size = New System.Drawing.Size(145, 25)
    Me.cmdEmptyRB.TabIndex = 16
    Me.cmdEmptyRB.Text = "Empty Recycle Bin"
    Me.cmdEmptyRB.UseVisualStyleBackColor = False
    '
    'cmdDeleteRB
    '
    Me.cmdDeleteRB.BackColor = System.Drawing.SystemColors.Control
    Me.cmdDeleteRB.Enabled = False
    Me.cmdDeleteRB.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdDeleteRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdDeleteRB.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdDeleteRB.Location = New System.Drawing.Point(104, 224)
    Me.cmdDeleteRB.Name = "cmdDeleteRB"
    Me.cmdDeleteRB.Size = New System.Drawing.Size(89, 25)
    Me.cmdDeleteRB.TabIndex = 15
    Me.cmdDeleteRB.Text = "Delete User"
    Me.cmdDeleteRB.UseVisualStyleBackColor = False
    '
    'lstUserEditRB
    '
    Me.lstUserEditRB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(255, Byte))
    Me.lstUserEditRB.ItemDataValues = "lstUserEditRB\r0"
    Me.lstUserEditRB.ItemHeight = 15
    Me.lstUserEditRB.Location = New System.Drawing.Point(8, 8)
    Me.lstUserEditRB.Name = "lstUserEditRB"
    Me.lstUserEditRB.Size = New System.Drawing.Size(153, 169)
    Me.lstUserEditRB.TabIndex = 7
    '
    'txtUserNameRB
    '
    Me.txtUserNameRB.Enabled = False
    Me.txtUserNameRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtUserNameRB.Location = New System.Drawing.Point(272, 8)
    Me.txtUserNameRB.MaxLength = 14
    Me.txtUserNameRB.Name = "txtUserNameRB"
    Me.txtUserNameRB.Size = New System.Drawing.Size(153, 21)
    Me.txtUserNameRB.TabIndex = 6
    '
    'txtFullNameRB
    '
    Me.txtFullNameRB.Enabled = False
    Me.txtFullNameRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFullNameRB.Location = New System.Drawing.Point(272, 32)
    Me.txtFullNameRB.MaxLength = 50
    Me.txtFullNameRB.Name = "txtFullNameRB"
    Me.txtFullNameRB.Size = New System.Drawing.Size(153, 21)
    Me.txtFullNameRB.TabIndex = 5
    '
    'txtCompanyRB
    '
    Me.txtCompanyRB.Enabled = False
    Me.txtCompanyRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtCompanyRB.Location = New System.Drawing.Point(272, 56)
    Me.txtCompanyRB.MaxLength = 50
    Me.txtCompanyRB.Name = "txtCompanyRB"
    Me.txtCompanyRB.Size = New System.Drawing.Size(153, 21)
    Me.txtCompanyRB.TabIndex = 4
    '
    'txtPushbuttonRB
    '
    Me.txtPushbuttonRB.Enabled = False
    Me.txtPushbuttonRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPushbuttonRB.ImeMode = System.Windows.Forms.ImeMode.Disable
    Me.txtPushbuttonRB.Location = New System.Drawing.Point(272, 87)
    Me.txtPushbuttonRB.MaxLength = 14
    Me.txtPushbuttonRB.Name = "txtPushbuttonRB"
    Me.txtPushbuttonRB.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtPushbuttonRB.Size = New System.Drawing.Size(153, 21)
    Me.txtPushbuttonRB.TabIndex = 3
    '
    'txtBarcodeRB
    '
    Me.txtBarcodeRB.Enabled = False
    Me.txtBarcodeRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtBarcodeRB.ImeMode = System.Windows.Forms.ImeMode.Disable
    Me.txtBarcodeRB.Location = New System.Drawing.Point(272, 159)
    Me.txtBarcodeRB.MaxLength = 14
    Me.txtBarcodeRB.Name = "txtBarcodeRB"
    Me.txtBarcodeRB.Size = New System.Drawing.Size(153, 21)
    Me.txtBarcodeRB.TabIndex = 2
    '
    'txtMagstripeRB
    '
    Me.txtMagstripeRB.Enabled = False
    Me.txtMagstripeRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtMagstripeRB.ImeMode = System.Windows.Forms.ImeMode.Disable
    Me.txtMagstripeRB.Location = New System.Drawing.Point(272, 111)
    Me.txtMagstripeRB.MaxLength = 16
    Me.txtMagstripeRB.Name = "txtMagstripeRB"
    Me.txtMagstripeRB.Size = New System.Drawing.Size(153, 21)
    Me.txtMagstripeRB.TabIndex = 1
    '
    'txtProxCardRB
    '
    Me.txtProxCardRB.Enabled = False
    Me.txtProxCardRB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtProxCardRB.Location = New System.Drawing.Point(272, 135)
    Me.txtProxCardRB.MaxLength = 16
    Me.txtProxCardRB.Name = "txtProxCardRB"
    Me.txtProxCardRB.Size = New System.Drawing.Size(153, 21)
    Me.txtProxCardRB.TabIndex = 0
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(168, 187)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(97, 17)
    Me.Label1.TabIndex = 20
    Me.Label1.Text = "CAC:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label5
    '
    Me.Label5.BackColor = System.Drawing.SystemColors.Control
    Me.Label5.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label5.Location = New System.Drawing.Point(184, 8)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(81, 17)
    Me.Label5.TabIndex = 14
    Me.Label5.Text = "User Name:"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label6
    '
    Me.Label6.BackColor = System.Drawing.SystemColors.Control
    Me.Label6.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label6.Location = New System.Drawing.Point(184, 32)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(81, 17)
    Me.Label6.TabIndex = 13
    Me.Label6.Text = "Full Name:"
    Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label7
    '
    Me.Label7.BackColor = System.Drawing.SystemColors.Control
    Me.Label7.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label7.Location = New System.Drawing.Point(184, 56)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(81, 17)
    Me.Label7.TabIndex = 12
    Me.Label7.Text = "Company:"
    Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label19
    '
    Me.Label19.AutoSize = True
    Me.Label19.BackColor = System.Drawing.SystemColors.Control
    Me.Label19.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label19.Location = New System.Drawing.Point(168, 90)
    Me.Label19.Name = "Label19"
    Me.Label19.Size = New System.Drawing.Size(97, 13)
    Me.Label19.TabIndex = 11
    Me.Label19.Text = "Pushbutton PIN:"
    Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label20
    '
    Me.Label20.BackColor = System.Drawing.SystemColors.Control
    Me.Label20.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label20.Location = New System.Drawing.Point(168, 162)
    Me.Label20.Name = "Label20"
    Me.Label20.Size = New System.Drawing.Size(97, 17)
    Me.Label20.TabIndex = 10
    Me.Label20.Text = "BarCode:"
    Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label21
    '
    Me.Label21.AutoSize = True
    Me.Label21.BackColor = System.Drawing.SystemColors.Control
    Me.Label21.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label21.Location = New System.Drawing.Point(168, 114)
    Me.Label21.Name = "Label21"
    Me.Label21.Size = New System.Drawing.Size(98, 13)
    Me.Label21.TabIndex = 9
    Me.Label21.Text = "Magstripe Code:"
    Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'Label22
    '
    Me.Label22.BackColor = System.Drawing.SystemColors.Control
    Me.Label22.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.Transparent
    Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label22.Location = New System.Drawing.Point(168, 138)
    Me.Label22.Name = "Label22"
    Me.Label22.Size = New System.Drawing.Size(97, 17)
    Me.Label22.TabIndex = 8
    Me.Label22.Text = "ProxCard Code:"
    Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'cmdResidual
    '
    Me.cmdResidual.BackColor = System.Drawing.SystemColors.Control
    Me.cmdResidual.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.cmdResidual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdResidual.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdResidual.Location = New System.Drawing.Point(12, 187)
    Me.cmdResidual.Name = "cmdResidual"
    Me.cmdResidual.Size = New System.Drawing.Size(145, 25)
    Me.cmdResidual.TabIndex = 21
    Me.cmdResidual.Text = "Residual Access"
    Me.cmdResidual.UseVisualStyleBackColor = False
    '
    'frmRecycleBinUser
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.FixedDialog
    Me.ClientSize = New System.Drawing.Size(433, 256)
    Me.Controls.Add(Me.cmdResidual)
    Me.Controls.Add(Me.txtCACRB)
    Me.Controls.Add(Me.cmdCloseRB)
    Me.Controls.Add(Me.cmdRestoreRB)
    Me.Controls.Add(Me.cmdEmptyRB)
    Me.Controls.Add(Me.cmdDeleteRB)
    Me.Controls.Add(Me.lstUserEditRB)
    Me.Controls.Add(Me.txtUserNameRB)
    Me.Controls.Add(Me.txtFullNameRB)
    Me.Controls.Add(Me.txtCompanyRB)
    Me.Controls.Add(Me.txtPushbuttonRB)
    Me.Controls.Add(Me.txtBarcodeRB)
    Me.Controls.Add(Me.txtMagstripeRB)
    Me.Controls.Add(Me.txtProxCardRB)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.Label19)
    Me.Controls.Add(Me.Label20)
    Me.Controls.Add(Me.Label21)
    Me.Controls.Add(Me.Label22)
    Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(0, -3)
    Me.MaxButton = False
    Me.MinButton = False
    Me.MinimizeBox = False
    Me.Name = "frmRecycleBinUser"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "User Recycle Bin"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Public WithEvents cmdResidual As DorteTia.VB6Library.VB6CommandButton
End Class
