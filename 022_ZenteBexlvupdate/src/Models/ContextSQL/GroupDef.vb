' Maps the GroupDef table: a group with an integer key, a required name of up to 50 characters and
' a DTRID value.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("GroupDef")>
Public Class GroupDef
#Region "string constants for the columns for when this is used to make the sql statements"
    ''' <summary>
    ''' Only the name has a column constant, for use in hand-built SQL.
    ''' </summary>
    Public Const ColGroupName As String = "GroupName"
#End Region

#Region "properties"
    <Key>
    Public Property GroupID As Integer
    <StringLength(50), Required>
    Public Property GroupName As String
    Public Property DTRID As Integer
#End Region

#Region "properties associated with other tables"
#End Region
End Class
End Namespace
