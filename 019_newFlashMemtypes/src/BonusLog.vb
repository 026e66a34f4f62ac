' Appends a line holding the connection's start and end times plus caller text to a fixed log
' file, but only while an enable-flag file exists; any I/O exception is swallowed.
Imports System.IO
Imports System.Globalization

Module BonusLog
    Private logFileLock As New Object()

    Public Sub WriteToBonusLog(connectStart As DateTime, connectEnd As DateTime, st As String)

        st = connectStart.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & connectEnd.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & st & vbCrLf


        Try

            If File.Exists("c:\ls-clip\log-enable.txt") Then
                ' The shared module-level lock serialises appends, so entries from concurrent
                ' callers never interleave within the file.
                SyncLock logFileLock
                    File.AppendAllText("c:\ls-clip\connect-log.txt", st & vbCrLf)
                End SyncLock
            End If
        Catch ex As Exception

        End Try
    End Sub

End Module
