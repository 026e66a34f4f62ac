<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Startup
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

    'Required by the VB6 Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the VB6 Form Designer
    'It can be modified using the VB6 Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tmrNotify = New DorteTia.VB6Library.VB6Timer(Me.components)
        Me.SuspendLayout()
        '
        'tmrNotify
        '
        Me.tmrNotify.Name = "tmrNotify"
        Me.tmrNotify.ParentForm = Me
        Me.tmrNotify.Name6 = "tmrNotify"
        Me.tmrNotify.Enabled = false
        Me.tmrNotify.Interval = 5000
        '
        'Startup
        '
        Me.Name = "Startup"
        Me.Caption = "Form1"
        Me.ShowInTaskbar = false
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.StartUpPosition = DorteTia.VB6Library.VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
        Me.Visible = false
        Me.Location = New System.Drawing.Point(-4, 0)
        Me.ClientSize = New System.Drawing.Size(312, 206)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Public WithEvents tmrNotify As DorteTia.VB6Library.VB6Timer

End Class
