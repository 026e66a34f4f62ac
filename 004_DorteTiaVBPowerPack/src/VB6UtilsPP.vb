''' <summary>
''' The VB6Utils control helpers for the PowerPacks shapes: a shape is not a control, so
''' its scale, container and events are those of the ShapeContainer that holds it.
''' </summary>
Friend Module VB6UtilsPP

    Function FromPixelX(ByVal shape As Shape, ByVal value As Integer, ByVal isSize As Boolean) As Single
        If shape.Parent Is Nothing Then Return value
        Return VB6Utils.FromPixelX(shape.Parent, value, isSize)
    End Function

    Function FromPixelY(ByVal shape As Shape, ByVal value As Integer, ByVal isSize As Boolean, ByVal ignoreMenu As Boolean) As Single
        If shape.Parent Is Nothing Then Return value
        Return VB6Utils.FromPixelY(shape.Parent, value, isSize, ignoreMenu)
    End Function

    Function ToPixelX(ByVal shape As Shape, ByVal value As Single, ByVal isSize As Boolean) As Integer
        If shape.Parent Is Nothing Then Return CInt(value)
        Return VB6Utils.ToPixelX(shape.Parent, value, isSize)
    End Function

    Function ToPixelY(ByVal shape As Shape, ByVal value As Single, ByVal isSize As Boolean, ByVal ignoreMenu As Boolean) As Integer
        If shape.Parent Is Nothing Then Return CInt(value)
        Return VB6Utils.ToPixelY(shape.Parent, value, isSize, ignoreMenu)
    End Function

    ''' <summary>The form or container control that the shape's ShapeContainer lies on.</summary>
    Function GetControlContainer(ByVal shape As Shape) As Object
        If shape.Parent Is Nothing Then Return Nothing
        Return VB6Utils.GetControlContainer(shape.Parent)
    End Function

    ''' <summary>0 brings the shape to the front of its container, any other value sends it back.</summary>
    Sub ZOrder(ByVal shape As Shape, ByVal position As Integer)
        If position = 0 Then shape.BringToFront() Else shape.SendToBack()
    End Sub

    ''' <summary>A VB6 line or shape has no mouse events: the form or container control under it
    ''' gets them, at the point in its own coordinates.</summary>
    Sub RaiseMouseEvent(ByVal shape As Shape, ByVal eventName As String, ByVal e As MouseEventArgs)
        If shape.Parent Is Nothing OrElse shape.Parent.Parent Is Nothing Then Exit Sub
        Dim host As Control = shape.Parent.Parent
        Dim pt = host.PointToClient(shape.Parent.PointToScreen(e.Location))
        Dim handler = host.GetType().GetMethod("On" & eventName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(MouseEventArgs)}, Nothing)
        handler.Invoke(host, {New MouseEventArgs(e.Button, e.Clicks, pt.X, pt.Y, e.Delta)})
    End Sub

    Function GetClientPrinter() As Object
        Return VB6Utils.GetClientPrinter()
    End Function

End Module
