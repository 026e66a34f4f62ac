Namespace Events

''' <summary>
''' Cancel is the only value returned to the caller. ActiveDocument is ByVal.
''' </summary>
Public Delegate Sub VB6FileDownloadEventHandler(ByVal ActiveDocument As Boolean, ByRef Cancel As Boolean)

Partial Public Class VB6FileDownloadEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal ActiveDocument As Boolean, ByRef Cancel As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 2, "Invalid # of parameters!")


        ' Nothing reads as False for either flag.
        Dim ActiveDocument As Boolean = CType(args(0), Boolean)

        Dim Cancel As Boolean = CType(args(1), Boolean)

        ' A negative index selects the single handler. Otherwise the index is passed first.
        If index < 0 Then
            CType(handler, VB6FileDownloadEventHandler)( _
    ActiveDocument, _
    Cancel)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    ActiveDocument, _
    Cancel)
        End If

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.
        args(1) = Cancel
    End Sub

    Public Sub EventHandler(ByVal ActiveDocument As Boolean, ByRef Cancel As Boolean)
        ' The array is kept in a local so Cancel can be read from index 1 after dispatch.
        Dim args() As Object = {ActiveDocument, _
                                Cancel _
                               }

        Interceptor.DispatchEvent(args)

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.

        Cancel = CType(args(1), Boolean)

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal ActiveDocument As Boolean, ByRef Cancel As Boolean)
        Dim args() As Object = {ActiveDocument, _
                                Cancel _
                               }

        VB6Utils.DispatchEvent(sender, eventName, args)

        ' Only index 1 is read back. ActiveDocument at index 0 is input only.
        Cancel = CType(args(1), Boolean)

    End Sub

End Class

End Namespace
