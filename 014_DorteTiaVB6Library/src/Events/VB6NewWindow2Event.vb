Namespace Events

''' <summary>
''' ppDisp is ByRef, so a handler may replace the object. It is written back at index 0 along with
''' Cancel.
''' </summary>
Public Delegate Sub VB6NewWindow2EventHandler(ByRef ppDisp As Object, ByRef Cancel As Boolean)

Partial Public Class VB6NewWindow2EventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Index is ByRef, but changes to it are not returned from Dispatch.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef ppDisp As Object, ByRef Cancel As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 2, "Invalid # of parameters!")


        ' ppDisp is not converted, so a replaced object of any type passes through.
        Dim ppDisp As Object = args(0)

        Dim Cancel As Boolean = CType(args(1), Boolean)

        If index < 0 Then
            CType(handler, VB6NewWindow2EventHandler)( _
    ppDisp, _
    Cancel)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    ppDisp, _
    Cancel)
        End If

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.
        args(0) = ppDisp

        args(1) = Cancel
    End Sub

    Public Sub EventHandler(ByRef ppDisp As Object, ByRef Cancel As Boolean)
        ' ppDisp goes at 0 and Cancel at 1, as Dispatch reads them.
        Dim args() As Object = {ppDisp, _
                                Cancel _
                               }

        Interceptor.DispatchEvent(args)

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.

        ppDisp = args(0)

        Cancel = CType(args(1), Boolean)

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef ppDisp As Object, ByRef Cancel As Boolean)
        Dim args() As Object = {ppDisp, _
                                Cancel _
                               }

        VB6Utils.DispatchEvent(sender, eventName, args)

        ' Both entries are read back, so a replaced object and a set Cancel both reach the sender.
        ppDisp = args(0)

        Cancel = CType(args(1), Boolean)

    End Sub

End Class

End Namespace
