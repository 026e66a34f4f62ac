''' <summary>016 Privilege.exe run under Mono with its verbs; unixODBC reads the ini files in a folder of the test's own (ODBCSYSINI).</summary>
Public Class PrivilegeTests : Implements IDisposable
    Private Const AccessDriver As String = "Microsoft Access Driver (*.mdb)"
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "priv" & Guid.NewGuid().ToString("N"))
    Private ReadOnly bin As String = AppDomain.CurrentDomain.BaseDirectory

    Public Sub New()
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "odbc.ini"), "")
    End Sub

    ''' <summary>Debian's SQLite ODBC driver (where its package put it) as the Access driver, with the setup stand-in.</summary>
    Private Sub RegisterAccessDriver()
        Dim driver As String
        Using p = Process.Start(New ProcessStartInfo("dpkg", "-L libsqliteodbc") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            driver = p.StandardOutput.ReadToEnd().Split(ControlChars.Lf).First(Function(l) l.EndsWith("/libsqlite3odbc.so"))
        End Using
        File.WriteAllText(Path.Combine(dir, "odbcinst.ini"),
            "[" & AccessDriver & "]" & vbLf &
            "Driver=" & driver & vbLf &
            "Setup=" & Path.Combine(bin, "libaccessodbcsetup.so") & vbLf)
    End Sub

    Private Function Run(exe As String, ParamArray args() As String) As Process
        Dim psi As New ProcessStartInfo(exe, String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("ODBCSYSINI") = dir
        Dim p = Process.Start(psi)
        p.StandardOutput.ReadToEnd()
        Assert.True(p.WaitForExit(30000))
        Return p
    End Function

    Private Function Privilege(ParamArray args() As String) As Integer
        Return Run("mono", {Path.Combine(bin, "Privilege.exe")}.Concat(args).ToArray()).ExitCode
    End Function

    Private Function Dsns() As String
        Dim psi As New ProcessStartInfo("odbcinst", "-q -s") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("ODBCSYSINI") = dir
        Using p = Process.Start(psi)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    Private Shared Function LogText() As String
        Return File.ReadAllText(Path.Combine(clsAppLogging.GetLoggingPath(), "TalneVel.log"))
    End Function

    <Fact>
    Public Sub CreateDsnAddsASystemDsnAndDeleteDsnRemovesIt()
        RegisterAccessDriver()
        Dim mdb = Path.Combine(dir, "lock.mdb")
        Assert.Equal(0, Privilege("CREATEDSN", "LockViewTest", mdb))
        Assert.Contains("[LockViewTest]", Dsns())
        Dim ini = File.ReadAllText(Path.Combine(dir, "odbc.ini"))
        Assert.Contains("Driver=" & AccessDriver, ini)
        Assert.Contains("DBQ=" & mdb, ini)

        Assert.Equal(0, Privilege("DELETEDSN", "LockViewTest", AccessDriver))
        Assert.DoesNotContain("[LockViewTest]", Dsns())
    End Sub

    <Fact>
    Public Sub CreateDsnWithoutTheAccessDriverFailsAndIsLogged()
        File.WriteAllText(Path.Combine(dir, "odbcinst.ini"), "")
        Assert.Equal(1, Privilege("CREATEDSN", "NoDriver", "/tmp/none.mdb"))
        Assert.DoesNotContain("[NoDriver]", Dsns())
        Assert.Contains("CreateAccessODBC returned False; path: /tmp/none.mdb", LogText())
    End Sub

    <Fact>
    Public Sub EditXyntIniSetsTheAccountOfEachProcessBlock()
        Dim ini = Path.Combine(dir, "XYNTService.ini")
        File.WriteAllText(ini, String.Join(vbCrLf, {"[Settings]", "ServiceName = LockService", "[Process0]", "CommandLine = LockServ.exe",
            "UserName = u0", "Domain = d0", "Password = p0", "[Process1]", "UserName = u1", "Domain = d1", "Password = p1"}))
        Assert.Equal(0, Privilege("EDITXYNTINI", "alice", "dom1", "pw1", "bob", "dom2", "pw2", ini))
        Assert.Equal({"[Settings]", "ServiceName = LockService", "[Process0]", "CommandLine = LockServ.exe",
            "UserName = alice", "Domain = dom1", "Password = pw1", "[Process1]", "UserName = bob", "Domain = dom2", "Password = pw2", ""},
            File.ReadAllText(ini).Split({vbCrLf}, StringSplitOptions.None))
    End Sub

    <Fact>
    Public Sub EditXyntIniOfAMissingFileExitsOne()
        Assert.Equal(1, Privilege("EDITXYNTINI", "a", "b", "c", "d", "e", "f", Path.Combine(dir, "none.ini")))
        Assert.Contains("Privileged Function 'EditXyntINI' failed to execute", LogText())
    End Sub

    <Fact>
    Public Sub CommandLockServiceRunsTheServiceWrapperWithSwitchAndName()
        Dim script = Path.Combine(dir, "wrapper.sh")
        Dim outFile = Path.Combine(dir, "wrapper.out")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$@"" > " & outFile & vbLf)
        Run("chmod", "+x", script).Dispose()
        Assert.Equal(0, Privilege("COMMANDLOCKSERVICE", script, "-r", "LockService"))
        Dim until = Date.Now.AddSeconds(10)
        Do Until File.Exists(outFile) AndAlso File.ReadAllText(outFile).Length > 0 OrElse Date.Now > until
            Threading.Thread.Sleep(50)
        Loop
        Assert.Equal("-r LockService", File.ReadAllText(outFile).Trim())
    End Sub

    <Fact>
    Public Sub UnknownVerbExitsOneAndIsLogged()
        Assert.Equal(1, Privilege("MAKECOFFEE"))
        Assert.Contains("Unrecognized function name: MAKECOFFEE", LogText())
    End Sub

    <Fact>
    Public Sub MissingArgumentExitsOneAndIsLogged()
        Assert.Equal(1, Privilege("DELETEDSN", "OnlyAName"))
        Assert.Contains("Invalid number of parameters. Expected 4, got 3", LogText())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub
End Class
