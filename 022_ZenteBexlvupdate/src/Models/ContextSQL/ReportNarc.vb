' Maps ReportNarc rows keyed by RepID alone, so each report ID has at most one row, with an
' optional expiration notice number and two optional next start times.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("ReportNarc")>
Public Class ReportNarc
    <Key> <DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
    Public Property RepID As Integer
    ''' <summary>
    ''' Nullable columns read as Nothing when the row holds NULL.
    ''' </summary>
    Public Property ExpirationNotice As Nullable(Of Short)
    Public Property NextStartTimeUnusualUse As Nullable(Of DateTime)
    Public Property NextStartTimeUnaccountedFor As Nullable(Of DateTime)
#Region "Column Name Constants"
    Public Const ColRepId As String = "RepID"
    Public Const ColExpirationNotice As String = "ExpirationNotice"
    Public Const ColNextStartTimeUnusualUse As String = "NextStartTimeUnusualUse"
    Public Const ColNextStartTimeUnaccountedFor As String = "NextStartTimeUnaccountedFor"
#End Region
End Class
End Namespace
