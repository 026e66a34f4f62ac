Imports DorteTia.VB6Library.Events

Namespace Events

''' <summary>
''' This represents a VB6 event.
''' </summary>
Public Class VB6LinkExecuteEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Invokes a type-specific handler.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' args(0) is cmd and args(1) is cancel. A value of any other type fails the cast here.
        Dim a1 = CType(args(0), String)
        Dim a2 = CType(args(1), Short)

        ' A negative index selects the plain handler signature. Otherwise the control array
        ' delegate is used.
        If index < 0 Then
            CType(handler, VB6LinkExecuteEventHandler).Invoke(a1, a2)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, a1, a2)
        End If

        ' Both values are written back, so handler changes to cmd and cancel reach the caller.
        args(0) = a1
        args(1) = a2
    End Sub

    ''' <summary>
    ''' Raises the event for all handlers.
    ''' </summary>
    Public Sub EventHandler(ByRef cmd As String, ByRef cancel As Short)
        ' The event arguments are passed inside an array which is
        ' returned to the interceptor.
        Dim args = New Object() {cmd, cancel}
        Interceptor.DispatchEvent(args)
        cmd = CType(args(0), String)
        cancel = CType(args(1), Short)
    End Sub

    ''' <summary>
    ''' Handler for control array elements, which also receive the index.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cmd As String, ByRef cance As Short)

    ''' <summary>
    ''' Raise the event for a component container and provide parameters.
    ''' </summary>
    ''' <remarks>
    ''' Make sure arguments are in the correct order and the correct type. Wrong usage can lead to
    ''' runtime exceptions.
    ''' </remarks>
    Public Shared Sub Raise(ByVal sender As IVB6ComponentContainer, ByVal eventName As String, ByRef cmd As String, ByRef cancel As Short)
        ' The event arguments are passed inside an array which is
        ' returned to the interceptor.
        Dim args = New Object() {cmd, cancel}
        VB6Utils.DispatchEvent(sender, eventName, args)
        ' Results come from the array after dispatch, not from the values passed in.
        cmd = CType(args(0), String)
        cancel = CType(args(1), Short)
    End Sub
End Class
End Namespace
