Imports DorteTia.VB6Library

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAbout
    Inherits VB6Form

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)

        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    Public WithEvents cmdRegister As VB6CommandButton
    Public WithEvents cmdLicense As VB6CommandButton
    Public WithEvents Text1 As VB6TextBox
    Public WithEvents MessageOK As VB6CommandButton
    Public WithEvents Picture1 As VB6PictureBox
    Public WithEvents lblBuildDate As VB6Label
    Public WithEvents Label1 As VB6Label
    Public WithEvents Image1 As VB6Image
    'Required by the VB6 Form designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the VB6 Form Editor
    'You can modify it using the VB6 Form Editor.  Do not modify it
    'using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.cmdRegister = New DorteTia.VB6Library.VB6CommandButton()
        Me.cmdLicense = New DorteTia.VB6Library.VB6CommandButton()
        Me.Text1 = New DorteTia.VB6Library.VB6TextBox()
        Me.MessageOK = New DorteTia.VB6Library.VB6CommandButton()
        Me.Picture1 = New DorteTia.VB6Library.VB6PictureBox()
        Me.lblBuildDate = New DorteTia.VB6Library.VB6Label()
        Me.Label1 = New DorteTia.VB6Library.VB6Label()
        Me.Image1 = New DorteTia.VB6Library.VB6Image()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdRegister
        '
        Me.cmdRegister.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRegister.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRegister.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRegister.Location = New System.Drawing.Point(26, 20)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.Size = New System.Drawing.Size(142, 27)
        Me.cmdRegister.TabIndex = 6
        Me.cmdRegister.Text = "Product Registration"
        Me.cmdRegister.UseVisualStyleBackColor = False
        '
        'cmdLicense
        '
        Me.cmdLicense.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLicense.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLicense.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLicense.Location = New System.Drawing.Point(270, 20)
        Me.cmdLicense.Name = "cmdLicense"
        Me.cmdLicense.Size = New System.Drawing.Size(142, 27)
        Me.cmdLicense.TabIndex = 2
        Me.cmdLicense.Text = "License Agreement"
        Me.cmdLicense.UseVisualStyleBackColor = False
        '
        'Text1
        '
        Me.Text1.BackColor = System.Drawing.Color.Silver
        Me.Text1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Text1.Location = New System.Drawing.Point(0, 268)
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.ScrollBars = DorteTia.VB6Library.VBRUN.ScrollBarConstants.vbVertical
        Me.Text1.Size = New System.Drawing.Size(437, 153)
        Me.Text1.TabIndex = 1
        Me.Text1.Text = resources.GetString("Text1.Text")
        '
        'MessageOK
        '
        Me.MessageOK.BackColor = System.Drawing.SystemColors.Control
        Me.MessageOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessageOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MessageOK.Location = New System.Drawing.Point(198, 224)
        Me.MessageOK.Name = "MessageOK"
        Me.MessageOK.Size = New System.Drawing.Size(57, 25)
        Me.MessageOK.TabIndex = 0
        Me.MessageOK.Text = "OK"
        Me.MessageOK.UseVisualStyleBackColor = False
        '
        'Picture1
        '
        Me.Picture1.Appearance = DorteTia.VB6Library.VB6AppearanceConstants.vbFlat
        Me.Picture1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Picture1.BorderStyle = DorteTia.VB6Library.VB6BorderStyleConstants.vbFixedSingle
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.ScaleMode = DorteTia.VB6Library.VBRUN.ScaleModeConstants.vbPoints
        Me.Picture1.Size = New System.Drawing.Size(441, 265)
        Me.Picture1.TabIndex = 5
        '
        'lblBuildDate
        '
        Me.lblBuildDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblBuildDate.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.lblBuildDate.Font = New System.Drawing.Font("Tahoma", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuildDate.ForeColor = System.Drawing.Color.White
        Me.lblBuildDate.Location = New System.Drawing.Point(384, 48)
        Me.lblBuildDate.Name = "lblBuildDate"
        Me.lblBuildDate.Size = New System.Drawing.Size(49, 23)
        Me.lblBuildDate.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.BackStyle = DorteTia.VB6Library.VB6BackStyleConstants.vbTransparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(392, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "  Build Date:   "
        '
        'Image1
        '
        Me.Image1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Image1.Location = New System.Drawing.Point(56, 128)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(69, 52)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 7
        Me.Image1.TabStop = False
        '
        'frmAbout
        '
        Me.AutoRedraw = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = DorteTia.VB6Library.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(437, 421)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdRegister)
        Me.Controls.Add(Me.cmdLicense)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.MessageOK)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.lblBuildDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Image1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(240, 253)
        Me.MaxButton = False
        Me.MinButton = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.ScaleHeight = 646.5795!
        Me.ScaleMode = DorteTia.VB6Library.VBRUN.ScaleModeConstants.vbUser
        Me.ScaleWidth = 360.4124!
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LockView"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
