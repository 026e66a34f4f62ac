' Passes the CommandStateChange event's command number and enabled flag through an Object array to
' typed handlers. EventHandler and Raise build a fresh two-element array for
' Interceptor.DispatchEvent or VB6Utils.DispatchEvent, and Dispatch unpacks it, with Command at
' slot 0 and Enable at slot 1.
Namespace Events

Public Delegate Sub VB6CommandStateChangeEventHandler(ByVal Command As Integer, ByVal Enable As Boolean)

Partial Public Class VB6CommandStateChangeEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal Command As Integer, ByVal Enable As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 2, "Invalid # of parameters!")


        Dim Command As Integer = CType(args(0), Integer)

        Dim Enable As Boolean = CType(args(1), Boolean)

        ' Both arguments are ByVal, so nothing is written back into args here, and the callers
        ' keep no array to read after dispatch.
        If index < 0 Then
            CType(handler, VB6CommandStateChangeEventHandler)( _
    Command, _
    Enable)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    Command, _
    Enable)
        End If

    End Sub

    Public Sub EventHandler(ByVal Command As Integer, ByVal Enable As Boolean)
        Interceptor.DispatchEvent(New Object() {Command, _
                                                Enable _
                                               })

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal command As Integer, ByVal enable As Boolean)
        VB6Utils.DispatchEvent(sender, eventName, New Object() {command, _
                                                                enable _
                                                               })

    End Sub

End Class

End Namespace
