' Maps one reminder: its text, segments, encoded time, start date, optional expiry, repeat count
' and the names of its creator and last modifier.
Imports System.ComponentModel.DataAnnotations

Public Class Reminder

    Public Property ReminderID As Integer
    <Required>
    <StringLength(100)>
    Public Property RemText As String
    <Required>
    <StringLength(200)>
    Public Property RemSegs As String
    <Required>
    <StringLength(50)>
    Public Property EncodedTime As String
    Public Property Begins As Date
    ''' <summary>
    ''' Expires is nullable, so a reminder may have no end date.
    ''' </summary>
    Public Property Expires As Date?
    Public Property Repeats As Short
    <Required>
    <StringLength(50)>
    Public Property CreatedBy As String
    ''' <summary>
    ''' ReloadDate and ModifiedBy are optional, unlike CreatedBy, which is required.
    ''' </summary>
    Public Property ReloadDate As Date?
    <StringLength(50)>
    Public Property ModifiedBy As String

End Class
