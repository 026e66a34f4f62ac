' Routes the DocumentComplete event, a browser object plus its URL, through an Object array to
' typed handlers. EventHandler builds the array, hands it to Interceptor.DispatchEvent and copies
' slot 1 back into its ByRef URL. Dispatch copies a handler's URL change into that slot.
Namespace Events

Public Delegate Sub VB6DocumentCompleteEventHandler(ByVal pDisp As Object, ByRef URL As Object)

Partial Public Class VB6DocumentCompleteEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object, ByRef URL As Object)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 2, "Invalid # of parameters!")


        Dim pDisp As Object = args(0)

        Dim URL As Object = args(1)

        If index < 0 Then
            CType(handler, VB6DocumentCompleteEventHandler)( _
    pDisp, _
    URL)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    pDisp, _
    URL)
        End If

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.
        args(1) = URL
    End Sub

    Public Sub EventHandler(ByVal pDisp As Object, ByRef URL As Object)
        Dim args() As Object = New Object() {pDisp, _
                                                URL _
                                               }
        Interceptor.DispatchEvent(args)
        URL = args(1)

    End Sub

    ''' <summary>
    ''' Unlike EventHandler, url is taken ByVal and the array is not kept, so a URL changed by a
    ''' handler never reaches the caller of Raise.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByVal url As Object)
        VB6Utils.DispatchEvent(sender, eventName, New Object() {pDisp, _
                                                                url _
                                                               })

    End Sub

End Class

End Namespace
