' Three event dispatchers that carry VB6-style event arguments, including ByRef ones, through an
' Object array. Raise and EventHandler pack the arguments in fixed slot order and hand the array
' to VB6Utils.DispatchEvent or Interceptor.DispatchEvent. Dispatch unpacks the slots into typed
' locals and invokes the matching handler delegate. It then writes the ByRef local back into its
' slot. The caller reads that slot after dispatch, so a handler's change reaches the original
' ByRef argument.
Option Strict On
Option Explicit On

Imports DorteTia.VB6Library.Events

Namespace Events

Public Class VB6CallbackKeyDownEventDispatcher
    Inherits VB6EventDispatcherBase

    ' RaiseEvent EventName (KeyCode, Shift, CallbackField, CallbackDate)
    Public Shared Sub Raise(sender As IVB6Component, eventName As String, keyCode As Short, shift As Short, callbackField As String, ByRef callbackDate As Date)
        ' Slot order must match the indexes Dispatch reads; slot 3 is the only ByRef value.
        Dim args() As Object = {keyCode, shift, callbackField, callbackDate}
        VB6Utils.DispatchEvent(sender, eventName, args)
        ' Reading slot 3 back is how a handler's new date reaches the caller's ByRef argument.
        callbackDate = CDate6(args(3))
    End Sub

    Public Overrides Sub Dispatch(handler As System.Delegate, index As Short, ParamArray args() As Object)
        Dim p1 As Short = CShort(args(0))
        Dim p2 As Short = CShort(args(1))
        Dim p3 As String = CStr(args(2))
        Dim p4 As Date = CDate6(args(3))
        ' A negative index selects the single-control delegate. Zero or above selects
        ' ArrayEventHandler, with the index passed first.
        If index < 0 Then
            CType(handler, VB6CallbackKeyDownEventHandler).Invoke(p1, p2, p3, p4)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, p1, p2, p3, p4)
        End If
        ' Without this write-back, Raise and EventHandler would read the unchanged date from the
        ' array.
        args(3) = p4
    End Sub

    Public Sub EventHandler(keyCode As Short, shift As Short, callbackField As String, ByRef callbackDate As Date)
        Dim args() As Object = {keyCode, shift, callbackField, callbackDate}
        Interceptor.DispatchEvent(args)
        callbackDate = CDate6(args(3))
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, keyCode As Short, shift As Short, callbackField As String, ByRef callbackDate As Date)

End Class

Public Class VB6DTPickerFormatEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Shared Sub Raise(sender As IVB6Component, eventName As String, callbackField As String, ByRef formattedString As String)
        Dim args() As Object = {callbackField, formattedString}
        VB6Utils.DispatchEvent(sender, eventName, args)
        formattedString = CStr(args(1))
    End Sub

    Public Overrides Sub Dispatch(handler As System.Delegate, index As Short, ParamArray args() As Object)
        Dim p1 As String = CStr(args(0))
        Dim p2 As String = CStr(args(1))
        If index < 0 Then
            CType(handler, VB6DTPickerFormatEventHandler).Invoke(p1, p2)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, p1, p2)
        End If
        ' Only slot 1 is written back, since formattedString is the only ByRef argument.
        args(1) = p2
    End Sub

    Public Sub EventHandler(callbackField As String, ByRef formattedString As String)
        Dim args() As Object = {callbackField, formattedString}
        Interceptor.DispatchEvent(args)
        formattedString = CStr(args(1))
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, callbackField As String, ByRef formattedString As String)

End Class

Public Class VB6FormatSizeEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Shared Sub Raise(sender As IVB6Component, eventName As String, callbackField As String, ByRef size As Short)
        Dim args() As Object = {callbackField, size}
        VB6Utils.DispatchEvent(sender, eventName, args)
        ' Example: Raise with size 10, a handler sets size to 12, Dispatch stores 12 in args(1),
        ' and size becomes 12 here.
        size = CShort(args(1))
    End Sub

    Public Overrides Sub Dispatch(handler As System.Delegate, index As Short, ParamArray args() As Object)
        Dim p1 As String = CStr(args(0))
        Dim p2 As Short = CShort(args(1))
        If index < 0 Then
            CType(handler, VB6FormatSizeEventHandler).Invoke(p1, p2)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, p1, p2)
        End If
        ' Returns the handler's size to args(1), where Raise or EventHandler reads it back.
        args(1) = p2
    End Sub

    Public Sub EventHandler(callbackField As String, ByRef size As Short)
        Dim args() As Object = {callbackField, size}
        Interceptor.DispatchEvent(args)
        size = CShort(args(1))
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, callbackField As String, ByRef size As Short)

End Class

End Namespace
