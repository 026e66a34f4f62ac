<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNewFlashView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtQuery = New System.Windows.Forms.TextBox()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.VblockLister1 = New vblockLister()
        Me.HexView4k1 = New hexView4k()
        Me.JFlashOverview1 = New jFlashOverview()
        Me.JSParamView1 = New jSParamView()
        Me.SuspendLayout()
        '
        'txtQuery
        '
        Me.txtQuery.Location = New System.Drawing.Point(655, 268)
        Me.txtQuery.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtQuery.Name = "txtQuery"
        Me.txtQuery.Size = New System.Drawing.Size(112, 20)
        Me.txtQuery.TabIndex = 5
        '
        'btnQuery
        '
        Me.btnQuery.Location = New System.Drawing.Point(801, 254)
        Me.btnQuery.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(57, 25)
        Me.btnQuery.TabIndex = 6
        Me.btnQuery.Text = "vpQuery"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(640, 300)
        Me.txtResult.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ReadOnly = True
        Me.txtResult.Size = New System.Drawing.Size(218, 319)
        Me.txtResult.TabIndex = 7
        '
        'VblockLister1
        '
        Me.VblockLister1.Location = New System.Drawing.Point(11, 135)
        Me.VblockLister1.Margin = New System.Windows.Forms.Padding(2)
        Me.VblockLister1.Name = "VblockLister1"
        Me.VblockLister1.Size = New System.Drawing.Size(875, 98)
        Me.VblockLister1.TabIndex = 4
        '
        'HexView4k1
        '
        Me.HexView4k1.Location = New System.Drawing.Point(11, 268)
        Me.HexView4k1.Margin = New System.Windows.Forms.Padding(2)
        Me.HexView4k1.Name = "HexView4k1"
        Me.HexView4k1.pageNumber = 0
        Me.HexView4k1.Size = New System.Drawing.Size(592, 464)
        Me.HexView4k1.TabIndex = 2
        '
        'JFlashOverview1
        '
        Me.JFlashOverview1.Location = New System.Drawing.Point(10, 11)
        Me.JFlashOverview1.Margin = New System.Windows.Forms.Padding(2)
        Me.JFlashOverview1.Name = "JFlashOverview1"
        Me.JFlashOverview1.selectedPage = 0
        Me.JFlashOverview1.Size = New System.Drawing.Size(875, 120)
        Me.JFlashOverview1.TabIndex = 1
        '
        'JSParamView1
        '
        Me.JSParamView1.BackColor = System.Drawing.Color.Maroon
        Me.JSParamView1.Location = New System.Drawing.Point(10, 248)
        Me.JSParamView1.Margin = New System.Windows.Forms.Padding(2)
        Me.JSParamView1.Name = "JSParamView1"
        Me.JSParamView1.Size = New System.Drawing.Size(834, 16)
        Me.JSParamView1.TabIndex = 0
        '
        'frmNewFlashView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1151, 761)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.btnQuery)
        Me.Controls.Add(Me.txtQuery)
        Me.Controls.Add(Me.VblockLister1)
        Me.Controls.Add(Me.HexView4k1)
        Me.Controls.Add(Me.JFlashOverview1)
        Me.Controls.Add(Me.JSParamView1)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "frmNewFlashView"
        Me.Text = "frmNewFlashView"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents JSParamView1 As jSParamView
    Friend WithEvents JFlashOverview1 As jFlashOverview
    Friend WithEvents HexView4k1 As hexView4k
    Friend WithEvents VblockLister1 As vblockLister
    Friend WithEvents txtQuery As System.Windows.Forms.TextBox
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
End Class
