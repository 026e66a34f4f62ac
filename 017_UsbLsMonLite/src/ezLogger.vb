''' <summary>
''' Keeps the latest log lines in memory, each stamped with the time; "See log" shows them.
''' </summary>
Public Class ezLogger
    Private Const maxLines As Integer = 1000
    Private Shared ReadOnly lines As New Queue(Of String)

    Public Shared Sub LogString(st As String)
        SyncLock lines
            lines.Enqueue(Date.Now.ToString("HH:mm:ss.fff") & " " & st)
            If lines.Count > maxLines Then lines.Dequeue()
        End SyncLock
    End Sub

    Public Shared Sub logRxTx(tag As String, dat() As Byte, ofs As Integer, length As Integer)
        LogString(tag & ":" & hexArr(dat, ofs, length))
    End Sub

    Public Shared Function allAsString() As String
        SyncLock lines
            Return String.Join(vbCrLf, lines)
        End SyncLock
    End Function
End Class
