' Entity for a tagged drug item identified by TagNumber, linked to its type, an optional container
' and an incident, with audit fields and collections of logs and inventories.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Public Class Drug
    ''' <summary>
    ''' Both collections start empty so callers can add to them on a new Drug without a Nothing
    ''' check.
    ''' </summary>
    Public Sub New()
        DrugLogs = New HashSet(Of DrugLog)
        Inventories = New HashSet(Of Inventory)
    End Sub

    <Key()>
    <StringLength(50)>
    Public Property TagNumber As String

    Public Property DrugTypeID As Integer

    ''' <summary>
    ''' Nullable, so a drug may exist with no container.
    ''' </summary>
    Public Property ContainerID As Integer?

    <StringLength(50)>
    Public Property Manufacturer As String

    <StringLength(50)>
    Public Property Lot As String

    ''' <summary>
    ''' Stored as a date column, so any time part is not kept.
    ''' </summary>
    <Column(TypeName:="date")>
    Public Property ExpirationDate As Date?

    Public Property AddDate As Date?

    <StringLength(50)>
    Public Property AddBy As String

    Public Property ModifyDate As Date?

    <StringLength(50)>
    Public Property ModifyBy As String

    <StringLength(50)>
    Public Property IncidentNumber As String

    <StringLength(50)>
    Public Property EPC As String

    Public Property Deleted As Boolean

    <StringLength(200)>
    Public Property CurrentState As String

    <StringLength(200)>
    Public Property ReasonInactive As String

    Public Property Active As Boolean

    Public Overridable Property Container As Container

    Public Overridable Property DrugLogs As ICollection(Of DrugLog)

    Public Overridable Property Inventories As ICollection(Of Inventory)

    Public Overridable Property DrugType As DrugType

    Public Overridable Property Incident As Incident
End Class
