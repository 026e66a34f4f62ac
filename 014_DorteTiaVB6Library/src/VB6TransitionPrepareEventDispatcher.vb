' Moves the TransitionPrepare event between an object array and typed delegates. Raise and
' EventHandler pack transitionType, duration and tagVariant into an array, send it on, and copy
' the first two back into their ByRef parameters. Dispatch unpacks that array and calls the plain
' handler, or the ArrayEventHandler with the index first when the index is 0 or more. It then
' writes the possibly changed values back.
Imports DorteTia.VB6Library.ActiveTransition
Imports DorteTia.VB6Library.Events

Public Class VB6TransitionPrepareEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Same parameters as VB6TransitionPrepareEventHandler, with the index added in front.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, _
        ByRef transitionType As Constants_TransitionType, ByRef duration As Integer, ByVal tagVariant As Object)

    ' Functions
    Public Overrides Sub Dispatch(ByVal [handler] As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim transitionType As Constants_TransitionType = CType(args(0), Constants_TransitionType)
        Dim duration As Integer = CType(args(1), Integer)
        Dim tagVariant As Object = args(2)
        If (index < 0) Then
            CType([handler], VB6TransitionPrepareEventHandler).Invoke(transitionType, duration, tagVariant)
        Else
            CType([handler], ArrayEventHandler).Invoke(index, transitionType, duration, tagVariant)
        End If
        ' tagVariant is ByVal in both delegates, so it is not copied back.
        args(0) = transitionType
        args(1) = duration
    End Sub

    ' Events
    Public Sub EventHandler(ByRef transitionType As Constants_TransitionType, ByRef duration As Integer, ByVal tagVariant As Object)
        Dim args() As Object = New Object() {transitionType, duration, tagVariant}
        Interceptor.DispatchEvent(args)
        transitionType = args(0)
        duration = args(1)
    End Sub
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef transitionType As Constants_TransitionType, ByRef duration As Integer, ByVal tagVariant As Object)
        Dim args() As Object = New Object() {transitionType, duration, tagVariant}
        VB6Utils.DispatchEvent(sender, eventName, args)
        transitionType = args(0)
        duration = args(1)
    End Sub
End Class
