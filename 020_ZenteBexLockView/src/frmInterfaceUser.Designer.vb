<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInterfaceUser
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

    Private components As System.ComponentModel.IContainer

    Public WithEvents cmdPrint As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
    Public WithEvents SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents cmdAddUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdEditUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdDelUser As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtPassword1 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtUserName As DorteTia.VB6Library.VB6TextBox
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents txtPassword2 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents lstUsers As DorteTia.VB6Library.VB6ListBox
    Public WithEvents Label7 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label6 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label9 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents cmdClose As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents framChangeUser As DorteTia.VB6Library.VB6Frame
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInterfaceUser))
        Me.cmdPrint = New DorteTia.VB6Library.VB6CommandButton()
        Me.SSTab1 = New DorteTia.VB6Library.VB6SSTab()
        Me.SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.VB6Label1 = New DorteTia.VB6Library.VB6Label()
        Me.LookUpEdit1 = New DevExpress.XtraEditors.LookUpEdit()
        Me.cmdAddUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdEditUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdDelUser = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtPassword1 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtUserName = New DorteTia.VB6Library.VB6TextBox()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.txtPassword2 = New DorteTia.VB6Library.VB6TextBox()
        Me.lstUsers = New DorteTia.VB6Library.VB6ListBox()
        Me.Label7 = New DorteTia.VB6Library.VB6Label()
        Me.Label6 = New DorteTia.VB6Library.VB6Label()
        Me.Label9 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.cmdClose = New DorteTia.VB6Library.VB6CommandButton()
        Me.framChangeUser = New DorteTia.VB6Library.VB6Frame()
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me.SSTab1_TabPage0.SuspendLayout()
        CType(Me.LookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdPrint
        '
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(504, 224)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Picture = CType(resources.GetObject("cmdPrint.Picture"), System.Drawing.Image)
        Me.cmdPrint.Size = New System.Drawing.Size(25, 25)
        Me.cmdPrint.Style = DorteTia.VB6Library.VBRUN.ButtonConstants.vbButtonGraphical
        Me.cmdPrint.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.cmdPrint, "Print Current Screen")
        Me.cmdPrint.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me.SSTab1_TabPage0)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(62, 22)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.ShowToolTips = True
        Me.SSTab1.Size = New System.Drawing.Size(609, 217)
        Me.SSTab1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.SSTab1.Tab = CType(0, Short)
        Me.SSTab1.TabCaptionAlignment = System.Drawing.StringAlignment.Center
        Me.SSTab1.TabIndex = 10
        Me.SSTab1.TabMaxWidth = 0!
        '
        'SSTab1_TabPage0
        '
        Me.SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.SSTab1_TabPage0.Controls.Add(Me.VB6Label1)
        Me.SSTab1_TabPage0.Controls.Add(Me.LookUpEdit1)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdAddUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdEditUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdDelUser)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtPassword1)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtUserName)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdOK)
        Me.SSTab1_TabPage0.Controls.Add(Me.cmdCancel)
        Me.SSTab1_TabPage0.Controls.Add(Me.txtPassword2)
        Me.SSTab1_TabPage0.Controls.Add(Me.lstUsers)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label7)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label6)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label9)
        Me.SSTab1_TabPage0.Controls.Add(Me.Label2)
        Me.SSTab1_TabPage0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1_TabPage0.Location = New System.Drawing.Point(4, 26)
        Me.SSTab1_TabPage0.Name = "SSTab1_TabPage0"
        Me.SSTab1_TabPage0.Size = New System.Drawing.Size(601, 187)
        Me.SSTab1_TabPage0.TabIndex = 0
        Me.SSTab1_TabPage0.Text = "Operator Editor"
        '
        'VB6Label1
        '
        Me.VB6Label1.AutoSize = True
        Me.VB6Label1.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label1.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.VB6Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label1.Location = New System.Drawing.Point(272, 130)
        Me.VB6Label1.Name = "VB6Label1"
        Me.VB6Label1.Size = New System.Drawing.Size(49, 13)
        Me.VB6Label1.TabIndex = 16
        Me.VB6Label1.Text = "Access:"
        Me.VB6Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LookUpEdit1
        '
        Me.LookUpEdit1.Location = New System.Drawing.Point(327, 127)
        Me.LookUpEdit1.Name = "LookUpEdit1"
        Me.LookUpEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookUpEdit1.Size = New System.Drawing.Size(271, 20)
        Me.LookUpEdit1.TabIndex = 15
        '
        'cmdAddUser
        '
        Me.cmdAddUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAddUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddUser.Location = New System.Drawing.Point(7, 44)
        Me.cmdAddUser.Name = "cmdAddUser"
        Me.cmdAddUser.Size = New System.Drawing.Size(101, 25)
        Me.cmdAddUser.TabIndex = 1
        Me.cmdAddUser.Text = "Add Operator"
        Me.cmdAddUser.UseVisualStyleBackColor = False
        '
        'cmdEditUser
        '
        Me.cmdEditUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEditUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEditUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEditUser.Location = New System.Drawing.Point(7, 84)
        Me.cmdEditUser.Name = "cmdEditUser"
        Me.cmdEditUser.Size = New System.Drawing.Size(101, 25)
        Me.cmdEditUser.TabIndex = 2
        Me.cmdEditUser.Text = "Edit Operator"
        Me.cmdEditUser.UseVisualStyleBackColor = False
        '
        'cmdDelUser
        '
        Me.cmdDelUser.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelUser.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelUser.Location = New System.Drawing.Point(7, 124)
        Me.cmdDelUser.Name = "cmdDelUser"
        Me.cmdDelUser.Size = New System.Drawing.Size(101, 25)
        Me.cmdDelUser.TabIndex = 3
        Me.cmdDelUser.Text = "Delete Operator"
        Me.cmdDelUser.UseVisualStyleBackColor = False
        '
        'txtPassword1
        '
        Me.txtPassword1.Enabled = False
        Me.txtPassword1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword1.Location = New System.Drawing.Point(384, 74)
        Me.txtPassword1.MaxLength = 14
        Me.txtPassword1.Name = "txtPassword1"
        Me.txtPassword1.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword1.Size = New System.Drawing.Size(153, 21)
        Me.txtPassword1.TabIndex = 6
        '
        'txtUserName
        '
        Me.txtUserName.Enabled = False
        Me.txtUserName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(384, 44)
        Me.txtUserName.MaxLength = 14
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(153, 21)
        Me.txtUserName.TabIndex = 5
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Enabled = False
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(541, 40)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(57, 25)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(541, 71)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtPassword2
        '
        Me.txtPassword2.Enabled = False
        Me.txtPassword2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword2.Location = New System.Drawing.Point(384, 100)
        Me.txtPassword2.MaxLength = 14
        Me.txtPassword2.Name = "txtPassword2"
        Me.txtPassword2.PasswordChar_ = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword2.Size = New System.Drawing.Size(153, 21)
        Me.txtPassword2.TabIndex = 7
        '
        'lstUsers
        '
        Me.lstUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(255, Byte))
        Me.lstUsers.ItemHeight = 15
        Me.lstUsers.Location = New System.Drawing.Point(112, 20)
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Size = New System.Drawing.Size(153, 154)
        Me.lstUsers.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(296, 76)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 17)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Password:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(275, 46)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 17)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Operator Name:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(272, 102)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(108, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Repeat Password:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(112, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "OPERATOR NAME"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(538, 224)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(73, 25)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'framChangeUser
        '
        Me.framChangeUser.BackColor = System.Drawing.SystemColors.Control
        Me.framChangeUser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.framChangeUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.framChangeUser.Location = New System.Drawing.Point(352, 176)
        Me.framChangeUser.Name = "framChangeUser"
        Me.framChangeUser.Size = New System.Drawing.Size(81, 17)
        Me.framChangeUser.TabIndex = 16
        Me.framChangeUser.TabStop = False
        Me.framChangeUser.Text = "Frame1"
        Me.framChangeUser.Visible = False
        '
        'frmInterfaceUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(626, 261)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.framChangeUser)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, -3)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmInterfaceUser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Operator Editor"
        CType(Me.SSTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me.SSTab1_TabPage0.ResumeLayout(False)
        Me.SSTab1_TabPage0.PerformLayout()
        CType(Me.LookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents VB6Label1 As DorteTia.VB6Library.VB6Label
    Friend WithEvents LookUpEdit1 As DevExpress.XtraEditors.LookUpEdit
End Class
