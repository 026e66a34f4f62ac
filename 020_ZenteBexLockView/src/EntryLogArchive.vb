' Archive copy of the EntryLog columns, keyed on RecordID and LockSN together in that order. The
' same RecordID can therefore repeat across different locks but not within one lock.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("EntryLogArchive")>
Public Class EntryLogArchive

    ''' <summary>
    ''' The database does not generate RecordID, so the caller must supply it.
    ''' </summary>
    <Key>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    <Column(Order:=0)>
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

    Public Property DateOfEntry As Date?

    Public Property TimeOfEntry As DateTime?

    ''' <summary>
    ''' LockSN carries no Required attribute, but as part of the key it still cannot be null.
    ''' </summary>
    <Key>
    <Column(Order:=1)>
    <StringLength(50)>
    Public Property LockSN As String

End Class
