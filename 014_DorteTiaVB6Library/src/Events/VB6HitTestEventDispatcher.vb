' Dispatches a hit-test event that carries x, y and a hit result, using the same pattern. Raise
' and EventHandler pack the ByRef values into an Object array, send it on and read it back.
' Dispatch unpacks the array, invokes the handler and writes the results back into it.
Option Explicit On
Option Strict On

Namespace Events

    Public Class VB6HitTestEventDispatcher
        Inherits VB6EventDispatcherBase

        Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)

        Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
            Dim x As Single = CSng(args(0))
            Dim y As Single = CSng(args(1))
            ' Option Strict On forces these explicit conversions. A value in the array outside the
            ' Short range makes CShort throw an OverflowException.
            Dim hitResult As Short = CShort(args(2))
            If index < 0 Then
                CType(handler, VB6HitTestEventHandler).Invoke(x, y, hitResult)
            Else
                CType(handler, ArrayEventHandler).Invoke(index, x, y, hitResult)
            End If
            args(0) = x
            args(1) = y
            args(2) = hitResult
        End Sub

        Public Sub EventHandler(ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)
            Dim args() As Object = {x, y, hitResult}
            Interceptor.DispatchEvent(args)
            x = CSng(args(0))
            y = CSng(args(1))
            hitResult = CShort(args(2))
        End Sub
        Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)
            Dim args() As Object = {x, y, hitResult}
            VB6Utils.DispatchEvent(sender, eventName, args)
            x = CSng(args(0))
            y = CSng(args(1))
            hitResult = CShort(args(2))
        End Sub

    End Class

End Namespace
