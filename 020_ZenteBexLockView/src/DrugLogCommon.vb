' Defines a flat drug-log record and a Drug subclass that adds a status string. GetDrug copies the
' inherited fields into a new base Drug, so callers get an object of the base type.
Imports System.ComponentModel.DataAnnotations.Schema

Public Class DrugLogCommon
    Property ID As Integer
    Property AccessCodeUsed As String
    Property EventDate As DateTime
    Property IncidentNumber As String
    Property InsertDate As DateTime
    Property LockName As String
    Property LockSN As String
    Property [Status] As String
    Property TagNumber As String
    Property TypeOfAccess As String
    Property Username As String
    Property LockLocation As String
End Class

Public Class DrugWithLatestStatus
    Inherits lvupdate.Models.ContextSQL.Drug

    ''' <summary>
    ''' NotMapped leaves this property out of the Entity Framework mapping, so it exists only in
    ''' memory and is never read from or written to the table.
    ''' </summary>
    <NotMapped()>
    Property LatestStatus As String

    Public Function GetDrug() As lvupdate.Models.ContextSQL.Drug
        ' Only the listed properties are copied. LatestStatus and any Drug property not named here
        ' stay at their defaults in the returned object.
        Dim drg As New lvupdate.Models.ContextSQL.Drug With {
            .Active = Me.Active,
            .AddBy = Me.AddBy,
            .AddDate = Me.AddDate,
            .ContainerID = Me.ContainerID,
            .Deleted = Me.Deleted,
            .DrugTypeID = Me.DrugTypeID,
            .EPC = Me.EPC,
            .ExpirationDate = Me.ExpirationDate,
            .IncidentNumber = Me.IncidentNumber,
            .Lot = Me.Lot,
            .Manufacturer = Me.Manufacturer,
            .ModifyBy = Me.ModifyBy,
            .ModifyDate = Me.ModifyDate,
            .ReasonInactive = Me.ReasonInactive,
            .TagNumber = Me.TagNumber
        }
        Return drg
    End Function
End Class
