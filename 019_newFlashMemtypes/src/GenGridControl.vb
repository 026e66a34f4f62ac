''' <summary>
''' A grid of small text cells drawn on one control. The owner gives the cell positions
''' (ReqSetupInfo), and each cell's colours and text when it is drawn (ReqCellData); reqUpdate
''' redraws all cells, updateThing(row, column) one.
''' </summary>
Public Class GenGridControl
    Inherits Control

    Public Class textLine
        Public msg As String = ""
    End Class

    ''' <summary>What one cell shows.</summary>
    Public Class fullTextThing
        Public bgColor As Color = Color.White
        Public fgColor As Color = Color.Black
        Public border As Integer
        Public tl As New textLine
        Public Sub New()
        End Sub
        Public Sub New(bg As Color, fg As Color, border As Integer, msg As String)
            setAll(bg, fg, border, msg)
        End Sub
        Public Sub setColors(bg As Color, fg As Color)
            bgColor = bg
            fgColor = fg
        End Sub
        Public Sub setAll(bg As Color, fg As Color, border As Integer, msg As String)
            setColors(bg, fg)
            Me.border = border
            tl.msg = msg
        End Sub
    End Class

    Public Class ggReqSetupEventArgs
        Inherits EventArgs
        Public XCoords As Integer()
        Public YCoords As Integer()
        Public Bounds As Rectangle
        Public bgColor As Color = SystemColors.Control
    End Class

    Public Class ggReqCellEventArgs
        Inherits EventArgs
        Public ReadOnly x As Integer
        Public ReadOnly y As Integer
        Public theDataItem As New fullTextThing
        Public Sub New(x As Integer, y As Integer)
            Me.x = x
            Me.y = y
        End Sub
    End Class

    Public Class ggPreUpdateNotifyEventArgs
        Inherits EventArgs
    End Class

    Public Class ggClickedEventArgs
        Inherits EventArgs
        Public ReadOnly X As Integer
        Public ReadOnly Y As Integer
        Public Sub New(x As Integer, y As Integer)
            Me.X = x
            Me.Y = y
        End Sub
    End Class

    Public Event ReqSetupInfo(sender As Object, e As ggReqSetupEventArgs)
    Public Event ReqCellData(sender As Object, e As ggReqCellEventArgs)
    Public Event PreUpdateNotify(sender As Object, e As ggPreUpdateNotifyEventArgs)
    Public Event clicked(sender As Object, e As ggClickedEventArgs)

    Private setup As ggReqSetupEventArgs

    Public Sub New()
        DoubleBuffered = True
        Font = New Font(FontFamily.GenericMonospace, 6.5F)
    End Sub

    Private Function getSetup() As ggReqSetupEventArgs
        If setup Is Nothing Then
            Dim e As New ggReqSetupEventArgs
            RaiseEvent ReqSetupInfo(Me, e)
            If e.XCoords Is Nothing OrElse e.YCoords Is Nothing Then Return Nothing
            setup = e
            If e.Bounds.Width > 0 Then Bounds = e.Bounds
            BackColor = e.bgColor
        End If
        Return setup
    End Function

    Private Function cellRect(s As ggReqSetupEventArgs, x As Integer, y As Integer) As Rectangle
        Dim w As Integer = If(x + 1 < s.XCoords.Length, s.XCoords(x + 1) - s.XCoords(x), 13)
        Dim h As Integer = If(y + 1 < s.YCoords.Length, s.YCoords(y + 1) - s.YCoords(y), 7)
        Return New Rectangle(s.XCoords(x), s.YCoords(y), Math.Max(w, 1), Math.Max(h, 1))
    End Function

    Public Sub reqUpdate()
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Invalidate))
    End Sub

    Public Sub updateThing(y As Integer, x As Integer)
        Dim s As ggReqSetupEventArgs = getSetup()
        If s Is Nothing OrElse Not IsHandleCreated OrElse x >= s.XCoords.Length OrElse y >= s.YCoords.Length Then Return
        Dim r As Rectangle = cellRect(s, x, y)
        BeginInvoke(New MethodInvoker(Sub() Invalidate(r)))
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        getSetup()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim s As ggReqSetupEventArgs = getSetup()
        If s Is Nothing Then Return
        RaiseEvent PreUpdateNotify(Me, New ggPreUpdateNotifyEventArgs)
        For y As Integer = 0 To s.YCoords.Length - 1
            For x As Integer = 0 To s.XCoords.Length - 1
                Dim r As Rectangle = cellRect(s, x, y)
                If Not e.ClipRectangle.IntersectsWith(r) Then Continue For
                Dim c As New ggReqCellEventArgs(x, y)
                RaiseEvent ReqCellData(Me, c)
                Dim t As fullTextThing = c.theDataItem
                Using bg As New SolidBrush(t.bgColor), fg As New SolidBrush(t.fgColor)
                    e.Graphics.FillRectangle(bg, r)
                    e.Graphics.DrawString(t.tl.msg, Font, fg, r.Location)
                End Using
                If t.border <> 0 Then
                    Using p As New Pen(Color.FromArgb(t.border))
                        e.Graphics.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
                    End Using
                End If
            Next
        Next
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim s As ggReqSetupEventArgs = getSetup()
        If s Is Nothing Then Return
        For y As Integer = 0 To s.YCoords.Length - 1
            For x As Integer = 0 To s.XCoords.Length - 1
                If cellRect(s, x, y).Contains(e.Location) Then
                    RaiseEvent clicked(Me, New ggClickedEventArgs(x, y))
                    Return
                End If
            Next
        Next
    End Sub
End Class
