' Exposes the COM+ object context by forwarding to the static members of
' System.EnterpriseServices.ContextUtil. These cover named properties, transaction votes, role
' checks and security state. ContextInfo and Security return a new wrapper on every read, and
' Count is fixed at zero. Instance creation goes through CreateObject6. The conversions to and
' from VB6Variant use the VB6Variant helpers.
Imports System.Runtime.InteropServices

Imports System.EnterpriseServices


<VB6Object("COMSVCSLib.ObjectContext", TypeLibrary:="COMSVCSLib", DefaultMember:="Item")>
Public Class VB6ObjectContext

    '' Properties

    Public ReadOnly Property ContextInfo() As VB6ContextInfo
        Get
            Return New VB6ContextInfo
        End Get
    End Property

    ''' <summary>
    ''' Item is the default member, so indexing the context object by a name returns that named
    ''' property of the current COM+ context.
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return ContextUtil.GetNamedProperty(name)
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.ObjectContext_Count), Obsolete("The Count property isn't supported and always returns zero.")>
    Public ReadOnly Property Count() As Integer
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Security() As VB6SecurityProperty
        Get
            Return New VB6SecurityProperty
        End Get
    End Property

    '' Methods

    Public Function CreateInstance(ByVal progID As String) As Object
        ' The ProgID is passed with an empty second argument.
        Return CreateObject6(progID, "")
    End Function

    Public Sub SetComplete()
        ' Sets both the consistent bit and the done bit, so the transaction may commit and the
        ' object can be deactivated when the method returns.
        ContextUtil.SetComplete()
    End Sub

    Public Sub SetAbort()
        ' Clears the consistent bit and sets the done bit, so the transaction is aborted when the
        ' method returns.
        ContextUtil.SetAbort()
    End Sub

    Public Sub DisableCommit()
        ' Clears both bits, which blocks commit but keeps the object active.
        ContextUtil.DisableCommit()
    End Sub

    Public Sub EnableCommit()
        ' Sets the consistent bit and clears the done bit, so commit is allowed while the object
        ' stays active.
        ContextUtil.EnableCommit()
    End Sub

    Public Function IsCallerInRole(ByVal role As String) As Boolean
        Return ContextUtil.IsCallerInRole(role)
    End Function

    Public Function IsInTransaction() As Boolean
        Return ContextUtil.IsInTransaction
    End Function

    Public Function IsSecurityEnabled() As Boolean
        Return ContextUtil.IsSecurityEnabled
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ObjectContext
        Return VB6Variant.ConvertToType(Of VB6ObjectContext)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ObjectContext) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ObjectContext)(obj)
    End Operator

End Class
