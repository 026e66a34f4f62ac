' Returns the account names of callers from SecurityCallContext.CurrentCall. The two creator-name
' methods are obsolete and simply return the matching caller name. The conversions to and from
' VB6Variant use the VB6Variant helpers.
Imports System.EnterpriseServices


<VB6Object("COMSVCSLib.SecurityProperty")>
Public Class VB6SecurityProperty

    '' Methods

    Public Function GetDirectCallerName() As String
        ' DirectCaller is the immediate caller in the chain.
        Return SecurityCallContext.CurrentCall.DirectCaller.AccountName
    End Function

    <VB6Annotation(WarningID:=VB6WarningID.SecurityProperty_GetDirectCreatorName), Obsolete("The GetDirectCreatorName method isn't supported and always returns the same value as the GetDirectCallerName method.")>
    Public Function GetDirectCreatorName() As String
        ' The creator name is not tracked separately, so this returns the direct caller's account
        ' name.
        Return GetDirectCallerName()
    End Function

    Public Function GetOriginalCallerName() As String
        ' OriginalCaller is the first caller in the chain, which may differ from the direct caller
        ' when calls pass through other components.
        Return SecurityCallContext.CurrentCall.OriginalCaller.AccountName
    End Function

    <VB6Annotation(WarningID:=VB6WarningID.SecurityProperty_GetOriginalCreatorName), Obsolete("The GetOriginalCreatorName method isn't supported and always returns the same value as the GetOriginalCallerName method.")>
    Public Function GetOriginalCreatorName() As String
        ' This returns the original caller's account name.
        Return GetOriginalCallerName()
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SecurityProperty
        Return VB6Variant.ConvertToType(Of VB6SecurityProperty)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6SecurityProperty) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SecurityProperty)(obj)
    End Operator

End Class
