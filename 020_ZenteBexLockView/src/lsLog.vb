' Entity for the lsLog event table, in which all nine columns form a composite key in orders 0 to
' 8. A row is identified by its full contents, so changing any field, including Ready, takes a
' delete and re-add.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("lsLog")>
Public Class lsLog
    Public Sub New()

    End Sub

    <Key()>
    <Column(Order:=0)>
    <StringLength(50)>
    Public Property lockSN As String
    <Key()>
    <Column(Order:=1)>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property changeSeed As Int32
    ''' <summary>
    ''' eventID is a Double key, so matches depend on exact floating-point equality.
    ''' </summary>
    <Key()>
    <Column(Order:=2)>
    Public Property eventID As Double

    <Key()>
    <Column(Order:=3)>
    Public Property eventWhen As DateTime
    <Key()>
    <Column(Order:=4)>
    <StringLength(50)>
    Public Property eventWhat As String
    <Key()>
    <Column(Order:=5)>
    <StringLength(20)>
    Public Property eventActor As String
    <Key()>
    <Column(Order:=6)>
    <StringLength(20)>
    Public Property eventTarget As String
    ''' <summary>
    ''' No StringLength applies, unlike the other text columns.
    ''' </summary>
    <Key()>
    <Column(Order:=7)>
    Public Property eventMore As String
    <Key()>
    <Column(Order:=8)>
    Public Property Ready As Boolean
End Class
