' Archive copy of the DrugLog columns, without navigation properties. It is keyed on ID, EventDate
' and InsertDate together, in that column order, so one ID can appear on several rows if their
' dates differ.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("DrugLogsArchive")>
Public Class DrugLogsArchive

    ''' <summary>
    ''' The database does not generate this value, so the caller must assign ID before saving.
    ''' </summary>
    <Key>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    <Column(Order:=0)>
    Public Property ID As Integer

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

    <Key>
    <Column(Order:=1)>
    Public Property EventDate As Date

    <Key>
    <Column(Order:=2)>
    Public Property InsertDate As Date

    <StringLength(50)>
    Public Property LockName As String

End Class
