<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class memView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pbFlashMap = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pbMemBlk = New System.Windows.Forms.PictureBox()
        Me.txtMemBlk = New System.Windows.Forms.TextBox()
        Me.lblMemBlk = New System.Windows.Forms.Label()
        CType(Me.pbFlashMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbMemBlk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbFlashMap
        '
        Me.pbFlashMap.Location = New System.Drawing.Point(0, 0)
        Me.pbFlashMap.Name = "pbFlashMap"
        Me.pbFlashMap.Size = New System.Drawing.Size(1024, 896)
        Me.pbFlashMap.TabIndex = 0
        Me.pbFlashMap.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'pbMemBlk
        '
        Me.pbMemBlk.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pbMemBlk.Location = New System.Drawing.Point(1024, 32)
        Me.pbMemBlk.Name = "pbMemBlk"
        Me.pbMemBlk.Size = New System.Drawing.Size(192, 280)
        Me.pbMemBlk.TabIndex = 1
        Me.pbMemBlk.TabStop = False
        '
        'txtMemBlk
        '
        Me.txtMemBlk.Location = New System.Drawing.Point(1031, 2)
        Me.txtMemBlk.Name = "txtMemBlk"
        Me.txtMemBlk.Size = New System.Drawing.Size(136, 22)
        Me.txtMemBlk.TabIndex = 2
        '
        'lblMemBlk
        '
        Me.lblMemBlk.AutoSize = True
        Me.lblMemBlk.Location = New System.Drawing.Point(1178, 5)
        Me.lblMemBlk.Name = "lblMemBlk"
        Me.lblMemBlk.Size = New System.Drawing.Size(51, 17)
        Me.lblMemBlk.TabIndex = 3
        Me.lblMemBlk.Text = "Label1"
        '
        'memView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1284, 911)
        Me.Controls.Add(Me.lblMemBlk)
        Me.Controls.Add(Me.txtMemBlk)
        Me.Controls.Add(Me.pbMemBlk)
        Me.Controls.Add(Me.pbFlashMap)
        Me.Name = "memView"
        Me.Text = "memView"
        CType(Me.pbFlashMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbMemBlk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbFlashMap As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pbMemBlk As System.Windows.Forms.PictureBox
    Friend WithEvents txtMemBlk As System.Windows.Forms.TextBox
    Friend WithEvents lblMemBlk As System.Windows.Forms.Label
End Class
