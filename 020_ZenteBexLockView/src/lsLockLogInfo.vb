' Entity for lsLockLogInfo, tracking baseLogId and lastLogId per lock serial and change seed. All
' five columns form the key, and Entity Framework cannot modify key properties, so moving either
' log ID means replacing the row.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("lsLockLogInfo")>
Public Class lsLockLogInfo
    Public Sub New()

    End Sub

    <Key()>
    <Column(Order:=0)>
    <StringLength(50)>
    Public Property lockSN As String
    ''' <summary>
    ''' Caller-assigned, since the database does not generate it.
    ''' </summary>
    <Key()>
    <Column(Order:=1)>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property changeSeed As Int32
    <Key()>
    <Column(Order:=2)>
    <DatabaseGenerated(DatabaseGeneratedOption.None)>
    Public Property changeSeedCount As Int32
    <Key()>
    <Column(Order:=3)>
    Public Property baseLogId As Double
    <Key()>
    <Column(Order:=4)>
    Public Property lastLogId As Double
End Class
