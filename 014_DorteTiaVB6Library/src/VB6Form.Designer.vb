Partial Class VB6Form
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If HasBeenDisposed Then Return
        HasBeenDisposed = True

        VB6Forms.RemoveLoadedForm(Me)

        If Not VB6Utils.IsDesignMode Then
            Form_Terminate_VB6()
        End If

        ReleaseHdc()

        Functions.DisposeClear(m_MouseIcon)

        If AutoRedrawGraphics IsNot Nothing AndAlso AutoRedrawGraphics.Graphics IsNot Nothing Then
            AutoRedrawGraphics.Graphics.Dispose()
        End If
        Functions.DisposeClear(AutoRedrawGraphics)
        Functions.DisposeClear(AutoRedrawContext)

        If disposing AndAlso components IsNot Nothing Then
            'the form could keep painting after it was closed and disposed;
            'clearing the ContextMenuStrip prevents this
            Me.ContextMenuStrip = Nothing
            components.Dispose()
        End If

        VB6SpecialMethods.SetNothing6(m_DDEHelper)

        MyBase.Dispose(disposing)

        'reset the variables after all cleanup code has run
        ResetVariables()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'NOTE: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'VB6Form
        '
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ClientSize = New System.Drawing.Size(485, 308)
        Me.Name = "VB6Form"
        Me.ResumeLayout(False)

    End Sub

End Class
