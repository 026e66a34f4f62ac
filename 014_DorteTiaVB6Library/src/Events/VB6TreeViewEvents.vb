' ===============================================================================
'
' Class:	VB6TreeViewEvents
'
' Description:	
'		Collection of VB6 like emulation of the VB6 TreeView events.
'
' ===============================================================================
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Namespace Events

	''' -----------------------------------------------------------------------------
	''' Project	 : DorteTia.VB6Library
	''' Class	 : VB6AfterLabelEditEventDispatcher
	''' 
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Offers the possibility to dispatch specific VB6 events.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class VB6AfterLabelEditEventDispatcher
		Inherits VB6EventDispatcherBase

		''' <summary>
		''' Handlers for control arrays get this signature: the array index comes first, and cancel
		''' and newString are passed ByRef so a handler can change them.
		''' </summary>
		Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cancel As Short, ByRef newString As String)

		''' <summary>
		''' args(0) is cancel and args(1) is newString. A negative index picks the single-control
		''' VB6AfterLabelEditEventHandler, and any other index picks ArrayEventHandler.
		''' </summary>
		Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args() As Object)
			Dim cancel As Short = CShort(args(0))
			Dim newString As String = CStr(args(1))
			If index < 0 Then
				DirectCast(handler, VB6AfterLabelEditEventHandler).Invoke(cancel, newString)
			Else
				DirectCast(handler, ArrayEventHandler).Invoke(index, cancel, newString)
			End If
			' The handler's ByRef results go back into args, so whoever built the array can read
			' them. For example, a handler that sets cancel from 0 to 1 leaves args(0) = 1.
			args(0) = cancel
			args(1) = newString
		End Sub

		''' <summary>
		''' Both values are packed into an array before dispatch and read back from it afterwards.
		''' Without the read-back, changes made by handlers would never reach this method's ByRef
		''' caller.
		''' </summary>
		Public Sub EventHandler(ByRef cancel As Short, ByRef newString As String)
			Dim args() As Object = {cancel, newString}
			Interceptor.DispatchEvent(args)
			cancel = CShort(args(0))
			newString = CStr(args(1))
		End Sub

		''' <summary>
		''' This is the same pack, dispatch and read-back round trip, but it is sent through
		''' VB6Utils.DispatchEvent for the given sender and event name.
		''' </summary>
		Public Shared Sub Raise(sender As IVB6Component, eventName As String, ByRef cancel As Short, ByRef newString As String)
			Dim args() As Object = {cancel, newString}
			VB6Utils.DispatchEvent(sender, eventName, args)
			cancel = CShort(args(0))
			newString = CStr(args(1))
		End Sub

	End Class

	''' -----------------------------------------------------------------------------
	''' Project	 : DorteTia.VB6Library
	''' Class	 : VB6TreeNodeEventDispatcher
	''' 
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Offers the possibility to dispatch specific VB6 events.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Class VB6TreeNodeEventDispatcher
		Inherits VB6EventDispatcherBase

		''' <summary>
		''' The node is passed ByVal, so this dispatcher copies nothing back after the handler runs.
		''' </summary>
		Public Delegate Sub ArrayEventHandler(ByRef index As Short, node As VB6Node)

		''' <summary>
		''' A negative index calls the plain VB6TreeNodeEventHandler, and any other index calls
		''' ArrayEventHandler.
		''' </summary>
		Public Overrides Sub Dispatch(handler As [Delegate], index As Short, ParamArray args() As Object)
			Dim node As VB6Node = DirectCast(args(0), VB6Node)
			If index < 0 Then
				DirectCast(handler, VB6TreeNodeEventHandler).Invoke(node)
			Else
				DirectCast(handler, ArrayEventHandler).Invoke(index, node)
			End If
		End Sub

		Public Sub EventHandler(node As VB6Node)
			Interceptor.DispatchEvent(node)
		End Sub

		Public Shared Sub Raise(sender As IVB6Component, eventName As String, node As VB6Node)
			VB6Utils.DispatchEvent(sender, eventName, node)
		End Sub

	End Class

End Namespace
