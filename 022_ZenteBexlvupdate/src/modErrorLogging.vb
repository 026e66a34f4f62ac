' Buffers log lines in a module-level StringBuilder and writes them to the app log file through
' clsAppLogging when a caller forces it, when LogAll is set, or when the buffer passes 500
' characters. On an IOException it retries under an alternate log name. If writing fails, it
' stores error summaries as database settings instead. After more than 20 failures in a row it
' sets isTerminate, and every later SaveLog writes nothing.
Imports System.IO
Imports ZenteBex.lvupdate.Helpers

Module modErrorLogging
    Public CientOrServer As String = ""
    Private sb As New Text.StringBuilder("", 500)
    Private isTerminate As Boolean
    Private cntErr As Int16

    'to be deprecated
    <Obsolete("Use LogThisIDE_LVU()")>
    Public Sub ErrLog(num As Integer, desc As String, src As String)
        ' Numbers 4410 through 4419 are logged as INFO and all others as ERROR. For example, 4415
        ' gives "INFO 4415 desc in src".
        If num >= 4410 And num <= 4419 Then
            LogThisIDE_LVU("INFO " & num & " " & desc & " in " & src, True)
        Else
            LogThisIDE_LVU("ERROR " & num & " " & desc & " in " & src, True)
        End If
    End Sub

    Public Sub Xlog(msg As String)
        ' Messages passed here are dropped unless LogAll is set.
        If Not LogAll Then Return
        LogThisIDE_LVU(msg, True)
    End Sub

    Public Sub LogThisIDE_LVU(msg As String, Optional saveNow As Boolean = False)
        ' Each entry goes on its own CRLF-separated line, prefixed with the current time and "* ".
        If sb.Length > 0 Then sb.Append(vbCrLf)
        sb.Append(Now.ToString & "* " & msg)
        If saveNow OrElse LogAll OrElse sb.Length > 500 Then SaveLog()
    End Sub

    Public Sub LogThisIDE_LVU(ex As Exception)
        LogThisIDE_LVU($"{ex.Message} {ex.StackTrace}", True)
    End Sub

    Public Sub SaveLog()
        Try
            ' Once isTerminate is set, nothing in this module clears it. From then on the buffer
            ' is only emptied by Finally and never written.
            If sb.Length > 0 AndAlso Not isTerminate Then
                clsAppLogging.LogToFile(sb.ToString, clsAppLogging.SOURCE_APP.LvUpdate)
                ' The counter resets on every successful write, so only consecutive failures count
                ' toward termination.
                cntErr = 0
            End If
        Catch ex As IOException
            Try
                clsAppLogging.LogToFile(sb.ToString(), "lvupdate-alt")
                cntErr = 0
            Catch ex2 As Exception
                LogToDbKeys(ex2.ToString)
            End Try
        Catch ex As Exception
            LogToDbKeys(ex.ToString)
        Finally
            ' The buffer is cleared even when the write fails, so unsaved lines are lost.
            ' LogToDbKeys runs first and can still record them.
            sb.Clear()
        End Try
    End Sub

    Private Sub LogToDbKeys(str As String)
        cntErr += 1
        ' The 21st consecutive failure sets isTerminate and resets the counter.
        If cntErr > 20 Then
            cntErr = 0
            isTerminate = True
        End If

        Dim replacedStr As String = str.Replace("""", "*").Replace("&", "*").Replace("'", "*")
        ' Text over 240 characters is cut to its first 190 and last 50 characters around "...".
        ' For example, 300 characters become 190 + "..." + 50.
        If replacedStr.Length > 240 Then
            SettingsHelper.DbSet("lvu-SaveLogError", $"{Now}: {Microsoft.VisualBasic.Left(replacedStr, 190)}...{Microsoft.VisualBasic.Right(replacedStr, 50)}")
        Else
            SettingsHelper.DbSet("lvu-SaveLogError", $"{Now}: {replacedStr}")
        End If

        Dim replacedSb As String = sb.ToString().Replace("""", "*").Replace("&", "*").Replace("'", "*")
        ' The pending log keeps the opposite split, its first 50 and last 190 characters.
        If replacedSb.Length > 240 Then
            SettingsHelper.DbSet("lvu-LastLogAttempt", $"{Now}: {Microsoft.VisualBasic.Left(replacedSb, 50)}...{Microsoft.VisualBasic.Right(replacedSb, 190)}")
        Else
            SettingsHelper.DbSet("lvu-LastLogAttempt", $"{Now}: {replacedSb}")
        End If

        SettingsHelper.DbSet("lvu-LastLogErrCnt", CStr(cntErr))
    End Sub
End Module
