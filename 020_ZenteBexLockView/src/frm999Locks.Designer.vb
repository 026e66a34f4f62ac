<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm999Locks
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

    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents chkOFF As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents txtPrefix As DorteTia.VB6Library.VB6TextBox
    Public WithEvents txtQty As DorteTia.VB6Library.VB6TextBox
    Public WithEvents Label5 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label4 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label3 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label2 As DorteTia.VB6Library.VB6Label
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.chkOFF = New DorteTia.VB6Library.VB6CheckBox()
        Me.txtPrefix = New DorteTia.VB6Library.VB6TextBox()
        Me.txtQty = New DorteTia.VB6Library.VB6TextBox()
        Me.Label5 = New DorteTia.VB6Library.VB6Label()
        Me.Label4 = New DorteTia.VB6Library.VB6Label()
        Me.Label3 = New DorteTia.VB6Library.VB6Label()
        Me.Label2 = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.txtSSNDigits = New DorteTia.VB6Library.VB6TextBox()
        Me.VB6Label1 = New DorteTia.VB6Library.VB6Label()
        Me.VB6Label2 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(196, 288)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(97, 37)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Just Do Normal Add"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(56, 288)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(89, 37)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK - Multi-Add"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'chkOFF
        '
        Me.chkOFF.BackColor = System.Drawing.SystemColors.Control
        Me.chkOFF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOFF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkOFF.Location = New System.Drawing.Point(24, 252)
        Me.chkOFF.Name = "chkOFF"
        Me.chkOFF.Size = New System.Drawing.Size(307, 21)
        Me.chkOFF.TabIndex = 6
        Me.chkOFF.Text = "TURN OFF 999 Locks (and just do normal add)"
        Me.chkOFF.UseVisualStyleBackColor = False
        '
        'txtPrefix
        '
        Me.txtPrefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrefix.Location = New System.Drawing.Point(120, 38)
        Me.txtPrefix.MaxLength = 11
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(113, 20)
        Me.txtPrefix.TabIndex = 3
        '
        'txtQty
        '
        Me.txtQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQty.Location = New System.Drawing.Point(238, 8)
        Me.txtQty.MaxLength = 3
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(45, 20)
        Me.txtQty.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label5.Location = New System.Drawing.Point(52, 174)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(235, 53)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "FYI: Lock Names, Serial Numbers and Setup Codes will be automatically generated f" &
    "or multi-add locks; fields may be left blank."
        '
        'Label4
        '
        Me.Label4.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(70, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(201, 33)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Your prefix will have a sequential number appended to each added lock"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(252, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "(11 char max)"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Lock Name Prefix?"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(219, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "How many of this lock do you want to add?"
        '
        'txtSSNDigits
        '
        Me.txtSSNDigits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSSNDigits.Location = New System.Drawing.Point(120, 122)
        Me.txtSSNDigits.MaxLength = 4
        Me.txtSSNDigits.Name = "txtSSNDigits"
        Me.txtSSNDigits.Size = New System.Drawing.Size(41, 20)
        Me.txtSSNDigits.TabIndex = 11
        Me.txtSSNDigits.Text = "0000"
        '
        'VB6Label1
        '
        Me.VB6Label1.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label1.Location = New System.Drawing.Point(41, 124)
        Me.VB6Label1.Name = "VB6Label1"
        Me.VB6Label1.Size = New System.Drawing.Size(70, 17)
        Me.VB6Label1.TabIndex = 10
        Me.VB6Label1.Text = "SSN Digits?"
        '
        'VB6Label2
        '
        Me.VB6Label2.BackColor = System.Drawing.SystemColors.Control
        Me.VB6Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VB6Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.VB6Label2.Location = New System.Drawing.Point(179, 124)
        Me.VB6Label2.Name = "VB6Label2"
        Me.VB6Label2.Size = New System.Drawing.Size(73, 13)
        Me.VB6Label2.TabIndex = 12
        Me.VB6Label2.Text = "(4 chars)"
        '
        'frm999Locks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(346, 337)
        Me.Controls.Add(Me.VB6Label2)
        Me.Controls.Add(Me.txtSSNDigits)
        Me.Controls.Add(Me.VB6Label1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkOFF)
        Me.Controls.Add(Me.txtPrefix)
        Me.Controls.Add(Me.txtQty)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.Name = "frm999Locks"
        Me.ShowInTaskbar = False
        Me.Text = "999 Locks"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtSSNDigits As DorteTia.VB6Library.VB6TextBox
    Public WithEvents VB6Label1 As DorteTia.VB6Library.VB6Label
    Public WithEvents VB6Label2 As DorteTia.VB6Library.VB6Label
End Class
