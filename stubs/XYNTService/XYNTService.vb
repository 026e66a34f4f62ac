' Stand-in for XYNTService.exe, the Windows service wrapper that runs LockServ as the service
' "LockService" (020 starts it through Privilege.exe COMMANDLOCKSERVICE, and bounces its processes).
' There is no service manager here: -r starts the processes that XYNTService.ini beside this program
' lists ([Settings] ProcCount, [ProcessN] CommandLine and WorkingDir), -k stops them, -b N restarts
' process N. Their IDs are kept in XYNTService.pids beside the ini. The account lines of the ini
' (UserName/Domain/Password) are not used: processes run as the caller.
Module XYNTService
    ' Started by a path written with backslashes (023: "<folder>\LockService\XYNTService.exe"), Mono
    ' takes the whole tail for the file name; the folder is read from the program's own path.
    Private ReadOnly folder As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, Path.DirectorySeparatorChar))
    Private ReadOnly pidFile As String = Path.Combine(folder, "XYNTService.pids")

    Function Main(args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: XYNTService -r name | -k name | -b processNumber")
            Return 1
        End If
        Dim ini = ReadIni(Path.Combine(folder, "XYNTService.ini"))
        Dim count = CInt(Value(ini, "Settings", "ProcCount", "0"))
        Select Case args(0).ToLowerInvariant()
            Case "-r"
                For n = 0 To count - 1
                    StartProcess(ini, n)
                Next
            Case "-k"
                For n = count - 1 To 0 Step -1
                    StopProcess(n)
                Next
            Case "-b"
                StopProcess(CInt(args(1)))
                StartProcess(ini, CInt(args(1)))
            Case Else
                Console.Error.WriteLine("unknown switch " & args(0))
                Return 1
        End Select
        Return 0
    End Function

    Private Function ReadIni(file As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim section = ""
        For Each raw In IO.File.ReadAllLines(file)
            Dim line = raw.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                section = line.Substring(1, line.Length - 2)
            ElseIf line.Contains("=") Then
                Dim i = line.IndexOf("="c)
                d(section & "|" & line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim()
            End If
        Next
        Return d
    End Function

    Private Function Value(ini As Dictionary(Of String, String), section As String, key As String, dflt As String) As String
        Dim v As String = Nothing
        Return If(ini.TryGetValue(section & "|" & key, v) AndAlso v <> "", v, dflt)
    End Function

    Private Function Pids() As Dictionary(Of Integer, Integer)
        Dim d As New Dictionary(Of Integer, Integer)
        If IO.File.Exists(pidFile) Then
            For Each line In IO.File.ReadAllLines(pidFile)
                Dim f = line.Split("="c)
                If f.Length = 2 Then d(CInt(f(0))) = CInt(f(1))
            Next
        End If
        Return d
    End Function

    Private Sub SavePids(d As Dictionary(Of Integer, Integer))
        Dim lines As New List(Of String)
        For Each kv In d
            lines.Add(kv.Key & "=" & kv.Value)
        Next
        IO.File.WriteAllLines(pidFile, lines)
    End Sub

    ''' <summary>CommandLine is the program, quoted or not, then its arguments.</summary>
    Private Sub StartProcess(ini As Dictionary(Of String, String), n As Integer)
        Dim cmd = Value(ini, "Process" & n, "CommandLine", "")
        If cmd = "" Then Return
        Dim exe As String, arguments As String = ""
        If cmd.StartsWith("""") Then
            Dim q = cmd.IndexOf(""""c, 1)
            exe = cmd.Substring(1, q - 1)
            arguments = cmd.Substring(q + 1).Trim()
        Else
            Dim sp = cmd.IndexOf(" "c)
            exe = If(sp < 0, cmd, cmd.Substring(0, sp))
            If sp >= 0 Then arguments = cmd.Substring(sp + 1).Trim()
        End If
        Dim wd = Value(ini, "Process" & n, "WorkingDir", folder)
        Dim p = Process.Start(New ProcessStartInfo(Path.Combine(wd, exe), arguments) With {.WorkingDirectory = wd, .UseShellExecute = False})
        Dim d = Pids()
        d(n) = p.Id
        SavePids(d)
    End Sub

    Private Sub StopProcess(n As Integer)
        Dim d = Pids()
        Dim pid As Integer
        If Not d.TryGetValue(n, pid) Then Return
        Try
            Process.GetProcessById(pid).Kill()
        Catch ex As ArgumentException
            ' already gone
        End Try
        d.Remove(n)
        SavePids(d)
    End Sub
End Module
