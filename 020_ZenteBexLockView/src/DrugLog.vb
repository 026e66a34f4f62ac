' Entity for one drug-lock access event: lock serial and name, user, access type and code, status
' text, and event and insert timestamps. Drug, Incident and Lock are overridable so a runtime
' subclass can replace them.
Imports System.ComponentModel.DataAnnotations

Public Class DrugLog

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

    ''' <summary>
    ''' Both dates are non-nullable, so an unset value stays at Date.MinValue rather than null.
    ''' </summary>
    Public Property EventDate As Date

    Public Property InsertDate As Date

    <StringLength(50)>
    Public Property LockName As String

    Public Overridable Property Drug As Drug

    Public Overridable Property Incident As Incident

    Public Overridable Property Lock As [Lock]
End Class
