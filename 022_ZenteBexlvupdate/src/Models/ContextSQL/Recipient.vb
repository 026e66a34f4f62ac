' Maps recipient rows through data annotations; with no Table attribute, the table name follows
' the context's naming convention instead of being fixed here.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
Public Class Recipient
    <Key>
    Public Property RecipID As Integer
    <Required> <StringLength(30)>
    Public Property RecipName As String
    <StringLength(70)>
    Public Property Availability As String
    Public Property AvailableNow As Boolean
    <StringLength(100)>
    Public Property Notes As String
    Public Property Deleted As Boolean
    ''' <summary>
    ''' Global is a reserved word in Visual Basic, so the property carries a leading underscore and
    ''' Column maps it back to the Global column.
    ''' </summary>
    <Column("Global")>
    Public Property _Global As Boolean
    Public Property NotifyLevel As Short
    <StringLength(20)>
    Public Property NotifyOf As String
#Region "Column Name Constants"
    Public Const ColAvailability As String = "Availability"
    Public Const ColDeleted As String = "Deleted"
    Public Const ColNotifyOf As String = "NotifyOf"
    Public Const ColRecipId As String = "RecipID"
    Public Const ColRecipName As String = "RecipName"
#End Region
End Class
End Namespace
