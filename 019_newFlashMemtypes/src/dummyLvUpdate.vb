''' <summary>
''' Gives fixed answers: GetVersion returns 1 and AddTwoNumbers returns the plain sum.
''' UpdateFromAllLocks starts lockViewUpdate.exe from the startup folder with /a and no window,
''' collapsing a doubled backslash in the path. It logs each line of redirected output, pausing 100
''' ms between lines until end of stream, then waits for exit. Exceptions are logged, and since
''' nothing is assigned to the result, callers receive 0.
''' </summary>
Class dummyLvUpdate
    Public Function GetVersion() As Integer
        Return 1
    End Function

    Public Function AddTwoNumbers(x As Integer, y As Integer) As Integer
        Return x + y
    End Function

    Public Function UpdateFromAllLocks() As Integer
        Dim exeName As String = Replace(Application.StartupPath + "\lockViewUpdate.exe", "\\", "\")
        Dim psi As New ProcessStartInfo(exeName, "/a")
        Try
            psi.RedirectStandardOutput = True
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            Using lp As Process = Process.Start(psi)
            modGlobal.showEvtMsg("Launched DLL and waiting for it to finish")
            Do
                Dim result As String = lp.StandardOutput.ReadLine()
                modGlobal.showEvtMsg("Message from DLL: " + result)
                System.Threading.Thread.Sleep(100)
            Loop Until lp.StandardOutput.EndOfStream
            lp.WaitForExit()
            modGlobal.showEvtMsg("DLL finished")
            End Using
        Catch ex As Exception
            modGlobal.showEvtMsg("Readline exception " + ex.ToString)
        End Try
    End Function
End Class
