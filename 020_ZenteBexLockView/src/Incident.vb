' Describes an incident record keyed by IncidentNumber, with audit fields, a soft-delete flag and
' collections of related DrugLog and Drug entries.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class Incident
    <Key(), StringLength(50)>
    Public Property IncidentNumber As String    'Primary Key
    Public Property IncidentDate As Date    'occurence-date-time
    Public Property Details As String
    <Required(), StringLength(50)>
    Public Property AddBy As String 'interface-user
    Public Property AddDate As Date 'date-time-stamp
    <StringLength(50)>
    Public Property ModifyBy As String
    ''' <summary>
    ''' Nullable, unlike AddDate, so a record that was never modified carries no date at all.
    ''' </summary>
    Public Property ModifyDate As Nullable(Of Date)
    Public Property Deleted As Boolean

    ''' <summary>
    ''' Both collections start as empty HashSets, so items can be added to a new Incident without
    ''' first checking for Nothing.
    ''' </summary>
    Public Overridable Property DrugLogs As ICollection(Of DrugLog) = New HashSet(Of DrugLog)
    Public Overridable Property Drugs As ICollection(Of Drug) = New HashSet(Of Drug)
End Class
