<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlterEgo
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
    Public WithEvents cmdHelp As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents chkDefault_001 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkDefault_000 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraEgoLS As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtPassword_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtUserName_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtDomain_000 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblLabels_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLabels_000 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLabels_002 As DorteTia.VB6Library.VB6Label
    Public WithEvents fraEgoN As DorteTia.VB6Library.VB6Frame
    Public WithEvents txtDomain_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtUserName_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtPassword_001 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lblLabels_005 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLabels_004 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLabels_003 As DorteTia.VB6Library.VB6Label
    '------- NOTE: The following procedure is required by the Windows Form Designer
    '------- It can be modified using the Windows Form Designer.
    '------- Do not modify using the code editor.

    Public chkDefault As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)
    Public txtPassword As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public txtUserName As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public txtDomain As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)

    Public lblLabels As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAlterEgo))
        Me.cmdHelp = New DorteTia.VB6Library.VB6CommandButton
        Me.chkDefault_001 = New DorteTia.VB6Library.VB6CheckBox
        Me.chkDefault_000 = New DorteTia.VB6Library.VB6CheckBox
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton
        Me.fraEgoLS = New DorteTia.VB6Library.VB6Frame
        Me.txtPassword_000 = New DorteTia.VB6Library.VB6TextBox
        Me.txtUserName_000 = New DorteTia.VB6Library.VB6TextBox
        Me.txtDomain_000 = New DorteTia.VB6Library.VB6TextBox
        Me.lblLabels_001 = New DorteTia.VB6Library.VB6Label
        Me.lblLabels_000 = New DorteTia.VB6Library.VB6Label
        Me.lblLabels_002 = New DorteTia.VB6Library.VB6Label
        Me.fraEgoN = New DorteTia.VB6Library.VB6Frame
        Me.txtDomain_001 = New DorteTia.VB6Library.VB6TextBox
        Me.txtUserName_001 = New DorteTia.VB6Library.VB6TextBox
        Me.txtPassword_001 = New DorteTia.VB6Library.VB6TextBox
        Me.lblLabels_005 = New DorteTia.VB6Library.VB6Label
        Me.lblLabels_004 = New DorteTia.VB6Library.VB6Label
        Me.lblLabels_003 = New DorteTia.VB6Library.VB6Label
        Me.fraEgoLS.SuspendLayout()
        Me.fraEgoN.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(76, 26)
        Me.cmdHelp.Location = New System.Drawing.Point(20, 276)
        Me.AcceptButton = Me.cmdOK
        Me.cmdHelp.Caption = "Help"
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkDefault_001
        '
        Me.chkDefault_001.Name = "chkDefault_001"
        Me.chkDefault_001.Size = New System.Drawing.Size(235, 17)
        Me.chkDefault_001.Location = New System.Drawing.Point(55, 240)
        Me.chkDefault_001.Caption = "Use Default (LOCAL SYSTEM account)"
        Me.chkDefault_001.TabIndex = 7
        Me.chkDefault_001.Value = DorteTia.VB6Library.VBRUN.CheckBoxConstants.vbChecked
        Me.chkDefault_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDefault_001.BackColor = System.Drawing.SystemColors.Control
        Me.chkDefault_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'chkDefault_000
        '
        Me.chkDefault_000.Name = "chkDefault_000"
        Me.chkDefault_000.Size = New System.Drawing.Size(235, 17)
        Me.chkDefault_000.Location = New System.Drawing.Point(55, 106)
        Me.chkDefault_000.Caption = "Use Default (LOCAL SYSTEM account)"
        Me.chkDefault_000.TabIndex = 3
        Me.chkDefault_000.Value = DorteTia.VB6Library.VBRUN.CheckBoxConstants.vbChecked
        Me.chkDefault_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDefault_000.BackColor = System.Drawing.SystemColors.Control
        Me.chkDefault_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 26)
        Me.cmdOK.Location = New System.Drawing.Point(133, 276)
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 26)
        Me.cmdCancel.Location = New System.Drawing.Point(246, 276)
        Me.CancelButton = Me.cmdCancel
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraEgoLS
        '
        Me.fraEgoLS.Name = "fraEgoLS"
        Me.fraEgoLS.Size = New System.Drawing.Size(331, 123)
        Me.fraEgoLS.Location = New System.Drawing.Point(6, 6)
        Me.fraEgoLS.Caption = "LockServ Account"
        Me.fraEgoLS.TabIndex = 10
        Me.fraEgoLS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraEgoLS.BackColor = System.Drawing.SystemColors.Control
        Me.fraEgoLS.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtPassword_000
        '
        Me.txtPassword_000.Name = "txtPassword_000"
        Me.txtPassword_000.Size = New System.Drawing.Size(200, 23)
        Me.txtPassword_000.Location = New System.Drawing.Point(113, 68)
        Me.txtPassword_000.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword_000.PasswordChar_ = "*"c
        Me.txtPassword_000.TabIndex = 2
        Me.txtPassword_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUserName_000
        '
        Me.txtUserName_000.Name = "txtUserName_000"
        Me.txtUserName_000.Size = New System.Drawing.Size(200, 23)
        Me.txtUserName_000.Location = New System.Drawing.Point(113, 16)
        Me.txtUserName_000.TabIndex = 0
        Me.txtUserName_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtDomain_000
        '
        Me.txtDomain_000.Name = "txtDomain_000"
        Me.txtDomain_000.Size = New System.Drawing.Size(200, 23)
        Me.txtDomain_000.Location = New System.Drawing.Point(113, 43)
        Me.txtDomain_000.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDomain_000.TabIndex = 1
        Me.txtDomain_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblLabels_001
        '
        Me.lblLabels_001.Name = "lblLabels_001"
        Me.lblLabels_001.Size = New System.Drawing.Size(94, 18)
        Me.lblLabels_001.Location = New System.Drawing.Point(10, 74)
        Me.lblLabels_001.Caption = "Password:"
        Me.lblLabels_001.TabIndex = 13
        Me.lblLabels_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_001.AutoSize = False
        Me.lblLabels_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLabels_000
        '
        Me.lblLabels_000.Name = "lblLabels_000"
        Me.lblLabels_000.Size = New System.Drawing.Size(94, 18)
        Me.lblLabels_000.Location = New System.Drawing.Point(10, 22)
        Me.lblLabels_000.Caption = "User Name:"
        Me.lblLabels_000.TabIndex = 12
        Me.lblLabels_000.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_000.AutoSize = False
        Me.lblLabels_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLabels_002
        '
        Me.lblLabels_002.Name = "lblLabels_002"
        Me.lblLabels_002.Size = New System.Drawing.Size(94, 18)
        Me.lblLabels_002.Location = New System.Drawing.Point(10, 48)
        Me.lblLabels_002.Caption = "Domain:"
        Me.lblLabels_002.TabIndex = 11
        Me.lblLabels_002.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_002.AutoSize = False
        Me.lblLabels_002.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_002.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraEgoN
        '
        Me.fraEgoN.Name = "fraEgoN"
        Me.fraEgoN.Size = New System.Drawing.Size(331, 123)
        Me.fraEgoN.Location = New System.Drawing.Point(6, 140)
        Me.fraEgoN.Caption = "Notifier Account"
        Me.fraEgoN.TabIndex = 14
        Me.fraEgoN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraEgoN.BackColor = System.Drawing.SystemColors.Control
        Me.fraEgoN.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtDomain_001
        '
        Me.txtDomain_001.Name = "txtDomain_001"
        Me.txtDomain_001.Size = New System.Drawing.Size(200, 23)
        Me.txtDomain_001.Location = New System.Drawing.Point(113, 43)
        Me.txtDomain_001.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtDomain_001.TabIndex = 5
        Me.txtDomain_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUserName_001
        '
        Me.txtUserName_001.Name = "txtUserName_001"
        Me.txtUserName_001.Size = New System.Drawing.Size(200, 23)
        Me.txtUserName_001.Location = New System.Drawing.Point(113, 16)
        Me.txtUserName_001.TabIndex = 4
        Me.txtUserName_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtPassword_001
        '
        Me.txtPassword_001.Name = "txtPassword_001"
        Me.txtPassword_001.Size = New System.Drawing.Size(200, 23)
        Me.txtPassword_001.Location = New System.Drawing.Point(113, 68)
        Me.txtPassword_001.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword_001.PasswordChar_ = "*"c
        Me.txtPassword_001.TabIndex = 6
        Me.txtPassword_001.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'lblLabels_005
        '
        Me.lblLabels_005.Name = "lblLabels_005"
        Me.lblLabels_005.Size = New System.Drawing.Size(94, 18)
        Me.lblLabels_005.Location = New System.Drawing.Point(10, 48)
        Me.lblLabels_005.Caption = "Domain:"
        Me.lblLabels_005.TabIndex = 17
        Me.lblLabels_005.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_005.AutoSize = False
        Me.lblLabels_005.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_005.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLabels_004
        '
        Me.lblLabels_004.Name = "lblLabels_004"
        Me.lblLabels_004.Size = New System.Drawing.Size(94, 18)
        Me.lblLabels_004.Location = New System.Drawing.Point(10, 22)
        Me.lblLabels_004.Caption = "User Name:"
        Me.lblLabels_004.TabIndex = 16
        Me.lblLabels_004.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_004.AutoSize = False
        Me.lblLabels_004.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_004.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLabels_003
        '
        Me.lblLabels_003.Name = "lblLabels_003"
        Me.lblLabels_003.Size = New System.Drawing.Size(94, 18)
        Me.lblLabels_003.Location = New System.Drawing.Point(10, 74)
        Me.lblLabels_003.Caption = "Password:"
        Me.lblLabels_003.TabIndex = 15
        Me.lblLabels_003.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_003.AutoSize = False
        Me.lblLabels_003.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_003.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmAlterEgo
        '
        Me.Name = "frmAlterEgo"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.Caption = "User Accounts for Services"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ScaleHeight = 2782.822!
        Me.ScaleMode = DorteTia.VB6Library.VBRUN.ScaleModeConstants.vbUser
        Me.ScaleWidth = 4830.876!
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpScreen
        Me.Location = New System.Drawing.Point(186, 207)
        Me.ClientSize = New System.Drawing.Size(343, 314)
        Me.Controls.Add(cmdHelp)
        Me.Controls.Add(chkDefault_001)
        Me.Controls.Add(chkDefault_000)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(fraEgoLS)
        Me.fraEgoLS.Controls.Add(txtPassword_000)
        Me.fraEgoLS.Controls.Add(txtUserName_000)
        Me.fraEgoLS.Controls.Add(txtDomain_000)
        Me.fraEgoLS.Controls.Add(lblLabels_001)
        Me.fraEgoLS.Controls.Add(lblLabels_000)
        Me.fraEgoLS.Controls.Add(lblLabels_002)
        Me.Controls.Add(fraEgoN)
        Me.fraEgoN.Controls.Add(txtDomain_001)
        Me.fraEgoN.Controls.Add(txtUserName_001)
        Me.fraEgoN.Controls.Add(txtPassword_001)
        Me.fraEgoN.Controls.Add(lblLabels_005)
        Me.fraEgoN.Controls.Add(lblLabels_004)
        Me.fraEgoN.Controls.Add(lblLabels_003)
        Me.fraEgoLS.ResumeLayout(False)
        Me.fraEgoN.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
