<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBadCred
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBadCred))
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdExit = New DorteTia.VB6Library.VB6CommandButton()
        Me.fraLockout = New DorteTia.VB6Library.VB6Frame()
        Me.optLockoutOn = New DorteTia.VB6Library.VB6OptionButton()
        Me.txtLockout1 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLockout2 = New DorteTia.VB6Library.VB6TextBox()
        Me.txtLockout3 = New DorteTia.VB6Library.VB6TextBox()
        Me.optLockoutOff = New DorteTia.VB6Library.VB6OptionButton()
        Me.lblLockout1 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockout2 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockout3 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockout4 = New DorteTia.VB6Library.VB6Label()
        Me.lblLockout5 = New DorteTia.VB6Library.VB6Label()
        Me.fraLockout.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(83, 29)
        Me.cmdOK.Location = New System.Drawing.Point(18, 134)
        Me.cmdOK.Caption = "OK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'cmdExit
        '
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(83, 29)
        Me.cmdExit.Location = New System.Drawing.Point(126, 134)
        Me.cmdExit.Caption = "Exit"
        Me.cmdExit.TabIndex = 7
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'fraLockout
        '
        Me.fraLockout.Name = "fraLockout"
        Me.fraLockout.Size = New System.Drawing.Size(193, 111)
        Me.fraLockout.Location = New System.Drawing.Point(18, 8)
        Me.fraLockout.Enabled = False
        Me.fraLockout.TabIndex = 0
        Me.fraLockout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLockout.BackColor = System.Drawing.SystemColors.Control
        Me.fraLockout.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'optLockoutOn
        '
        Me.optLockoutOn.Name = "optLockoutOn"
        Me.optLockoutOn.Size = New System.Drawing.Size(49, 17)
        Me.optLockoutOn.Location = New System.Drawing.Point(24, 18)
        Me.optLockoutOn.Caption = "After"
        Me.optLockoutOn.Enabled = False
        Me.optLockoutOn.TabIndex = 6
        Me.optLockoutOn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLockoutOn.TabStop = True
        Me.optLockoutOn.BackColor = System.Drawing.SystemColors.Control
        Me.optLockoutOn.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'txtLockout1
        '
        Me.txtLockout1.Name = "txtLockout1"
        Me.txtLockout1.Size = New System.Drawing.Size(25, 19)
        Me.txtLockout1.Location = New System.Drawing.Point(76, 16)
        Me.txtLockout1.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtLockout1.Enabled = False
        Me.txtLockout1.MaxLength = 2
        Me.txtLockout1.TabIndex = 2
        Me.txtLockout1.Text = "--"
        Me.txtLockout1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtLockout2
        '
        Me.txtLockout2.Name = "txtLockout2"
        Me.txtLockout2.Size = New System.Drawing.Size(25, 19)
        Me.txtLockout2.Location = New System.Drawing.Point(76, 38)
        Me.txtLockout2.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtLockout2.Enabled = False
        Me.txtLockout2.MaxLength = 2
        Me.txtLockout2.TabIndex = 3
        Me.txtLockout2.Text = "--"
        Me.txtLockout2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'txtLockout3
        '
        Me.txtLockout3.Name = "txtLockout3"
        Me.txtLockout3.Size = New System.Drawing.Size(25, 19)
        Me.txtLockout3.Location = New System.Drawing.Point(76, 60)
        Me.txtLockout3.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.txtLockout3.Enabled = False
        Me.txtLockout3.MaxLength = 2
        Me.txtLockout3.TabIndex = 4
        Me.txtLockout3.Text = "--"
        Me.txtLockout3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'optLockoutOff
        '
        Me.optLockoutOff.Name = "optLockoutOff"
        Me.optLockoutOff.Size = New System.Drawing.Size(105, 17)
        Me.optLockoutOff.Location = New System.Drawing.Point(22, 86)
        Me.optLockoutOff.Caption = "Never lock out"
        Me.optLockoutOff.Enabled = False
        Me.optLockoutOff.TabIndex = 5
        Me.optLockoutOff.Value = True
        Me.optLockoutOff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLockoutOff.TabStop = True
        Me.optLockoutOff.BackColor = System.Drawing.SystemColors.Control
        Me.optLockoutOff.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLockout1
        '
        Me.lblLockout1.Name = "lblLockout1"
        Me.lblLockout1.Size = New System.Drawing.Size(77, 17)
        Me.lblLockout1.Location = New System.Drawing.Point(108, 18)
        Me.lblLockout1.Caption = "bad attempts"
        Me.lblLockout1.Enabled = False
        Me.lblLockout1.TabIndex = 12
        Me.lblLockout1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockout1.AutoSize = False
        Me.lblLockout1.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockout1.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLockout2
        '
        Me.lblLockout2.Name = "lblLockout2"
        Me.lblLockout2.Size = New System.Drawing.Size(55, 17)
        Me.lblLockout2.Location = New System.Drawing.Point(110, 42)
        Me.lblLockout2.Caption = "minutes"
        Me.lblLockout2.Enabled = False
        Me.lblLockout2.TabIndex = 11
        Me.lblLockout2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockout2.AutoSize = False
        Me.lblLockout2.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockout2.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLockout3
        '
        Me.lblLockout3.Name = "lblLockout3"
        Me.lblLockout3.Size = New System.Drawing.Size(57, 17)
        Me.lblLockout3.Location = New System.Drawing.Point(108, 64)
        Me.lblLockout3.Caption = "minutes."
        Me.lblLockout3.Enabled = False
        Me.lblLockout3.TabIndex = 10
        Me.lblLockout3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockout3.AutoSize = False
        Me.lblLockout3.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockout3.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLockout4
        '
        Me.lblLockout4.Name = "lblLockout4"
        Me.lblLockout4.Size = New System.Drawing.Size(17, 17)
        Me.lblLockout4.Location = New System.Drawing.Point(52, 42)
        Me.lblLockout4.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblLockout4.Caption = "in"
        Me.lblLockout4.Enabled = False
        Me.lblLockout4.TabIndex = 9
        Me.lblLockout4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockout4.AutoSize = False
        Me.lblLockout4.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockout4.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'lblLockout5
        '
        Me.lblLockout5.Name = "lblLockout5"
        Me.lblLockout5.Size = New System.Drawing.Size(69, 17)
        Me.lblLockout5.Location = New System.Drawing.Point(2, 64)
        Me.lblLockout5.Alignment = DorteTia.VB6Library.VBRUN.AlignmentConstants.vbRightJustify
        Me.lblLockout5.Caption = "lock out for"
        Me.lblLockout5.Enabled = False
        Me.lblLockout5.TabIndex = 8
        Me.lblLockout5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockout5.AutoSize = False
        Me.lblLockout5.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockout5.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'frmBadCred
        '
        Me.Name = "frmBadCred"
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedDouble
        Me.Caption = "Bad Credential Lockout"
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaxButton = False
        Me.MinButton = False
        Me.ShowInTaskbar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpManual
        Me.Location = New System.Drawing.Point(0, 4)
        Me.ClientSize = New System.Drawing.Size(230, 172)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.fraLockout)
        Me.fraLockout.Controls.Add(Me.optLockoutOn)
        Me.fraLockout.Controls.Add(Me.txtLockout1)
        Me.fraLockout.Controls.Add(Me.txtLockout2)
        Me.fraLockout.Controls.Add(Me.txtLockout3)
        Me.fraLockout.Controls.Add(Me.optLockoutOff)
        Me.fraLockout.Controls.Add(Me.lblLockout1)
        Me.fraLockout.Controls.Add(Me.lblLockout2)
        Me.fraLockout.Controls.Add(Me.lblLockout3)
        Me.fraLockout.Controls.Add(Me.lblLockout4)
        Me.fraLockout.Controls.Add(Me.lblLockout5)
        Me.fraLockout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdExit As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents fraLockout As DorteTia.VB6Library.VB6Frame
    Public WithEvents optLockoutOn As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents txtLockout1 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLockout2 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtLockout3 As DorteTia.VB6Library.VB6TextBox
    Public WithEvents optLockoutOff As DorteTia.VB6Library.VB6OptionButton
    Public WithEvents lblLockout1 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLockout2 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLockout3 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLockout4 As DorteTia.VB6Library.VB6Label
    Public WithEvents lblLockout5 As DorteTia.VB6Library.VB6Label
End Class
