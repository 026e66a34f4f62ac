' Maps a drug item keyed by its tag number, with its type, an optional container, lot and audit
' fields. It also has navigation properties to its container, type, incident, logs, archived logs,
' inventories and wastes. The collections start as empty sets, so a new Drug can be filled before
' it is saved. LogUnion gives rows from different log tables a common EventDate and Status shape.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports ZenteBex.lvupdate.Models.ContextSql

Namespace Models.ContextSQL
  Public Class Drug
    Public Const ColId As String = "ID"
    Public Const ColTagNumber As String = "TagNumber"
    Public Const ColDrugTypeId As String = "DrugTypeID"
    Public Const ColContainerId As String = "ContainerID"
    Public Const ColManufacturer As String = "Manufacturer"
    Public Const ColLot As String = "Lot"
    Public Const ColExpirationDate As String = "ExpirationDate"
    Public Const ColAddDate As String = "AddDate"
    Public Const ColAddBy As String = "AddBy"
    Public Const ColModifyDate As String = "ModifyDate"
    Public Const ColModifyBy As String = "ModifyBy"
    Public Const ColIncidentDate As String = "IncidentDate"
    Public Const ColIncidentNumber As String = "IncidentNumber"
    Public Const ColEpc As String = "EPC"
    Public Const ColDeleted As String = "Deleted"
    ''' <summary>
    ''' Unlike the other constants, Status matches no property on this class.
    ''' </summary>
    Public Const VirtualColStatus As String = "Status"
    Public Const ColCurrentState As String = "CurrentState"
    Public Const ColReasonInactive As String = "ReasonInactive"
    Public Const ColActive As String = "Active"
    Public Const ColDetails As String = "Details"

    ''' <summary>
    ''' The string tag number is the primary key, so it must be unique per drug and is limited to 50
    ''' characters.
    ''' </summary>
    <Key, StringLength(50)>
    Public Property TagNumber As String
    Public Property DrugTypeID As Int32
    ''' <summary>
    ''' Nullable, so a drug can exist with no container; the Container navigation is then empty.
    ''' </summary>
    Public Property ContainerID As Int32?
    <StringLength(50)>
    Public Property Manufacturer As String
    <StringLength(50)>
    Public Property Lot As String
    ''' <summary>
    ''' Stored with the SQL datetime column type rather than the provider default.
    ''' </summary>
    <Column(TypeName:="datetime")>
    Public Property ExpirationDate As DateTime?
    Public Property AddDate As DateTime?
    <StringLength(50)>
    Public Property AddBy As String
    Public Property ModifyDate As DateTime?
    <StringLength(50)>
    Public Property ModifyBy As String
    <StringLength(50)>
    Public Property IncidentNumber As String
    <StringLength(50)>
    Public Property EPC As String
    Public Property Deleted As Boolean
    <StringLength(200), Obsolete("Use `DrugLog.State` instead.")>
    Public Property CurrentState As String
    <StringLength(200)>
    Public Property ReasonInactive As String
    ''' <summary>
    ''' The integer 1 converts to True, so a new Drug starts active.
    ''' </summary>
    Public Property Active As Boolean = 1

    Public Overridable Property Container As Container
    Public Overridable Property DrugLogs As ICollection(Of DrugLog) = New HashSet(Of DrugLog)
    Public Overridable Property DrugLogsArchive As ICollection(Of DrugLogsArchive) = New HashSet(Of DrugLogsArchive)
    Public Overridable Property Inventories As ICollection(Of Inventory) = New HashSet(Of Inventory)
    Public Overridable Property DrugType As DrugType
    Public Overridable Property Incident As Incident
    Public Overridable Property Wastes As ICollection(Of DrugWaste) = New HashSet(Of DrugWaste)

    Public ReadOnly Property LatestWaste As DrugWaste
      Get
        Return New DrugWaste
      End Get
    End Property

  End Class

  ' Helper class to make clear the union between different tables.
  Public Class LogUnion
    Property EventDate As DateTime
    Property Status As String
  End Class
End Namespace
