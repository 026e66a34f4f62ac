<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNewFlashQuerier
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
        Me.CtlNestView1 = New ctlNestView()
        Me.SuspendLayout()
        '
        'CtlNestView1
        '
        Me.CtlNestView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlNestView1.Location = New System.Drawing.Point(0, 0)
        Me.CtlNestView1.Name = "CtlNestView1"
        Me.CtlNestView1.Size = New System.Drawing.Size(288, 261)
        Me.CtlNestView1.TabIndex = 0
        '
        'frmNewFlashQuerier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(288, 261)
        Me.Controls.Add(Me.CtlNestView1)
        Me.Name = "frmNewFlashQuerier"
        Me.Text = "FlashQuerier"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CtlNestView1 As ctlNestView
End Class
