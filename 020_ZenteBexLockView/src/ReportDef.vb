' Maps one report definition in the ReportDef table: its title, type and format code, frequency,
' target day and time, next due date and notes.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Schema.Table("ReportDef")>
Public Class ReportDef
    <Key>
    Public Property RepID As Integer
    <Required>
    <StringLength(50)>
    Public Property RepTitle As String
    <Required>
    <StringLength(10)>
    Public Property RepTypesFormats As String
    ''' <summary>
    ''' RepFreq and TargetDay are Byte, so they hold only 0 to 255; TargetTime is a Short.
    ''' </summary>
    Public Property RepFreq As Byte
    Public Property IncludeAll As Boolean
    Public Property TargetDay As Byte
    Public Property TargetTime As Short
    Public Property RepDue As DateTime
    <Required>
    <StringLength(200)>
    Public Property Notes As String
End Class
