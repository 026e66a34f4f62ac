' Entity Framework mapping of the DbKeys table, where each row is keyed by its name and value
' together and carries a date.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("DbKeys")>
Public Class DbKeyTable
    Public Const ColDbKeyDate = "DbKeyDate"
    Public Const ColDbKeyName = "DbKeyName"
    Public Const ColDbKeyValue = "DbKeyValue"

    ''' <summary>
    ''' The caller sets both key parts; the database never generates them.
    ''' </summary>
    <Key>
    <Column(Order:=0)>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property DbKeyName As String

    <Key>
    <Column(Order:=1)>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property DbKeyValue As String

    Public Property DbKeyDate As Date
End Class
End Namespace
