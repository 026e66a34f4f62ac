' Describes a reminder row with text, segment and encoded-time strings, a start date, optional
' expiry and reload dates, and creator and modifier names.
Imports System.ComponentModel.DataAnnotations

Namespace Models.ContextSQL
Public Class Reminder
    ''' <summary>
    ''' Without a Key attribute, Entity Framework picks ReminderID as the key by its
    ''' class-name-plus-ID convention.
    ''' </summary>
    Public Property ReminderID As Integer
    <Required> <StringLength(100)>
    Public Property RemText As String
    <Required> <StringLength(200)>
    Public Property RemSegs As String
    <Required> <StringLength(50)>
    Public Property EncodedTime As String
    Public Property Begins As DateTime
    Public Property Expires As Nullable(Of DateTime)
    Public Property Repeats As Short
    <Required> <StringLength(50)>
    Public Property CreatedBy As String
    Public Property ReloadDate As Nullable(Of DateTime)
    <StringLength(50)>
    Public Property ModifiedBy As String
#Region "Column Name Constants"
    Public Const ColRemText As String = "RemText"
    Public Const ColRemSegs As String = "RemSegs"
    Public Const ColEncodedTime As String = "EncodedTime"
#End Region
End Class
End Namespace
