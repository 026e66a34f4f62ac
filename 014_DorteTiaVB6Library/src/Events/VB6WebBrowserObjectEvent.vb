' Passes a single browser object argument through a one-element Object array to typed handlers.
' EventHandler and Raise wrap pDisp for Interceptor.DispatchEvent or VB6Utils.DispatchEvent, and
' Dispatch unwraps it.
Namespace Events

Public Delegate Sub VB6WebBrowserObjectEventHandler(ByVal pDisp As Object)

Partial Public Class VB6WebBrowserObjectEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 1, "Invalid # of parameters!")


        Dim pDisp As Object = args(0)

        ' A negative index selects the plain delegate; otherwise the array form gets the index
        ' first. A handler of the other delegate type makes the cast throw.
        If index < 0 Then
            CType(handler, VB6WebBrowserObjectEventHandler)( _
    pDisp)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    pDisp)
        End If

    End Sub

    Public Sub EventHandler(ByVal pDisp As Object)
        Interceptor.DispatchEvent(New Object() {pDisp _
                                               })

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object)
        VB6Utils.DispatchEvent(sender, eventName, New Object() {pDisp _
                                                               })

    End Sub

End Class

End Namespace
