<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRouteTestMsg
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
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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

    Public WithEvents chkVox2 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents cmdCancel As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents cmdOK As DorteTia.VB6Library.VB6CommandButton
    Public WithEvents chkEmail As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkSMS As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkVox1 As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents chkPager As DorteTia.VB6Library.VB6CheckBox
    Public WithEvents Label1 As DorteTia.VB6Library.VB6Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRouteTestMsg))
        Me.chkVox2 = New DorteTia.VB6Library.VB6CheckBox()
        Me.cmdCancel = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.chkEmail = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkSMS = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkVox1 = New DorteTia.VB6Library.VB6CheckBox()
        Me.chkPager = New DorteTia.VB6Library.VB6CheckBox()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.SuspendLayout()
        '
        'chkVox2
        '
        Me.chkVox2.BackColor = System.Drawing.SystemColors.Control
        Me.chkVox2.Enabled = False
        Me.chkVox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVox2.Location = New System.Drawing.Point(66, 151)
        Me.chkVox2.Name = "chkVox2"
        Me.chkVox2.Size = New System.Drawing.Size(129, 19)
        Me.chkVox2.TabIndex = 8
        Me.chkVox2.Text = "Voice Device 2"
        Me.chkVox2.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(145, 239)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 27)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(66, 239)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 27)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'chkEmail
        '
        Me.chkEmail.BackColor = System.Drawing.SystemColors.Control
        Me.chkEmail.Enabled = False
        Me.chkEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEmail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEmail.Location = New System.Drawing.Point(66, 48)
        Me.chkEmail.Name = "chkEmail"
        Me.chkEmail.Size = New System.Drawing.Size(129, 19)
        Me.chkEmail.TabIndex = 4
        Me.chkEmail.Text = " Email"
        Me.chkEmail.UseVisualStyleBackColor = False
        '
        'chkSMS
        '
        Me.chkSMS.BackColor = System.Drawing.SystemColors.Control
        Me.chkSMS.Enabled = False
        Me.chkSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSMS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSMS.Location = New System.Drawing.Point(66, 82)
        Me.chkSMS.Name = "chkSMS"
        Me.chkSMS.Size = New System.Drawing.Size(129, 19)
        Me.chkSMS.TabIndex = 3
        Me.chkSMS.Text = "Text Device"
        Me.chkSMS.UseVisualStyleBackColor = False
        '
        'chkVox1
        '
        Me.chkVox1.BackColor = System.Drawing.SystemColors.Control
        Me.chkVox1.Enabled = False
        Me.chkVox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVox1.Location = New System.Drawing.Point(66, 117)
        Me.chkVox1.Name = "chkVox1"
        Me.chkVox1.Size = New System.Drawing.Size(128, 19)
        Me.chkVox1.TabIndex = 1
        Me.chkVox1.Text = "Voice Device 1"
        Me.chkVox1.UseVisualStyleBackColor = False
        '
        'chkPager
        '
        Me.chkPager.BackColor = System.Drawing.SystemColors.Control
        Me.chkPager.Enabled = False
        Me.chkPager.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPager.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPager.Location = New System.Drawing.Point(66, 186)
        Me.chkPager.Name = "chkPager"
        Me.chkPager.Size = New System.Drawing.Size(129, 19)
        Me.chkPager.TabIndex = 0
        Me.chkPager.Text = "Pager"
        Me.chkPager.UseVisualStyleBackColor = False
        Me.chkPager.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(34, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(205, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Select device(s) to receive test message:"
        '
        'frmRouteTestMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(270, 285)
        Me.Controls.Add(Me.chkVox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkEmail)
        Me.Controls.Add(Me.chkSMS)
        Me.Controls.Add(Me.chkVox1)
        Me.Controls.Add(Me.chkPager)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 4)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmRouteTestMsg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Route Test Message"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
