' Entity for a drug type with two required name columns, a Deleted flag and the drugs in that
' type.
Imports System.ComponentModel.DataAnnotations

Namespace Models.ContextSQL
Public Class DrugType 

#Region "running code"
Public sub New()
    ' Starting with an empty set lets callers add drugs to a new type before anything is loaded,
    ' without a null check.
    Drugs = new HashSet(Of Drug)()
End Sub
#End Region

#region "string constants for reference in code"
    ''' <summary>
    ''' Column names for building queries as text.
    ''' </summary>
    Public Const ColId As String = "ID"
    Public Const ColNarcName As String = "NarcName"
#End Region

#Region "properties"    
    Public Property ID As Integer
    <Required>
    Public Property NarcName As String
    <Required>
    Public Property NarcName6 As String
    Public Property Deleted As Boolean
#End Region

#Region "properties associated with other tables"
    Overridable Property Drugs As ICollection(Of Drug)
#End Region

End Class
End Namespace
