Partial Class VB6Form

    ''' <summary>
    ''' The surface the graphic methods draw on: with AutoRedraw the persistent layer, inside a
    ''' double-buffered Paint event the paint buffer, else a new Graphics of the form. Every call
    ''' is paired with ReleaseGraphics.
    ''' </summary>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        If AutoRedraw Then Return AllocateBufferedGraphics(Me, AutoRedrawContext, AutoRedrawGraphics, AutoRedrawRect, BackColor)
        If UseDoubleBufferGraphics Then Return GetDoubleBufferGraphics()
        Return Me.CreateGraphics()
    End Function

    ''' <summary>The buffer the Paint event draws into; OnPaint renders and drops it.</summary>
    Private Function GetDoubleBufferGraphics() As Graphics
        Return AllocateBufferedGraphics(Me, DoubleBufferContext, DoubleBufferGraphics, DoubleBufferRect, BackColor)
    End Function

    ''' <summary>
    ''' Makes sure the buffer covers the client area of the control (a new one starts filled with
    ''' the back color; a grown one keeps what was drawn) and returns its Graphics.
    ''' </summary>
    Friend Shared Function AllocateBufferedGraphics(ByVal owner As Control, ByRef context As BufferedGraphicsContext, ByRef buffer As BufferedGraphics, ByRef rect As Rectangle, ByVal backColor As Color) As Graphics
        Dim wanted As New Rectangle(0, 0, Math.Max(owner.ClientSize.Width, 1), Math.Max(owner.ClientSize.Height, 1))
        If buffer IsNot Nothing AndAlso rect.Width >= wanted.Width AndAlso rect.Height >= wanted.Height Then Return buffer.Graphics
        If context Is Nothing Then context = New BufferedGraphicsContext()
        wanted = Rectangle.Union(wanted, rect)
        context.MaximumBuffer = New Size(wanted.Width + 1, wanted.Height + 1)
        Dim newBuffer As BufferedGraphics
        Using screenGr As Graphics = owner.CreateGraphics()
            newBuffer = context.Allocate(screenGr, wanted)
        End Using
        newBuffer.Graphics.Clear(backColor)
        If buffer IsNot Nothing Then
            buffer.Render(newBuffer.Graphics)
            buffer.Dispose()
        End If
        buffer = newBuffer
        rect = wanted
        Return buffer.Graphics
    End Function

End Class
