' One lock entry record keyed by RecordID. It holds session, user, access and status fields, with
' every string capped at 50 characters except Status, which allows 200. LockSN is the only
' required string.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("EntryLog")>
Public Class EntryLog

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

    <StringLength(50)>
    Public Property ExtraData As String

    ''' <summary>
    ''' In Visual Basic, Date and DateTime are the same type, so both fields hold a full date and
    ''' time, and either can be null.
    ''' </summary>
    Public Property DateOfEntry As Date?

    Public Property TimeOfEntry As DateTime?

    <Required, StringLength(50)>
    Public Property LockSN As String
End Class
