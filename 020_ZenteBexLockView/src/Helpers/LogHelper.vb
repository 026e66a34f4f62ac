' Gives level-named wrappers that pass a message and TraceEventType to WriteToLog, plus two
' methods that write straight to My.Application.Log.
Namespace Helpers
Module LogHelper
    Public Sub Verbose(Msg As String)
        WriteToLog(Msg, TraceEventType.Verbose)
    End Sub

    Public Sub Information(Msg As String)
        WriteToLog(Msg, TraceEventType.Information)
    End Sub

    Public Sub Warning(Msg As String)
        WriteToLog(Msg, TraceEventType.Warning)
    End Sub

    Public Sub Er(Msg As String)
        WriteToLog(Msg, TraceEventType.Error)
    End Sub

    Public Sub Critical(Msg As String)
        WriteToLog(Msg, TraceEventType.Critical)
    End Sub

    Private Sub WriteToLog(Msg As String, Level As TraceEventType)
    End Sub

    ''' <summary>
    ''' Level is cast to TraceEventType, so callers pass its numeric value, for example 4 for
    ''' Warning or 2 for Error.
    ''' </summary>
    Public Sub WriteSysLog(Msg As String, Level As Integer)
        My.Application.Log.WriteEntry(Msg, CType(Level, TraceEventType))
    End Sub

    Public Sub WriteSysException(Ex As Exception)
        My.Application.Log.WriteException(Ex)
    End Sub

End Module

End Namespace
