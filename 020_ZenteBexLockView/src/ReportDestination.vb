' Maps one row of the ReportDestination table, which links a report to a destination.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("ReportDestination")>
Public Class ReportDestination
    ''' <summary>
    ''' RepID and DestID together form the key, and the database generates neither, so the caller
    ''' supplies both.
    ''' </summary>
    <Key>
    <Column(Order:=0)>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property RepID As Integer
    <Key>
    <Column(Order:=1)>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property DestID As Integer
End Class
