<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
	Inherits DorteTia.VB6Library.VB6Form

    'VB6 Form Migration - DorteTia
    Public WithEvents cmbDSNs As DorteTia.VB6Library.VB6ComboBox
	Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
	Public WithEvents txtPassword As DorteTia.VB6Library.VB6TextBox
	Public WithEvents txtUserName As DorteTia.VB6Library.VB6TextBox
	Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
	Public WithEvents lblSelectAnother As DorteTia.VB6Library.VB6Label
	Public WithEvents lblLoginDB As DorteTia.VB6Library.VB6Label
	Public WithEvents lblLabels_001 As DorteTia.VB6Library.VB6Label
	Public WithEvents lblLabels_000 As DorteTia.VB6Library.VB6Label

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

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

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogin))
        Me.cmbDSNs = New DorteTia.VB6Library.VB6ComboBox()
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.txtPassword = New DorteTia.VB6Library.VB6TextBox()
        Me.txtUserName = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblSelectAnother = New DorteTia.VB6Library.VB6Label()
        Me.lblLoginDB = New DorteTia.VB6Library.VB6Label()
        Me.lblLabels_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblLabels_000 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'cmbDSNs
        '
        Me.cmbDSNs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDSNs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDSNs.Location = New System.Drawing.Point(40, 46)
        Me.cmbDSNs.Name = "cmbDSNs"
        Me.cmbDSNs.Size = New System.Drawing.Size(180, 21)
        Me.cmbDSNs.Style = DorteTia.VB6Library.VBRUN.ComboBoxConstants.vbComboDropDownList
        Me.cmbDSNs.TabIndex = 6
        Me.cmbDSNs.TabStop = False
        Me.cmbDSNs.Visible = False
        '
        'CommonDialog1
        '
        Me.CommonDialog1.CancelError = True
        Me.CommonDialog1.ColorDialog = Nothing
        Me.CommonDialog1.DialogTitle = "Please Specify the Database File Location"
        Me.CommonDialog1.Filter = "Microsoft Access Database (*.mdb)|*.mdb|All Files (*.*)|*.*"
        Me.CommonDialog1.FontDialog = Nothing
        Me.CommonDialog1.FontSize = 8.0!
        Me.CommonDialog1.Min = CType(0, Short)
        Me.CommonDialog1.Name = "CommonDialog1"
        Me.CommonDialog1.Name6 = "CommonDialog1"
        Me.CommonDialog1.OpenFileDialog = Nothing
        CType(Me.CommonDialog1, DorteTia.VB6Library.VB6Component).ParentForm = Me
        Me.CommonDialog1.PrintDialog = Nothing
        Me.CommonDialog1.SaveFileDialog = Nothing
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(104, 100)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(148, 21)
        Me.txtPassword.TabIndex = 1
        '
        'txtUserName
        '
        Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(104, 76)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(148, 21)
        Me.txtUserName.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(40, 134)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Tag = "OK"
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(148, 134)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Tag = "Cancel"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lblSelectAnother
        '
        Me.lblSelectAnother.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectAnother.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectAnother.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelectAnother.Location = New System.Drawing.Point(40, 28)
        Me.lblSelectAnother.Name = "lblSelectAnother"
        Me.lblSelectAnother.Size = New System.Drawing.Size(133, 15)
        Me.lblSelectAnother.TabIndex = 8
        Me.lblSelectAnother.Text = "...or select another:"
        Me.lblSelectAnother.Visible = False
        '
        'lblLoginDB
        '
        Me.lblLoginDB.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.lblLoginDB.BackColor = System.Drawing.SystemColors.Window
        Me.lblLoginDB.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.lblLoginDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoginDB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblLoginDB.Location = New System.Drawing.Point(6, 4)
        Me.lblLoginDB.Name = "lblLoginDB"
        Me.lblLoginDB.Size = New System.Drawing.Size(259, 19)
        Me.lblLoginDB.TabIndex = 7
        Me.lblLoginDB.Text = "Log in to DSN: "
        Me.lblLoginDB.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels_001
        '
        Me.lblLabels_001.AutoSize = True
        Me.lblLabels_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_001.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLabels_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_001.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabels_001.Location = New System.Drawing.Point(16, 104)
        Me.lblLabels_001.Name = "lblLabels_001"
        Me.lblLabels_001.Size = New System.Drawing.Size(57, 13)
        Me.lblLabels_001.TabIndex = 4
        Me.lblLabels_001.Tag = "&Password:"
        Me.lblLabels_001.Text = "&Password:"
        '
        'lblLabels_000
        '
        Me.lblLabels_000.AutoSize = True
        Me.lblLabels_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblLabels_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_000.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabels_000.Location = New System.Drawing.Point(16, 78)
        Me.lblLabels_000.Name = "lblLabels_000"
        Me.lblLabels_000.Size = New System.Drawing.Size(85, 13)
        Me.lblLabels_000.TabIndex = 5
        Me.lblLabels_000.Tag = "&User Name:"
        Me.lblLabels_000.Text = "&Operator Name:"
        '
        'frmLogin
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(276, 168)
        Me.Controls.Add(Me.cmbDSNs)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblSelectAnother)
        Me.Controls.Add(Me.lblLoginDB)
        Me.Controls.Add(Me.lblLabels_001)
        Me.Controls.Add(Me.lblLabels_000)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, -3)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LockView - Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
