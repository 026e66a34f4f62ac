' Adapts mouse events that carry Button, Shift, X and Y by value between a boxed argument array
' and typed delegate calls. Raise and EventHandler pack the four values in that order, and
' Dispatch unpacks them by position 0 to 3, so all three must keep the same order.
Option Explicit On
Option Strict On

Imports DorteTia.VB6Library.Internal

' ======================================================================================
' NOTE: This file defines the specific event dispatcher class for components raising
' mouse events with byval arguments.
' ======================================================================================
Public Class VB6ByValMouseEventDispatcher
    Inherits Events.VB6EventDispatcherBase

    ''' <summary>
    ''' Signature used for a control-array handler; the element index comes first and is passed
    ''' ByRef, ahead of the four mouse values.
    ''' </summary>
    Delegate Sub ArrayEventHandler(ByRef index As Short, Button As Short, Shift As Short, X As Single, Y As Single)

    Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args As Object())
        Dim Button As Short = CType(args.GetValue(0), Short)
        Dim Shift As Short = CType(args.GetValue(1), Short)
        Dim X As Single = CType(args.GetValue(2), Single)
        Dim Y As Single = CType(args.GetValue(3), Single)
        ' A negative index means a single control, so the plain by-value mouse handler is used;
        ' zero or above means a control-array element, and that index is passed ahead of the mouse
        ' values.
        If index < 0 Then
            CType(handler, VB6ByValMouseEventHandler).Invoke(Button, Shift, X, Y)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Button, Shift, X, Y)
        End If
    End Sub

    Public Sub EventHandler(Button As Short, Shift As Short, X As Single, Y As Single)
        Dim args As Object()
        args = New Object() {Button, Shift, X, Y}
        Interceptor.DispatchEvent(args)
    End Sub

    Public Shared Sub Raise(sender As IVB6Component, eventName As String, button As Short, shift As Short, x As Single, y As Single)
        Dim args As Object()
        args = New Object() {button, shift, x, y}
        VB6Utils.DispatchEvent(sender, eventName, args)
    End Sub

End Class
