' Carries a remote-data error event between typed handlers and an object-array dispatch pipeline.
' EventHandler and Raise pack the seven arguments into an array, send it on, then read Description
' and CancelDisplay back, since those are the ByRef parameters. Dispatch does the reverse: it
' unpacks the array, calls the typed delegate, and writes the two changeable values back into the
' same slots.
Imports System.Windows.Forms

Namespace Events

Public Class VB6RemoteDataErrorEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Sub EventHandler(ByVal Number As Integer, _
                         ByRef Description As String, _
                         ByVal Scode As Integer, _
                         ByVal Source As String, _
                         ByVal HelpFile As String, _
                         ByVal HelpContext As Integer, _
                         ByRef CancelDisplay As Boolean)
        ' Slot order must match what Dispatch reads: Description sits at 1 and CancelDisplay at 6.
        Dim args() As Object = New Object() {Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay}
        Interceptor.DispatchEvent(args)
        ' Reads back what a handler may have changed, so a handler that sets CancelDisplay True
        ' reaches the original ByRef caller.
        Description = CStr(args(1))
        CancelDisplay = CBool(args(6))
    End Sub

    ''' <summary>
    ''' The handler must be castable to the delegate chosen by index, or CType throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
        Dim Number As Integer = CInt(args(0))
        Dim Description As String = CStr(args(1))
        Dim Scode As Integer = CInt(args(2))
        Dim Source As String = CStr(args(3))
        Dim HelpFile As String = CStr(args(4))
        Dim HelpContext As Integer = CInt(args(5))
        Dim CancelDisplay As Boolean = CBool(args(6))
        If index < 0 Then   ' index not set
            ' Handlers receive local copies, so their edits reach the caller only through the
            ' write-back below.
            CType(handler, VB6RemoteDataErrorEventHandler).Invoke(Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay)
        End If
        ' Copy back values of params possibly modified by user
        args(1) = Description
        args(6) = CancelDisplay
    End Sub

    ''' <summary>
    ''' Unlike EventHandler, this routes through VB6Utils.DispatchEvent using the sender and the
    ''' event name.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal Number As Integer, _
                         ByRef Description As String, _
                         ByVal Scode As Integer, _
                         ByVal Source As String, _
                         ByVal HelpFile As String, _
                         ByVal HelpContext As Integer, _
                         ByRef CancelDisplay As Boolean)
        Dim args() As Object = New Object() {Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay}
        DorteTia.VB6Library.VB6Utils.DispatchEvent(sender, eventName, args)
        Description = CStr(args(1))
        CancelDisplay = CBool(args(6))
    End Sub

    ''' <summary>
    ''' Used by Dispatch when index is zero or more, with the index passed as the leading argument.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, _
                                    ByVal Number As Integer, _
                                    ByRef Description As String, _
                                    ByVal Scode As Integer, _
                                    ByVal Source As String, _
                                    ByVal HelpFile As String, _
                                    ByVal HelpContext As Integer, _
                                    ByRef CancelDisplay As Boolean)
End Class

End Namespace
