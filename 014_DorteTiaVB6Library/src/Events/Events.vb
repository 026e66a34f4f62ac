' Typed adapters between event handlers that take ByRef parameters and an Object-array dispatch
' path, with one class per event signature. Raise packs the caller's ByRef values into an array,
' passes it to VB6Utils.DispatchEvent with the sender and event name, and copies it back.
' EventHandler does the same through Interceptor. Dispatch is the receiving end: it unpacks the
' array, calls the handler and writes the values back, so a handler's edits reach the original
' caller.
Namespace Events

    Public Class VB6AsyncPropertyEventDispatcher
        Inherits VB6EventDispatcherBase

        Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef prop As VB6AsyncProperty)

        ''' <summary>
        ''' A negative index selects the plain handler type, and zero or more selects
        ''' ArrayEventHandler. For example, index 2 calls it with 2 first. Changes a handler makes
        ''' to index are not returned, because index is ByVal here.
        ''' </summary>
        Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
            Dim prop As VB6AsyncProperty = CType(args(0), VB6AsyncProperty)
            If index < 0 Then
                CType(handler, VB6AsyncPropertyEventHandler).Invoke(prop)
            Else
                CType(handler, ArrayEventHandler).Invoke(index, prop)
            End If
            args(0) = prop
        End Sub

        Public Sub EventHandler(ByRef prop As VB6AsyncProperty)
            Dim args() As Object = {prop}
            Interceptor.DispatchEvent(args)
            prop = CType(args(0), VB6AsyncProperty)
        End Sub
        Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef prop As VB6AsyncProperty)
            Dim args() As Object = {prop}
            VB6Utils.DispatchEvent(sender, eventName, args)
            prop = CType(args(0), VB6AsyncProperty)
        End Sub

    End Class

    Public Class VB6GetDataMemberEventDispatcher
        Inherits VB6EventDispatcherBase

        Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef dataMember As String, ByRef data As Object)

        Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
            Dim dataMember As String = CStr(args(0))
            ' data stays Object with no conversion, so any value, Nothing included, passes through
            ' unchanged.
            Dim data As Object = args(1)
            If index < 0 Then
                CType(handler, VB6GetDataMemberEventHandler).Invoke(dataMember, data)
            Else
                CType(handler, ArrayEventHandler).Invoke(index, dataMember, data)
            End If
            args(0) = dataMember
            args(1) = data
        End Sub

        Public Sub EventHandler(ByRef dataMember As String, ByRef data As Object)
            Dim args() As Object = {dataMember, data}
            Interceptor.DispatchEvent(args)
            dataMember = CStr(args(0))
            data = args(1)
        End Sub

        Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef dataMember As String, ByRef data As Object)
            Dim args() As Object = {dataMember, data}
            VB6Utils.DispatchEvent(sender, eventName, args)
            dataMember = CStr(args(0))
            data = args(1)
        End Sub

    End Class

End Namespace
