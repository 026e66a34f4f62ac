''' <summary>
''' Lets one program at a time serve the USB lock: it holds a lock on the first byte of a file in the
''' temp folder, and writes its process ID after it so a refused program can name the holder.
''' </summary>
Public Class ExclusivityManager
    Private Shared ReadOnly lockPath As String = Path.Combine(Path.GetTempPath(), "UsbLsMonLite.lock")
    Private Shared held As FileStream

    ''' <summary>True when this program holds the lock, taking it if it is free; else conf names the holder.</summary>
    Public Shared Function GlobalAcquireOrHold(ByRef conf As String) As Boolean
        If held IsNot Nothing Then Return True
        Dim fs As FileStream = Nothing
        Try
            fs = New FileStream(lockPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
            fs.Lock(0, 1)
        Catch ex As IOException
            conf = "held by process " & holder(fs)
            If fs IsNot Nothing Then fs.Dispose()
            Return False
        End Try
        Dim pid = Text.Encoding.ASCII.GetBytes(Process.GetCurrentProcess().Id.ToString().PadRight(10))
        fs.Position = 1
        fs.Write(pid, 0, pid.Length)
        fs.Flush()
        held = fs
        Return True
    End Function

    Private Shared Function holder(fs As FileStream) As String
        Try
            Dim b(9) As Byte
            fs.Position = 1
            Return Text.Encoding.ASCII.GetString(b, 0, fs.Read(b, 0, b.Length)).Trim()
        Catch ex As Exception
            Return "?"
        End Try
    End Function

    Public Shared Sub GlobalRelease()
        If held Is Nothing Then Return
        held.Unlock(0, 1)
        held.Dispose()
        held = Nothing
    End Sub
End Class
