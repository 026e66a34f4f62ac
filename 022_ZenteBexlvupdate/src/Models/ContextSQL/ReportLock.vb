' Maps ReportLock rows, one for each pair of report ID and LockSN string, each holding two
' optional next start times.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("ReportLock")>
Public Class ReportLock
    ''' <summary>
    ''' RepID comes first in the composite key and is never generated by the database, so callers
    ''' must supply it.
    ''' </summary>
    <Key, Column(Order:=0), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property RepID As Integer
    <Key, Column(Order:=1)> <StringLength(50)>
    Public Property LockSN As String
    Public Property NextStartTimeAudit As Nullable(Of DateTime)
    Public Property NextStartTimeTemp As Nullable(Of DateTime)
#Region "Column Name Constants"
    Public Const ColLockSn As String = "LockSN"
    Public Const ColNextStartTimeAudit As String = "NextStartTimeAudit"
    Public Const ColNextStartTimeTemp As String = "NextStartTimeTemp"
#End Region
End Class
End Namespace
