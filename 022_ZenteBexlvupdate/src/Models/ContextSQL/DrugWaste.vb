' Maps the DrugWastes table: a waste record with a required tag number, tied to one drug, with add
' and modify audit fields and a Deleted flag.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("DrugWastes")>
Public Class DrugWaste 
 <Key>
 public Property ID as Integer 
 <Required>
Public Property TagNumber As String 
 Public Property Details As String 
 <StringLength(50)>
Public Property ModifyBy As String 
 ''' <summary>
 ''' Stays null until the row is first modified, while AddDate is a non-nullable column.
 ''' </summary>
 Public Property ModifyDate As Nullable(Of DateTime) 
 <Required>
 <StringLength(50)>
Public Property AddBy As String 
 Public Property AddDate As DateTime 
 Public Property Deleted As Boolean 
 Public Overridable Property Drug As Drug 
End Class
End Namespace
