' Delivers progress updates, a current value and a maximum, to typed handlers through a
' two-element Object array. EventHandler and Raise only build the array and pass it to
' Interceptor.DispatchEvent or VB6Utils.DispatchEvent. Dispatch casts both slots back to Integer
' for one handler and writes nothing back, since neither value is ByRef.
Namespace Events

Public Delegate Sub VB6ProgressChangeEventHandler(ByVal Progress As Integer, ByVal ProgressMax As Integer)

Partial Public Class VB6ProgressChangeEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal Progress As Integer, ByVal ProgressMax As Integer)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 2, "Invalid # of parameters!")


        ' CType on a Nothing slot yields 0, so a missing value reaches the handler as zero instead
        ' of failing.
        Dim Progress As Integer = CType(args(0), Integer)

        Dim ProgressMax As Integer = CType(args(1), Integer)

        If index < 0 Then
            CType(handler, VB6ProgressChangeEventHandler)( _
    Progress, _
    ProgressMax)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    Progress, _
    ProgressMax)
        End If

    End Sub

    Public Sub EventHandler(ByVal Progress As Integer, ByVal ProgressMax As Integer)
        Interceptor.DispatchEvent(New Object() {Progress, _
                                                ProgressMax _
                                               })

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal progress As Integer, ByVal progressMax As Integer)
        VB6Utils.DispatchEvent(sender, eventName, New Object() {progress, _
                                                                progressMax _
                                                               })

    End Sub

End Class

End Namespace
