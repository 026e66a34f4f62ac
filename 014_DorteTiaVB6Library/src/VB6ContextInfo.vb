Imports System.Runtime.InteropServices
Imports System.EnterpriseServices

<VB6Object("COMSVCSLib.ContextInfo")>
Public Class VB6ContextInfo

	' *************************************
	' *          ContextInfo methods      *
	' *************************************

	''' <summary>
	''' Retrieves an identifier that can be passed to a command line utility such as Microsoft's CDEDIT, or the Transaction Statistics dialog box in Microsoft's Component Services administrative tool.
	''' </summary>
	Public Function GetActivityId() As String

		' ContextUtil reads the current COM+ context. Outside such a context these calls throw
		' instead of returning an empty value.
		Return ContextUtil.ActivityId.ToString()
	End Function

	''' <summary>
	''' Retrieves the context identifier of the object associated with the current object context.
	''' </summary>
	Public Function GetContextId() As String

		Return ContextUtil.ContextId.ToString()
	End Function

	''' <summary>
	''' Retrieves a string value that represents the current COM+ transaction identifier.
	''' </summary>
	Public Function GetTransactionId() As String

		Return ContextUtil.TransactionId.ToString()
	End Function

	''' <summary>
	''' Indicates whether the current object is running in a transaction.
	''' </summary>
	Public Function IsInTransaction() As Boolean

		' Needs a COM+ context, like the identifier methods.
		Return ContextUtil.IsInTransaction
	End Function

	''' <summary>
	''' #NotSupported - Retrieves a reference to the transaction under which the current object is executing.
	''' </summary>
	<VB6Annotation(WarningID:=VB6WarningID.ContextInfo_GetTransaction)>
	<Obsolete("The GetTransaction method isn't supported and always returns Nothing.")>
	Public Function GetTransaction() As Object

		' Always returns Nothing, so callers must handle Nothing rather than a transaction object.
		Return Nothing
	End Function

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ContextInfo
		Return VB6Variant.ConvertToType(Of VB6ContextInfo)(var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6ContextInfo) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6ContextInfo)(obj)
	End Operator

End Class
