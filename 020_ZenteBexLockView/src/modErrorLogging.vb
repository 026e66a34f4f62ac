Imports System.Text
Imports ZenteBex.lvupdate
Imports IxlaLix
Imports ZenteBex.LockView.Helpers

Module modErrorLogging

    Private ReadOnly _queue As StringBuilder = New StringBuilder("", 500)

    Public Function GetAppPath() As String
        Return My.Application.Info.DirectoryPath
    End Function

    Public Function GetDataPath() As String
        Return clsAppLogging.GetLoggingPath + "\"
    End Function

    ''' <summary>
    ''' Logs the current version of this application.
    ''' </summary>
    Public Sub LogVersions(Optional ByVal sLogTo As String = "")
        Dim lvupdate = New lvupdate.clsUpdate
        Dim sMsg As String

        Dim historical As String = ""
        sMsg = "LockView " & EnvHelper.GetBuildVersion(False) & historical & ", " & EnvHelper.GetBuildDate() & ", lvupdate.dll: " & lvupdate.GetVersionString
        LogThisIDE(sMsg, sLogTo, True, "INFO")
    End Sub

    ''' <summary>
    ''' Logs to this IDE, but doesn't write unless Write is True.
    ''' </summary>
    ''' <param name="type">ERROR, WARN, INFO, DEBUG supported.</param>
    Sub LogThisIDE(msg As String, Optional ByVal file As String = "", Optional write As Boolean = True, Optional type As String = "ERROR")

        Dim parts = New List(Of String) From {type, msg}
        ' Empty type or message parts are dropped so the line has no empty field; a blank type
        ' gives just the message.
        parts.RemoveAll(Function(n) StrHelper.IsNothingOrEmpty(n))

        LogThis(String.Join("|", parts))

        If write Then
            SaveLog(file)
        End If
    End Sub

    Public Sub LogThisIDE(ex As Exception)
        LogThisIDE(ExceptionText(ex), "", True)
        If ex.InnerException IsNot Nothing Then
            LogThisIDE(ExceptionText(ex.InnerException), "", True)
        End If
    End Sub

    ''' <summary>
    ''' The exception as ex.ToString gives it. Mono with source lines (--debug) fails in ToString
    ''' on a frame whose source file is blank (VB's My code, as My.Forms making a form), so then
    ''' the trace is given without source files.
    ''' </summary>
    Private Function ExceptionText(ex As Exception) As String
        Try
            Return ex.ToString()
        Catch e As IndexOutOfRangeException
            Return ex.GetType().ToString() & ": " & ex.Message & vbCrLf & New StackTrace(ex, False).ToString()
        End Try
    End Function

    ''' <summary>
    ''' For very very verbose logging only.
    ''' </summary>
    ''' <param name="type">ERROR, WARN, INFO, DEBUG supported.</param>
    Public Sub XLog(msg As String, Optional file As String = "", Optional type As String = "DEBUG")
        ' When neither condition holds, the message is discarded without being queued.
        If modGlobal.IsXlogOn OrElse Debugger.IsAttached Then
            LogThisIDE(msg, file, True, type)
        End If
    End Sub

    ''' <summary>
    ''' Queue up messages here
    ''' </summary>
    Sub LogThis(msg As String)
        ' The separator goes only between lines, so the queue never ends with a newline.
        If _queue.Length > 0 Then
            _queue.Append(vbCrLf)
        End If

        ' Each line is laid out as timestamp|type|message, with the message trimmed.
        Dim line = String.Join("|", Now.ToString, msg.Trim)
        _queue.Append(line)

        If Debugger.IsAttached Then
            Console.WriteLine(line)
        End If
    End Sub

    ''' <summary>
    ''' Save to this IDE, if logFile = "" then save to default file
    ''' </summary>
    Sub SaveLog(Optional logFile As String = "")
        Try
            If _queue.Length > 0 Then
                If logFile = "" Then
                    clsAppLogging.LogToFile(_queue.ToString, clsAppLogging.SOURCE_APP.LOCKVIEW)
                Else
                    clsAppLogging.LogToFile(_queue.ToString, logFile)
                End If
            End If
        Finally
            ' The queue is cleared even when the write throws, so those messages are dropped
            ' instead of being kept for the next save.
            _queue.Clear()
        End Try
    End Sub
End Module
