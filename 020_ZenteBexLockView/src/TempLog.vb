' Maps one temperature log record for a lock serial number: the first and last reading times, a
' readings string, current and next limits, periods and alarm flags.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("TempLog")>
Public Class TempLog
    <Key>
    Public Property RecID As Integer
    <Required>
    <StringLength(50)>
    Public Property LockSN As String
    Public Property LastRdgTime As DateTime
    Public Property FirstRdgTime As DateTime
    ''' <summary>
    ''' Readings is required but has no StringLength, so no length limit is declared.
    ''' </summary>
    <Required>
    Public Property Readings As String
    Public Property HighLimitK As Double
    Public Property LowLimitK As Double
    Public Property InPeriod As Short
    Public Property OutPeriod As Short
    Public Property TempAlarm As Boolean
    Public Property AuxAlarm As Boolean
    Public Property RdgPeriod As Short
    ''' <summary>
    ''' NextHighLimitK and NextLowLimitK are stored beside the current HighLimitK and LowLimitK.
    ''' </summary>
    Public Property NextHighLimitK As Double
    Public Property NextLowLimitK As Double
End Class
