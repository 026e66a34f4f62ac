' Dispatches a selection-change event carrying a cancel flag that handlers may set. Dispatch
' unpacks both dates and the flag, calls the plain or indexed handler chosen by the sign of index,
' and stores the flag back in args(2). EventHandler and Raise read args(2) after dispatch so a
' handler's choice reaches their ByRef cancel.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports _VBImports = DorteTia.VB6Library
Imports _WFImports = System.Windows.Forms

Namespace Events
Public Class VB6SelChangeEventDispatcher
  Inherits VB6EventDispatcherBase

  Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal startDate As Date, ByVal endDate As Date, ByRef cancel As Boolean)

  Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
    Dim startDate As Date = VB6Methods.CDate6(args(0))
    Dim endDate As Date = VB6Methods.CDate6(args(1))
    ' CBool yields a local copy of the boxed flag; without the write-back below, a handler setting
    ' cancel to True would be lost.
    Dim cancel As Boolean = CBool(args(2))

    If index < 0 Then
      DirectCast(handler, VB6SelChangeEventHandler).Invoke(startDate, endDate, cancel)
    Else
      DirectCast(handler, ArrayEventHandler).Invoke(index, startDate, endDate, cancel)
    End If
    args(2) = cancel
  End Sub

  Public Sub EventHandler(ByVal startDate As Date, ByVal endDate As Date, ByRef cancel As Boolean)
    Dim args() As Object

    args = New Object() {startDate, endDate, cancel}

    Interceptor.DispatchEvent(args)
    cancel = CBool(args(2))
  End Sub

  Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal startDate As Date, ByVal endDate As Date, ByRef cancel As Boolean)
    Dim args() As Object

    args = New Object() {startDate, endDate, cancel}

    _VBImports.VB6Utils.DispatchEvent(sender, eventName, args)
    cancel = CBool(args(2))
  End Sub
End Class
End Namespace
