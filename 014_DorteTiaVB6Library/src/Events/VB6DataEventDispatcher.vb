' Passes a DataErr/Response value pair to event handlers and returns any changes the handlers
' make. EventHandler and Raise box both values into an object array, hand it off for dispatch,
' then unbox it into their ByRef parameters. Dispatch chooses the handler delegate by index and
' writes the results back into the same array.
Namespace Events

    '''-----------------------------------------------------------------------------------------------
    ''' <summary>
    ''' VB6 event dispatcher for DataErr / Response events.
    ''' </summary>
    '''-----------------------------------------------------------------------------------------------
    Public Class VB6DataEventDispatcher
        Inherits VB6EventDispatcherBase

        Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef dataErr As Short, ByRef response As Short)

        Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
            Dim dataErr As Short = CShort(args(0))
            Dim response As Short = CShort(args(1))
            ' A negative index means a single control and calls the two-argument handler; zero or
            ' higher calls the array handler, which also receives the index.
            If index < 0 Then
                Call DirectCast(handler, VB6DataEventHandler).Invoke(dataErr, response)
            Else
                Call DirectCast(handler, ArrayEventHandler).Invoke(index, dataErr, response)
            End If
            ' Writing into args is the only way the handler's ByRef edits reach callers.
            args(0) = dataErr
            args(1) = response
        End Sub

        Public Sub EventHandler(ByRef dataErr As Short, ByRef response As Short)
            Dim args() As Object = {dataErr, response}
            Interceptor.DispatchEvent(args)
            ' The array is read back after dispatch so the caller sees any changed response.
            dataErr = CShort(args(0))
            response = CShort(args(1))
        End Sub

        Public Shared Sub Raise(ByVal sender As IVB6Component, _
                                ByVal eventName As String, _
                                ByRef dataErr As Short, _
                                ByRef response As Short)
            Dim args() As Object = {dataErr, response}
            VB6Utils.DispatchEvent(sender, eventName, args)
            dataErr = CShort(args(0))
            response = CShort(args(1))
        End Sub

    End Class

End Namespace
