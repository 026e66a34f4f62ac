' Dispatches a bold-day query whose third argument, a Boolean array, carries results back from the
' handler. Dispatch unpacks the start date, count and array, calls the plain or indexed handler
' chosen by the sign of index, then writes the array back into args. EventHandler and Raise pack
' their arguments into an Object array and read element 2 after dispatch, so that write-back
' reaches their ByRef state parameter.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports _VBImports = DorteTia.VB6Library
Imports _WFImports = System.Windows.Forms

Namespace Events
Public Class VB6GetDayBoldEventDispatcher
  Inherits VB6EventDispatcherBase

  Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal startDate As Date, ByVal count As Short, ByRef state() As Boolean)

  Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
    Dim startDate As Date = VB6Methods.CDate6(args(0))
    Dim count As Short = CShort(args(1))
    Dim state() As Boolean = DirectCast(args(2), Boolean())

    If index < 0 Then
      DirectCast(handler, VB6GetDayBoldEventHandler).Invoke(startDate, count, state)
    Else
      DirectCast(handler, ArrayEventHandler).Invoke(index, startDate, count, state)
    End If
    ' The handler takes state ByRef and may replace the array instead of filling it, so the
    ' current reference is stored back for callers reading args(2).
    args(2) = state
  End Sub

  Public Sub EventHandler(ByVal startDate As Date, ByVal count As Short, ByRef state() As Boolean)
    Dim args() As Object

    args = New Object() {startDate, count, state}

    Interceptor.DispatchEvent(args)
    state = CType(args(2), Boolean())
  End Sub

  Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal startDate As Date, ByVal count As Short, ByRef state() As Boolean)
    Dim args() As Object

    args = New Object() {startDate, count, state}

    _VBImports.VB6Utils.DispatchEvent(sender, eventName, args)
    state = CType(args(2), Boolean())
  End Sub
End Class
End Namespace
