' Maps each report definition row to the ReportDef table, with its title, type and format code,
' frequency, target day and time, due date and notes; ReportLock and ReportNarc also key on a
' RepID column.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("ReportDef")>
Public Class ReportDef
    <Key>
    Public Property RepID As Integer
    <Required> <StringLength(50)>
    Public Property RepTitle As String
    <Required> <StringLength(10)>
    Public Property RepTypesFormats As String
    Public Property RepFreq As Byte
    Public Property IncludeAll As Boolean
    Public Property TargetDay As Byte
    Public Property TargetTime As Short
    Public Property RepDue As DateTime
    ''' <summary>
    ''' Notes is Required, so validation rejects a null or empty value here, unlike the optional
    ''' Notes on Recipient.
    ''' </summary>
    <Required> <StringLength(200)>
    Public Property Notes As String
#Region "Column Name Constants"
    Public Const ColIncludeAll As String = "IncludeAll"
    Public Const ColNotes As String = "Notes"
    Public Const ColRepDue As String = "RepDue"
    Public Const ColRepFreq As String = "RepFreq"
    Public Const ColRepId As String = "RepID"
    Public Const ColRepTitle As String = "RepTitle"
    Public Const ColRepTypesFormats As String = "RepTypesFormats"
    Public Const ColTargetDay As String = "TargetDay"
    Public Const ColTargetTime As String = "TargetTime"
#End Region
End Class
End Namespace
