Partial Class VB6UserControl

    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If HasBeenDisposed Then
            Exit Sub
        End If
        HasBeenDisposed = True
        If Not EventsAreDisabled() Then
            UserControl_Terminate_VB6()
        End If
        ReleaseHdc()
        Functions.DisposeClear(Of System.Drawing.Icon)(m_MouseIcon)
        If AutoRedrawGraphics IsNot Nothing AndAlso AutoRedrawGraphics.Graphics IsNot Nothing Then
            AutoRedrawGraphics.Graphics.Dispose()
        End If
        Functions.DisposeClear(Of System.Drawing.BufferedGraphics)(AutoRedrawGraphics)
        Functions.DisposeClear(Of System.Drawing.BufferedGraphicsContext)(AutoRedrawContext)
        PrintFont = Nothing
        If AmbientProps IsNot Nothing Then
            AmbientProps.Container = Nothing
            AmbientProps = Nothing
        End If
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ResetVariables()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        Me.AutoScaleMode = VB6Config.UserControlAutoScaleMode
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Name = "VB6UserControl"
        Me.ResumeLayout(False)
    End Sub

End Class
