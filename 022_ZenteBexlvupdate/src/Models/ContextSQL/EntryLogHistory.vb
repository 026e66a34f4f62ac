'Revisions:
' Added Archived to identify records already archived
' Added LastNumber to save the last number read for this lock
'               Changed entrylog primary key to RecordID inplace of SessionID

Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Namespace Models.ContextSQL
<Table("EntryLogHistory")>
Public Class EntryLogHistory
#Region "string constants for reference in code"
    ''' <summary>
    ''' Names the SessionID column for code that refers to it by name; keep it in step with the
    ''' property.
    ''' </summary>
    Public Const ColSessionId As String = "SessionID"
#End Region

#Region "running code"
#End Region

#Region "properties"
    <Key>
    Public Property RecordID As Integer
    <StringLength(50)>
    Public Property SessionID As String
    public Property LastNumber As Integer
    Public Property DateTimeRead As Nullable(Of DateTime)

    Public Property Archived as Boolean
    ''' <summary>
    ''' Required and at most 50 characters, the same length as LockSN in EntryLog.
    ''' </summary>
    <Required, StringLength(50)>
    Public Property LockSN As String
    <StringLength(50)>
    Public Property LockName As String 'Added to match LVDT.  Used for displaying the name, but this is written to db but not used
#End Region

#Region "properties associated with other tables"
#End Region

End Class
End Namespace
