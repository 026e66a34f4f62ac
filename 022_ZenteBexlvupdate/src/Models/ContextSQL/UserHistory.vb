' Entity mapped to the UserHistory table with a composite key of UserID (order 0) and
' ValidDateTime (order 1). One user can therefore have several rows, one per validity start.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("UserHistory")>
Public Class UserHistory
    <Key()>
    <Column(Order:=0)>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property UserID As Integer

    <Required()>
    <StringLength(50)>
    Public Property UserName As String

    <Required()>
    <StringLength(50)>
    Public Property PIN As String

    <Key()>
    <Column(Order:=1)>
    Public Property ValidDateTime As Date

    Public Property InvalidDateTime As Date
End Class


End Namespace
