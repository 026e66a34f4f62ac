Imports System.IO
Imports lvCommonAppData

Public Class clsAppLogging

    Public Enum SOURCE_APP
        Lockview
        lvUpdate
        Notifier
        LockServ
        CRITERR
        FATAL_ERROR
        MainApp
        APPID_NOTIFIER
    End Enum

    Public Structure LogType
        Public Const [Error] As String = "ERROR"
        Public Const Warn As String = "WARNING"
        Public Const Note As String = "NOTE"
        Public Const Info As String = "INFO"
        Public Const Debug As String = "DEBUG"
    End Structure


    ''' <summary>Logs the message to the log file.</summary>
    ''' <param name="msg">The message to be logged</param>
    ''' <param name="log">The name of the log file to get used</param>
    ''' <param name="company">The name of the company for logging</param>
    ''' <param name="product">The name of the product for logging</param>
    Public Shared Sub LogToFile(ByVal msg As String, ByVal log As String, ByVal company As String, ByVal product As String)
        ' A blank or whitespace name falls back to the "TalneVel" log.
        If String.IsNullOrWhiteSpace(log) Then log = "TalneVel"
        WriteLog(msg, log, company, product)
    End Sub

    Public Shared Sub LogToFile(ByVal msg As String, Optional ByVal where As String = "")
        If String.IsNullOrWhiteSpace(where) Then where = "TalneVel"
        WriteLog(msg, where)
    End Sub

    ''' <summary>Logs the message to a specific log file</summary>
    ''' <param name="who">Indicates which program called the logging</param>
    Public Shared Sub LogToFile(ByVal msg As String, ByVal who As SOURCE_APP)
        ' SOURCE_APP.Lockview and any unlisted value both log to "Lockview".
        Dim sName = "Lockview"

        Select Case who
            Case SOURCE_APP.lvUpdate
                sName = "lvUpdate"
            Case SOURCE_APP.Notifier, SOURCE_APP.APPID_NOTIFIER
                sName = "Notifier"
            Case SOURCE_APP.LockServ
                sName = "LockServ"
        End Select

        WriteLog(msg, sName)
    End Sub

    Public Shared Function GetLoggingPath() As String
        Return GetLogPath()
    End Function

End Class

<Obsolete> Friend Module modAppLog

    Const MaxFileSize As Integer = 300000                   ' Max log file size before it is archived (300K)
    Const LogExtension As String = ".log"                   ' Default extension to use for log file
    Private ReadOnly writeLock As New Object                ' Held while a thread checks, archives and appends

    ''' <summary>
    ''' Archives the passed log file when it exceeds the maximum size.
    ''' </summary>
    ''' <param name="path">The log file to check</param>
    ''' <returns>String; An empty string if successful, otherwise it will provide an error message</returns>
    Private Function ArchiveBigLog(ByVal path As String) As String
        Dim fInfo As FileInfo
        Try
            fInfo = New FileInfo(path)
            ' Only files strictly larger than 300,000 bytes are archived; exactly 300,000 stays.
            If (fInfo.Length > MaxFileSize) Then
                ' Every ".log" in the path becomes "_" plus a ten-digit yyMMddHHmm stamp and
                ' ".log", so two archives in the same minute would collide.
                Dim newFilename = Replace(path, LogExtension, $"_{Date.Now:yyMMddHHmm}{LogExtension}")
                Dim i As Integer = 1
                Do While File.Exists(newFilename)
                    ' On a collision the stamp is dropped and a counter is used instead, giving
                    ' names like "Lockview1.log", then "Lockview2.log", until one is free.
                    newFilename = Replace(path, LogExtension, CStr(i) & LogExtension)
                    i += 1
                Loop
                ' rename the file to archive it
                File.Move(path, newFilename)
            End If
            Return ""
        Catch ex As FileNotFoundException
            ' FileInfo.Length throws this when the log does not exist yet, so a first write
            ' returns a creation note rather than an error.
            Return Now() & ": LogFile created: " & path
        Catch ex As Exception
            Return Now() & ": ERROR " & ex.ToString
        End Try
    End Function

    Public Sub WriteLog(ByVal msg As String, ByVal logName As String, ByVal company As String, ByVal productName As String)
        Dim volatileMsg = msg

        ' assign a target for logging
        Dim logTarget = Path.Combine(GetLogPath(company, productName), logName & LogExtension)

        ' One writer at a time: the file is opened unshared, so threads of this process take turns.
        SyncLock writeLock
            ' Check on size
            Dim arc = ArchiveBigLog(logTarget)
            ' Any archive note or error is appended to this entry, so it lands in the fresh log rather
            ' than being lost.
            If arc <> "" Then volatileMsg &= vbCrLf & arc

            ' Append the entry
            Using os = New StreamWriter(File.Open(logTarget, FileMode.Append))
                os.WriteLine(volatileMsg)
            End Using
        End SyncLock

    End Sub

    Public Function GetLogPath(ByVal company As String, ByVal product As String) As String
        Return clsCommonAppData.GetAppDataFolderPath(company, product)
    End Function

    Public Sub WriteLog(ByVal msg As String, ByVal log As String)
        Dim volatileMsg = msg

        ' assign a target for logging
        Dim logTarget = Path.Combine(GetLogPath(), log & LogExtension)

        SyncLock writeLock
            ' Check on size
            Dim arc = ArchiveBigLog(logTarget)
            If arc <> "" Then volatileMsg &= vbCrLf & arc

            ' Append the entry
            Using os = New StreamWriter(File.Open(logTarget, FileMode.Append))
                os.WriteLine(volatileMsg)
            End Using
        End SyncLock

    End Sub

    Public Function GetLogPath() As String
        Const company As String = "BrasaLor"
        Const product As String = "Lockview5"

        Return clsCommonAppData.GetAppDataFolderPath(company, product)
    End Function

End Module
