' Maps the DrugLogs table, taking its columns from DrugLogsBase and adding links to the related
' drug, incident and lock.
Imports System.ComponentModel.DataAnnotations.Schema
Imports ZenteBex.lvupdate.Models.ContextSql.Base
Namespace Models.ContextSQL

<Table("DrugLogs")>
Public Class DrugLog
    inherits DrugLogsBase

#Region "running code"
Public sub New()
    MyBase.New()
End Sub
#End Region

#Region "properties associated with other tables"
    ''' <summary>
    ''' Overridable so Entity Framework proxies can lazy-load the related rows.
    ''' </summary>
    Public Overridable Property Drug As Drug 
    Public Overridable Property Incident As Incident 
    Public Overridable Property Lock As Lock
#End Region

End Class
End Namespace
