' Maps the EntryLog table, where each row records an access entry for a lock: user and session,
' type of access and code used, the reported status and when it happened. The only required field
' is the lock serial number, and no navigation properties tie it to other entities.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("EntryLog")>
Public Class EntryLog

#Region "running code"
#End Region

#Region "properties"
    <Key>
    Public Property RecordID As Integer
    <StringLength(50)>
    Public Property SessionID As String
    <StringLength(50)>
    Public Property Username As String
    <StringLength(50)>
    Public Property TypeofAccess As String
    <StringLength(50)>
    Public Property AccessCodeUsed As String
    <StringLength(200)>
    Public Property Status As String
    <StringLength(50)>
    Public Property StatusCode As String
    ''' <summary>
    ''' Like most text columns here, capped at 50 characters, while Status allows 200.
    ''' </summary>
    <StringLength(50)>
    Public Property ExtraData As String
    ''' <summary>
    ''' Date and time sit in two separate nullable columns, so either may be missing on its own.
    ''' </summary>
    Public Property DateOfEntry As Nullable(Of DateTime)
    Public Property TimeOfEntry As Nullable(Of DateTime)
    <Required>
    <StringLength(50)>
    Public Property LockSN As String 
#End Region

#Region "properties associated with other tables"
#End Region

End Class
End Namespace
