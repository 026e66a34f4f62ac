' Lookup entity keyed by a code of at most four characters, with a required description and Active
' and Deleted flags, referenced by inventory rows.
Imports System.ComponentModel.DataAnnotations

Namespace Models.ContextSQL
Public Class Fate 

#Region "string constants for reference in code"
    Public Const ColActive As String = "Active"
    Public Const ColCode As String = "Code"
    Public Const ColDeleted As String = "Deleted"
    Public Const ColDescription As String = "Description"
#End Region

#Region "properties"
    ''' <summary>
    ''' Because the key is a string, Entity Framework does not generate it, so each new fate needs a
    ''' unique code supplied by the caller.
    ''' </summary>
    <StringLength(4), Key>
    Public Property Code As String

    <StringLength(50), Required>
    Public Property Description As String

    Public Property Active As Boolean

    Public Property Deleted As Boolean
#End Region

#Region "properties associated with other tables"
    Public Overridable Property Inventories As ICollection(Of Inventory)

#End Region
End Class
End Namespace
