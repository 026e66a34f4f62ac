' Carries the ValidationError event between VB6-style handlers and a dispatch path that passes
' arguments as an object array. Raise and EventHandler pack the by-reference text and start
' position into a two-element array, hand it on, then read it back so changes made through the
' array reach their ByRef parameters. Dispatch unpacks the same array, calls the matching handler
' and writes the values back.
Namespace Events


	''' <summary>
	''' Dispatches the ValidationError event to single controls and to control arrays.
	''' </summary>
	Public Class VB6ValidationErrorEventDispatcher
		Inherits VB6EventDispatcherBase

		Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef invalidText As String, ByRef startPosition As Short)

		Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
			Dim invalidText As String = CType(args(0), String)
			Dim startPosition As Short = CType(args(1), Short)
			' A negative index marks a single control; otherwise the index is passed first to the
			' control-array handler, which shares the same ByRef text and position.
			If index < 0 Then CType(handler, VB6ValidationErrorEventHandler).Invoke(invalidText, startPosition) Else CType(handler, ArrayEventHandler).Invoke(index, invalidText, startPosition)
			args(0) = invalidText
			args(1) = startPosition
		End Sub

		' event interception handler
		Public Sub EventHandler(ByRef invalidText As String, ByRef startPosition As Short)
			Dim args() As Object = New Object() {invalidText, startPosition}
			Interceptor.DispatchEvent(args)
			invalidText = CStr(args(0))
			startPosition = CShort(args(1))
		End Sub

		'    entry point for raising the event
		Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef invalidText As String, ByRef startPosition As Short)
			Dim args() As Object = New Object() {invalidText, startPosition}
			VB6Utils.DispatchEvent(sender, eventName, args)
			invalidText = CStr(args(0))
			startPosition = CShort(args(1))
		End Sub

	End Class



End Namespace
