<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMfrLogin
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents CommonDialog1 As DorteTia.VBPowerPack.VB6CommonDialogPP
    Public WithEvents txtPassword As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtUserName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents lblLabels_001 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLabels_000 As DorteTia.VB6Library.VB6Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMfrLogin))
        Me.CommonDialog1 = New DorteTia.VBPowerPack.VB6CommonDialogPP()
        Me.txtPassword = New DorteTia.VB6Library.VB6TextBox()
        Me.txtUserName = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.lblLabels_001 = New DorteTia.VB6Library.VB6Label()
        Me.lblLabels_000 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'CommonDialog1
        '
        Me.CommonDialog1.Name = "CommonDialog1"
        Me.CommonDialog1.ParentForm = Me
        Me.CommonDialog1.Name6 = "CommonDialog1"
        Me.CommonDialog1.CancelError = True
        Me.CommonDialog1.DialogTitle = "Please Specify the Database File Location"
        Me.CommonDialog1.Filter = "Microsoft Access Database (*.mdb)|*.mdb|All Files (*.*)|*.*"
        '
        'txtPassword
        '
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(148, 21)
        Me.txtPassword.Location = New System.Drawing.Point(116, 32)
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.PasswordChar_ = "*"c
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtUserName
        '
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(148, 19)
        Me.txtUserName.Location = New System.Drawing.Point(116, 8)
        Me.txtUserName.TabIndex = 0
        Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 24)
        Me.cmdOK.Location = New System.Drawing.Point(44, 68)
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Tag = "OK"
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdCancel
        '
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancel.Location = New System.Drawing.Point(151, 68)
        Me.CancelButton = Me.cmdCancel
        Me.cmdCancel.Caption = "Cancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Tag = "Cancel"
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLabels_001
        '
        Me.lblLabels_001.Name = "lblLabels_001"
        Me.lblLabels_001.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLabels_001.Size = New System.Drawing.Size(96, 17)
        Me.lblLabels_001.Location = New System.Drawing.Point(8, 36)
        Me.lblLabels_001.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblLabels_001.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbOpaque
        Me.lblLabels_001.Caption = "&Password:"
        Me.lblLabels_001.TabIndex = 4
        Me.lblLabels_001.Tag = "&Password:"
        Me.lblLabels_001.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_001.AutoSize = False
        Me.lblLabels_001.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_001.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLabels_000
        '
        Me.lblLabels_000.Name = "lblLabels_000"
        Me.lblLabels_000.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLabels_000.Size = New System.Drawing.Size(99, 17)
        Me.lblLabels_000.Location = New System.Drawing.Point(8, 12)
        Me.lblLabels_000.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblLabels_000.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbOpaque
        Me.lblLabels_000.Caption = "&Administrator Name:"
        Me.lblLabels_000.TabIndex = 5
        Me.lblLabels_000.Tag = "&User Name:"
        Me.lblLabels_000.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabels_000.AutoSize = False
        Me.lblLabels_000.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels_000.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmMfrLogin
        '
        Me.Name = "frmMfrLogin"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDialog
        Me.Caption = "Preset Administrator - Login"
        Me.Icon = Nothing
        Me.MaxButton = False
        Me.MinButton = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpScreen
        Me.Tag = "Login"
        Me.Location = New System.Drawing.Point(0, -3)
        Me.ClientSize = New System.Drawing.Size(271, 99)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblLabels_001)
        Me.Controls.Add(Me.lblLabels_000)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
