<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFwFtp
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
    Public WithEvents txtPassword As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtUsername As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtFtpPath As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdResetTo As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents chkAllowFirmware As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdSave As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblPassword As DorteTia.VB6Library.VB6Label
    Public WithEvents lblUserName As DorteTia.VB6Library.VB6Label
    Public WithEvents lblFtpPath As DorteTia.VB6Library.VB6Label
    Public WithEvents lblForAnonymous As DorteTia.VB6Library.VB6Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFwFtp))
		Me.txtPassword = New DorteTia.VB6Library.VB6TextBox()
		Me.txtUsername = New DorteTia.VB6Library.VB6TextBox()
		Me.txtFtpPath = New DorteTia.VB6Library.VB6TextBox()
		Me.cmdResetTo = New DorteTia.VB6Library.VB6CommandButton()
		Me.chkAllowFirmware = New DorteTia.VB6Library.VB6CheckBox()
		Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
		Me.cmdSave = New DorteTia.VB6Library.VB6CommandButton()
		Me.lblPassword = New DorteTia.VB6Library.VB6Label()
		Me.lblUserName = New DorteTia.VB6Library.VB6Label()
		Me.lblFtpPath = New DorteTia.VB6Library.VB6Label()
		Me.lblForAnonymous = New DorteTia.VB6Library.VB6Label()
		Me.SuspendLayout()
		'
		'txtPassword
		'
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.Size = New System.Drawing.Size(239, 19)
		Me.txtPassword.Location = New System.Drawing.Point(96, 86)
		Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtPassword.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.TabIndex = 10
		Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		'
		'txtUsername
		'
		Me.txtUsername.Name = "txtUsername"
		Me.txtUsername.Size = New System.Drawing.Size(239, 19)
		Me.txtUsername.Location = New System.Drawing.Point(96, 52)
		Me.txtUsername.TabIndex = 8
		Me.txtUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		'
		'txtFtpPath
		'
		Me.txtFtpPath.Name = "txtFtpPath"
		Me.txtFtpPath.Size = New System.Drawing.Size(239, 19)
		Me.txtFtpPath.Location = New System.Drawing.Point(96, 18)
		Me.txtFtpPath.TabIndex = 6
		Me.txtFtpPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		'
		'cmdResetTo
		'
		Me.cmdResetTo.Name = "cmdResetTo"
		Me.cmdResetTo.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdResetTo.Size = New System.Drawing.Size(71, 33)
		Me.cmdResetTo.Location = New System.Drawing.Point(48, 204)
		Me.cmdResetTo.Caption = "Reset to Defaults"
		Me.cmdResetTo.TabIndex = 4
		Me.cmdResetTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdResetTo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdResetTo.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'chkAllowFirmware
		'
		Me.chkAllowFirmware.Name = "chkAllowFirmware"
		Me.chkAllowFirmware.Size = New System.Drawing.Size(171, 17)
		Me.chkAllowFirmware.Location = New System.Drawing.Point(110, 122)
		Me.chkAllowFirmware.Caption = "Allow Firmware Downgrade"
		Me.chkAllowFirmware.TabIndex = 2
		Me.chkAllowFirmware.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllowFirmware.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllowFirmware.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdClose
		'
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdClose.Size = New System.Drawing.Size(71, 33)
		Me.cmdClose.Location = New System.Drawing.Point(282, 204)
		Me.cmdClose.Caption = "Close"
		Me.cmdClose.TabIndex = 1
		Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'cmdSave
		'
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdSave.Size = New System.Drawing.Size(71, 33)
		Me.cmdSave.Location = New System.Drawing.Point(164, 204)
		Me.cmdSave.Caption = "Save"
		Me.cmdSave.TabIndex = 0
		Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'lblPassword
		'
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.Size = New System.Drawing.Size(73, 15)
		Me.lblPassword.Location = New System.Drawing.Point(20, 88)
		Me.lblPassword.Caption = "Password:"
		Me.lblPassword.TabIndex = 9
		Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPassword.AutoSize = False
		Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
		Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'lblUserName
		'
		Me.lblUserName.Name = "lblUserName"
		Me.lblUserName.Size = New System.Drawing.Size(73, 15)
		Me.lblUserName.Location = New System.Drawing.Point(20, 54)
		Me.lblUserName.Caption = "User name:"
		Me.lblUserName.TabIndex = 7
		Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserName.AutoSize = False
		Me.lblUserName.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserName.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'lblFtpPath
		'
		Me.lblFtpPath.Name = "lblFtpPath"
		Me.lblFtpPath.Size = New System.Drawing.Size(73, 15)
		Me.lblFtpPath.Location = New System.Drawing.Point(20, 20)
		Me.lblFtpPath.Caption = "ftp path:"
		Me.lblFtpPath.TabIndex = 5
		Me.lblFtpPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFtpPath.AutoSize = False
		Me.lblFtpPath.BackColor = System.Drawing.SystemColors.Control
		Me.lblFtpPath.ForeColor = System.Drawing.SystemColors.ControlText
		'
		'lblForAnonymous
		'
		Me.lblForAnonymous.Name = "lblForAnonymous"
		Me.lblForAnonymous.Size = New System.Drawing.Size(343, 21)
		Me.lblForAnonymous.Location = New System.Drawing.Point(30, 156)
		Me.lblForAnonymous.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbCenter
		Me.lblForAnonymous.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.Flat
		Me.lblForAnonymous.BackColor = System.Drawing.SystemColors.Window
		Me.lblForAnonymous.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.FixedSingle
		Me.lblForAnonymous.Caption = "For 'anonymous' login leave User name blank"
		Me.lblForAnonymous.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblForAnonymous.TabIndex = 3
		Me.lblForAnonymous.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblForAnonymous.AutoSize = False
		'
		'frmFwFtp
		'
		Me.Name = "frmFwFtp"
		Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDouble
		Me.Caption = "WLAN Firmware ftp Config"
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaxButton = False
		Me.MinButton = False
		Me.ShowInTaskbar = False
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
		Me.Location = New System.Drawing.Point(0, 4)
		Me.ClientSize = New System.Drawing.Size(402, 249)
		Me.Controls.Add(Me.txtPassword)
		Me.Controls.Add(Me.txtUsername)
		Me.Controls.Add(Me.txtFtpPath)
		Me.Controls.Add(Me.cmdResetTo)
		Me.Controls.Add(Me.chkAllowFirmware)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdSave)
		Me.Controls.Add(Me.lblPassword)
		Me.Controls.Add(Me.lblUserName)
		Me.Controls.Add(Me.lblFtpPath)
		Me.Controls.Add(Me.lblForAnonymous)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
