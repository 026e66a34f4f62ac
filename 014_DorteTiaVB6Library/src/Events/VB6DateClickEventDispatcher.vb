' Routes a date-click event either to a plain handler or, for a control-array member, to a handler
' that also receives its index. Dispatch converts the first argument to a Date before invoking,
' while EventHandler and Raise pass the single date onward.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports _VBImports = DorteTia.VB6Library
Imports _WFImports = System.Windows.Forms

Namespace Events
Public Class VB6DateClickEventDispatcher
  Inherits VB6EventDispatcherBase

  Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal dateClicked As Date)

  Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
    Dim dateClicked As Date = VB6Methods.CDate6(args(0))

    ' A negative index marks a control outside an array, so the one-argument delegate is used; an
    ' index such as 2 instead goes first to ArrayEventHandler.
    If index < 0 Then
      DirectCast(handler, VB6DateClickEventHandler).Invoke(dateClicked)
    Else
      DirectCast(handler, ArrayEventHandler).Invoke(index, dateClicked)
    End If
  End Sub

  Public Sub EventHandler(ByVal dateClicked As Date)

    Interceptor.DispatchEvent(dateClicked)
  End Sub

  Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal dateClicked As Date)

    _VBImports.VB6Utils.DispatchEvent(sender, eventName, dateClicked)
  End Sub
End Class
End Namespace
