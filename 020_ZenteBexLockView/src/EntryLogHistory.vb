' Per-lock read state keyed by RecordID: session, last number, time of reading, archived flag, and
' lock serial and name.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("EntryLogHistory")>
Public Class EntryLogHistory

    <Key>
    Public Property RecordID As Integer

    <StringLength(50)>
    Public Property SessionID As String

    ''' <summary>
    ''' LastNumber is non-nullable, so it defaults to 0 when unset.
    ''' </summary>
    Public Property LastNumber As Integer

    Public Property DateTimeRead As DateTime?

    Public Property Archived As Boolean

    <Required, StringLength(50)>
    Public Property LockSN As String

    <StringLength(50)>
    Public Property LockName As String

End Class
