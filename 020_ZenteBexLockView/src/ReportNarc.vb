' Maps the ReportNarc table row that adds fields to the report with the same RepID.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("ReportNarc")>
Public Class ReportNarc
    ''' <summary>
    ''' The database does not generate RepID, so the caller must supply it.
    ''' </summary>
    <Key>
    <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property RepID As Integer
    Public Property ExpirationNotice As Short?
    Public Property NextStartTimeUnusualUse As DateTime?
    Public Property NextStartTimeUnaccountedFor As DateTime?
End Class
