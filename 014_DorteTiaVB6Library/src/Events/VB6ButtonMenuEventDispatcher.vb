' Routes intercepted button-menu events to user handlers, either singly or by control-array index.
' It mirrors the button dispatcher, with a VB6ButtonMenu as the argument.
Option Strict On
Option Explicit On


Namespace Events

  Public Class VB6ButtonMenuEventDispatcher : Inherits VB6EventDispatcherBase

#Region " Delegates "

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal buttonMenu As VB6ButtonMenu)
    ''' <summary>
    ''' A negative index calls the single handler. Any other index calls ArrayEventHandler with that
    ''' index.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
      Dim buttonMenu As VB6ButtonMenu = CType(args(0), VB6ButtonMenu)
      If index < 0 Then
        CType(handler, VB6ButtonMenuEventHandler).Invoke(buttonMenu)
      Else
        CType(handler, ArrayEventHandler).Invoke(index, buttonMenu)
      End If
    End Sub

#End Region

    Public Sub EventHandler(ByVal buttonMenu As VB6ButtonMenu)
      Me.Interceptor.DispatchEvent(buttonMenu)
    End Sub
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal buttonMenu As VB6ButtonMenu)
      VB6Utils.DispatchEvent(sender, eventName, buttonMenu)
    End Sub
  End Class

End Namespace
