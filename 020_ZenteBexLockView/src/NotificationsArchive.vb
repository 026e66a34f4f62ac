' Maps the NotificationsArchive table, which has the same columns as Notification, but every
' column belongs to one composite key. A row is therefore identified only by all eight values
' together, and Column orders 0 to 7 fix the order that key-based lookups such as Find expect.
Imports System.Data.Entity
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("NotificationsArchive")>
Public Class NotificationsArchive
    Public Sub New()

    End Sub
    ''' <summary>
    ''' With DatabaseGenerated None, the caller supplies the ID instead of the database generating
    ''' it.
    ''' </summary>
    <Key()>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    <Column(Order:=0)>
    Public Property NotifyID As Integer
    <Key()>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    <Column(Order:=1)>
    Public Property StatusID As Integer
    <Key()>
    <Column(Order:=2)>
    Public Property FirstSent As DateTime
    <Key()>
    <StringLength(100)>
    <Column(Order:=3)>
    Public Property Subject As String
    <Key()>
    <Column(Order:=4)>
    Public Property Body As String
    <Key()>
    <Column(Order:=5)>
    Public Property RepeatTime As DateTime
    <Key()>
    <StringLength(50)>
    <Column(Order:=6)>
    Public Property Status As String
    <Key()>
    <StringLength(100)>
    <Column(Order:=7)>
    Public Property AlertMore As String

End Class
