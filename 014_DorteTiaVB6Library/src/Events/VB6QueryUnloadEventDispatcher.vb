Imports DorteTia.VB6Library.Events

Namespace Events

''' <summary>
''' Dispatches the VB6 QueryUnload event.
''' </summary>
Public Class VB6QueryUnloadEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Invokes a type-specific handler.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' Arguments are read by position: args(0) is cancel and args(1) is unloadMode, the order
        ' in which EventHandler and Raise build the array.
        Dim a1 = CType(args(0), Short)
        Dim a2 = CType(args(1), Short)

        ' A negative index marks a plain handler. Zero or above is a control array element, which
        ' also receives its index.
        If index < 0 Then
            CType(handler, VB6QueryUnloadEventHandler).Invoke(a1, a2)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, a1, a2)
        End If

        ' The handler's cancel value reaches the caller only through this array slot.
        args(0) = a1
    End Sub

    ''' <summary>
    ''' Raises the event for all handlers.
    ''' </summary>
    Public Sub EventHandler(ByRef cancel As Short, ByRef unloadMode As Short)
        ' The event arguments are passed inside an array which is
        ' returned to the interceptor.
        Dim args = New Object() {cancel, unloadMode}
        Interceptor.DispatchEvent(args)
        ' Read back after dispatch so that changes made by handlers reach the ByRef arguments.
        cancel = CType(args(0), Short)
        unloadMode = CType(args(1), Short)
    End Sub

    ''' <summary>
    ''' Handler for control array elements, which also receive the index.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cancel As Short, ByRef unloadMode As Short)

    ''' <summary>
    ''' Raise the event for a component and provide parameters.
    ''' </summary>
    ''' <remarks>
    ''' Make sure arguments are in the correct order and the correct type. Wrong usage can lead to
    ''' runtime exceptions.
    ''' </remarks>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cancel As Short, ByRef unloadMode As Short)
        ' The event arguments are passed inside an array which is
        ' returned to the interceptor.
        Dim args = New Object() {cancel, unloadMode}
        VB6Utils.DispatchEvent(sender, eventName, args)
        cancel = CType(args(0), Short)
        unloadMode = CType(args(1), Short)
    End Sub
End Class
End Namespace
