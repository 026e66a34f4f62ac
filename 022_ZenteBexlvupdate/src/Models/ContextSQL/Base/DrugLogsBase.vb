' Declares the shared columns of drug log rows as an abstract base, with length limits on the text
' fields and Col constants naming the columns that code refers to by string.
Imports System.ComponentModel.DataAnnotations

Namespace Models.ContextSql.Base
  Public MustInherit Class DrugLogsBase
    Public Const ColEventDate As String = "EventDate"
    Public Const ColLockName As String = "LockName"
    Public Const ColLockSn As String = "LockSN"
    Public Const ColStatus As String = "Status"
    Public Const ColTagNumber As String = "TagNumber"
    Public Const ColUsername As String = "Username"

    Public Property ID As Int32
    <StringLength(50)>
    Public Property TagNumber As String
    <StringLength(50)>
    Public Property IncidentNumber As String
    <StringLength(50)>
    Public Property LockSN As String
    <StringLength(50)>
    Public Property Username As String
    <StringLength(50)>
    Public Property TypeOfAccess As String
    <StringLength(50)>
    Public Property AccessCodeUsed As String
    <StringLength(200)>
    Public Property Status As String
    ''' <summary>
    ''' EventDate and InsertDate are not nullable, so an unset value stays at DateTime.MinValue.
    ''' </summary>
    Public Property EventDate As DateTime
    Public Property InsertDate As DateTime
    <StringLength(50)>
    Public Property LockName As String

  End Class
End Namespace
