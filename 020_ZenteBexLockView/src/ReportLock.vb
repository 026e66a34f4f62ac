' Maps one row of the ReportLock table, which ties a report to a lock serial number.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("ReportLock")>
Public Class ReportLock
    <Key>
    <Column(Order:=0)>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property RepID As Integer
    <Key>
    <Column(Order:=1)>
    <StringLength(50)>
    Public Property LockSN As String
    ''' <summary>
    ''' Both next start times are nullable, so either can be left unset.
    ''' </summary>
    Public Property NextStartTimeAudit As DateTime?
    Public Property NextStartTimeTemp As DateTime?
End Class
