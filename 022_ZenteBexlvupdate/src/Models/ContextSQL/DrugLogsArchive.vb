' Maps the DrugLogsArchive table with the same DrugLogsBase columns and the same drug, incident
' and lock links as DrugLog, so a log row keeps its shape when archived.
Imports System.ComponentModel.DataAnnotations.Schema
Imports ZenteBex.lvupdate.Models.ContextSql.Base
Namespace Models.ContextSQL
<Table("DrugLogsArchive")>
Public Class DrugLogsArchive
 inherits DrugLogsBase

#Region "running code"
Public sub New()
    MyBase.New()
End Sub
#End Region

#Region "properties associated with other tables"
    Public Overridable Property Drug As Drug 
    Public Overridable Property Incident As Incident 
    Public Overridable Property Lock As Lock 
#End Region

end class
End Namespace
