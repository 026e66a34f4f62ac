Imports System.EnterpriseServices

Public Class VB6MtsMethods

	Public Shared Function GetObjectContext() As VB6ObjectContext
		Try
			' Reading ContextId throws when the caller runs outside a COM+ context, and the Catch
			' turns that into Nothing; the value read is not kept.
			Dim id As Guid = ContextUtil.ContextId
			Return New VB6ObjectContext()
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	Public Shared Function GetObjectContext(ByVal name As String) As Object
		' Unlike the parameterless overload, no context probe happens first, so the lookup goes
		' straight to Item.
		Dim obj As New VB6ObjectContext()
		Return obj.Item(name)
	End Function

	<Obsolete("The RecycleSurrogate method isn't supported"), VB6Annotation(WarningID:=VB6WarningID.IMTxAS_RecycleSurrogate)> _
	Public Shared Sub RecycleSurrogate(ByVal lReasonCode As Integer)
		VB6Errors.UnsupportedMember(Nothing, "The RecycleSurrogate method isn't supported")
	End Sub

	<Obsolete("The SafeRef method isn't supported. This replacement method simply returns its argument."), VB6Annotation(WarningID:=VB6WarningID.IMTxAS_SafeRef)> _
	Public Shared Function SafeRef(ByVal vRefIn As Object) As Object
		Return vRefIn
	End Function

End Class
