' Carries the five arguments of the NavigateError event through an Object array so typed handlers
' can read and change them. The order is fixed: pDisp, URL, Frame, StatusCode, then Cancel at slot
' 4. EventHandler and Raise build the array, pass it to Interceptor.DispatchEvent or
' VB6Utils.DispatchEvent and then copy slots 1 to 4 back into their ByRef parameters. Dispatch
' unpacks the array for one handler and stores that handler's ByRef results back into it.
Namespace Events

Public Delegate Sub VB6NavigateErrorEventHandler(ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)

Partial Public Class VB6NavigateErrorEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 5, "Invalid # of parameters!")


        Dim pDisp As Object = args(0)

        Dim URL As Object = args(1)

        Dim Frame As Object = args(2)

        Dim StatusCode As Object = args(3)

        ' Only Cancel is cast; URL, Frame and StatusCode stay as Object and reach the handler with
        ' whatever type the sender put in.
        Dim Cancel As Boolean = CType(args(4), Boolean)

        If index < 0 Then
            CType(handler, VB6NavigateErrorEventHandler)( _
    pDisp, _
    URL, _
    Frame, _
    StatusCode, _
    Cancel)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    pDisp, _
    URL, _
    Frame, _
    StatusCode, _
    Cancel)
        End If

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.
        args(1) = URL

        args(2) = Frame

        args(3) = StatusCode

        args(4) = Cancel
    End Sub

    Public Sub EventHandler(ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)
        Dim args() As Object = {pDisp, _
                                URL, _
                                Frame, _
                                StatusCode, _
                                Cancel _
                               }

        Interceptor.DispatchEvent(args)

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.

        URL = args(1)

        Frame = args(2)

        StatusCode = args(3)

        ' If a handler set Cancel to True, for example, the True in slot 4 is what the caller now
        ' sees; a Nothing in that slot becomes False.
        Cancel = CType(args(4), Boolean)

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)
        Dim args() As Object = {pDisp, _
                                URL, _
                                Frame, _
                                StatusCode, _
                                Cancel _
                               }

        VB6Utils.DispatchEvent(sender, eventName, args)

        URL = args(1)

        Frame = args(2)

        StatusCode = args(3)

        Cancel = CType(args(4), Boolean)

    End Sub

End Class

End Namespace
