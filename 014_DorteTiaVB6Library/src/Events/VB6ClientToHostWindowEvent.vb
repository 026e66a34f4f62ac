Namespace Events

''' <summary>
''' Both sizes are ByRef, so a handler can adjust them and the adjusted values return to the caller.
''' </summary>
Public Delegate Sub VB6ClientToHostWindowEventHandler(ByRef CX As Integer, ByRef CY As Integer)

Partial Public Class VB6ClientToHostWindowEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef CX As Integer, ByRef CY As Integer)

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Debug.Assert(args.Length = 2, "Invalid # of parameters!")


        ' Nothing converts to 0. A value that cannot convert to Integer throws
        ' InvalidCastException.
        Dim CX As Integer = CType(args(0), Integer)

        Dim CY As Integer = CType(args(1), Integer)

        ' A negative index means a single handler. Otherwise the indexed handler receives the
        ' index first.
        If index < 0 Then
            CType(handler, VB6ClientToHostWindowEventHandler)( _
    CX, _
    CY)
        Else
            CType(handler, ArrayEventHandler)( _
    index, _
    CX, _
    CY)
        End If

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.
        args(0) = CX

        args(1) = CY
    End Sub

    Public Sub EventHandler(ByRef CX As Integer, ByRef CY As Integer)
        ' CX goes at 0 and CY at 1, as Dispatch expects.
        Dim args() As Object = {CX, _
                                CY _
                               }

        Interceptor.DispatchEvent(args)

        ' -- Pass changes to ByRef parameters into the 'args' array so that chages
        ' -- of any handler will be passed in to further handlers or sender.

        CX = CType(args(0), Integer)

        CY = CType(args(1), Integer)

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef CX As Integer, ByRef CY As Integer)
        Dim args() As Object = {CX, _
                                CY _
                               }

        VB6Utils.DispatchEvent(sender, eventName, args)

        ' The array holds boxed copies, so CX and CY change only through these reads.
        CX = CType(args(0), Integer)

        CY = CType(args(1), Integer)

    End Sub

End Class

End Namespace
