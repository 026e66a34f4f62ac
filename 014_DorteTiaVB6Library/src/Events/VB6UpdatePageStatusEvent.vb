Namespace Events

''' <summary>
''' nPage and fDone are ByRef Objects and both return to the caller. pDisp does not.
''' </summary>
Public Delegate Sub VB6UpdatePageStatusEventHandler(ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)

Partial Public Class VB6UpdatePageStatusEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        ' Release builds drop this check, so a shorter array throws IndexOutOfRangeException
        ' below.
        Debug.Assert(args.Length = 3, "Invalid # of parameters!")


        Dim pDisp As Object = args(0)

        Dim nPage As Object = args(1)

        ' nPage and fDone are not converted, so any boxed value, including Nothing, passes
        ' through.
        Dim fDone As Object = args(2)

        If index < 0 Then
            CType(handler, VB6UpdatePageStatusEventHandler)( _
    pDisp, _
    nPage, _
    fDone)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    pDisp, _
    nPage, _
    fDone)
        End If

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.
        args(1) = nPage

        args(2) = fDone
    End Sub

    Public Sub EventHandler(ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)
        ' The order pDisp, nPage, fDone must match the indexes Dispatch reads and writes.
        Dim args() As Object = {pDisp, _
                                nPage, _
                                fDone _
                               }

        Interceptor.DispatchEvent(args)

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.

        nPage = args(1)

        fDone = args(2)

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)
        Dim args() As Object = {pDisp, _
                                nPage, _
                                fDone _
                               }

        VB6Utils.DispatchEvent(sender, eventName, args)

        ' Indexes 1 and 2 are read back. pDisp at index 0 is input only.
        nPage = args(1)

        fDone = args(2)

    End Sub

End Class

End Namespace
