Partial Class VB6UserControl

    ''' <summary>
    ''' The surface the graphic methods draw on: with AutoRedraw the persistent layer, inside a
    ''' double-buffered Paint event the paint buffer, else a new Graphics of the control. Every call
    ''' is paired with ReleaseGraphics.
    ''' </summary>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        If AutoRedraw Then Return VB6Form.AllocateBufferedGraphics(Me, AutoRedrawContext, AutoRedrawGraphics, AutoRedrawRect, BackColor)
        If UseDoubleBufferGraphics Then Return GetDoubleBufferGraphics()
        Return Me.CreateGraphics()
    End Function

    ''' <summary>The buffer the Paint event draws into; OnPaint renders and drops it.</summary>
    Private Function GetDoubleBufferGraphics() As Graphics
        Return VB6Form.AllocateBufferedGraphics(Me, DoubleBufferContext, DoubleBufferGraphics, DoubleBufferRect, BackColor)
    End Function

End Class
