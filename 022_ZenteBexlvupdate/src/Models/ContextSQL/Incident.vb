' Entity for an incident, keyed by its incident number, holding the incident date, details, add
' and modify audit fields and a Deleted flag. It links to the drug logs and drugs tied to it, and
' the constructor fills both collections with empty sets so they start non-null on a new object.
Imports System.ComponentModel.DataAnnotations

Namespace Models.ContextSQL
Public Class Incident 

#Region "string constants for the columns for when this is used to make the sql statements"
    Public Const ColAddBy As String = "AddBy"
    Public Const ColAddDate As String = "AddDate"
    Public Const ColDeleted As String = "Deleted"
    Public Const ColDetails As String = "Details"
    Public Const ColIncidentDate As String = "IncidentDate"
    Public Const ColIncidentNumber As String = "IncidentNumber"
    Public Const ColModifyBy As String = "ModifyBy"
    Public Const ColModifyDate As String = "ModifyDate"
#End Region

#Region "running code"
Public sub New()
MyBase.New()
    DrugLogs = new HashSet(Of DrugLog)()
    Drugs = new HashSet(Of Drug)()
End Sub

#End Region

#Region "properties"
    ''' <summary>
    ''' The key is a caller-supplied string of up to 50 characters, not a generated number, so each
    ''' incident number must be unique.
    ''' </summary>
    <Key, StringLength(50)>
    Public Property IncidentNumber As String
    Public Property IncidentDate As Date
    Public Property Details As String
    <Required, StringLength(50)>
    Public Property AddBy As String
    Public Property AddDate As DateTime
    <StringLength(50)>
    Public Property ModifyBy As String
    ''' <summary>
    ''' Null until the incident is first modified.
    ''' </summary>
    Public Property ModifyDate As Nullable(Of DateTime)
    Public Property Deleted As Boolean
#End Region

#Region "properties associated with other tables"
    Public Overridable Property DrugLogs As ICollection(Of DrugLog)
    Public Overridable Property Drugs As ICollection(Of Drug)
#End Region

End Class
End Namespace
