''' <summary>
''' What the relay tests share: a pseudo-terminal pair (socat) whose "lock" end the test holds, a
''' listener standing for LockServ on 127.0.0.1, and the relay program run under Mono.
''' </summary>
Public Class Relay : Implements IDisposable
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "relay" & Guid.NewGuid().ToString("N"))
    Public ReadOnly LockServ As New TcpListener(IPAddress.Loopback, 0)
    Private socat As Process
    Private lockEnd As FileStream
    Public Program As Process

    Public Sub New()
        Directory.CreateDirectory(Dir)
        socat = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0}/lock pty,raw,echo=0,link={0}/dev", Dir)) With {.UseShellExecute = False})
        Dim until = Date.Now.AddSeconds(5)
        Do Until (File.Exists(DevicePath) AndAlso File.Exists(Dir & "/lock")) OrElse Date.Now > until
            Threading.Thread.Sleep(50)
        Loop
        lockEnd = New FileStream(Dir & "/lock", FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        LockServ.Start()
    End Sub

    ''' <summary>The end the relay opens as its device.</summary>
    Public ReadOnly Property DevicePath As String
        Get
            Return Dir & "/dev"
        End Get
    End Property

    Public ReadOnly Property Port As Integer
        Get
            Return CType(LockServ.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start(exe As String, args As String, ParamArray env() As String)
        Dim psi As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & " " & args) With {.UseShellExecute = False}
        psi.EnvironmentVariables("LD_PRELOAD") = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libptytiocm.so")
        For i = 0 To env.Length - 1 Step 2
            psi.EnvironmentVariables(env(i)) = env(i + 1)
        Next
        Program = Process.Start(psi)
    End Sub

    Public Function Accept() As Socket
        Dim t = LockServ.AcceptSocketAsync()
        Assert.True(t.Wait(20000), "the relay did not connect to LockServ")
        t.Result.ReceiveTimeout = 10000
        Return t.Result
    End Function

    Public Sub LockWrites(data() As Byte)
        lockEnd.Write(data, 0, data.Length)
        lockEnd.Flush()
    End Sub

    ''' <summary>Reads exactly n bytes from the lock's end of the pair.</summary>
    Public Function LockReads(n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim t = Task.Run(Sub()
                             Dim got = 0
                             Do While got < n
                                 Dim r = lockEnd.Read(buf, got, n - got)
                                 If r = 0 Then Exit Do
                                 got += r
                             Loop
                         End Sub)
        Assert.True(t.Wait(10000), "nothing reached the lock")
        Return buf
    End Function

    ''' <summary>Reads from LockServ's side until n bytes came.</summary>
    Public Shared Function Receive(s As Socket, n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim got = 0
        Do While got < n
            Dim r = s.Receive(buf, got, n - got, SocketFlags.None)
            If r = 0 Then Exit Do
            got += r
        Loop
        ReDim Preserve buf(got - 1)
        Return buf
    End Function

    Public Function Exited(seconds As Integer) As Boolean
        Return Program.WaitForExit(seconds * 1000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill()
        If Not socat.HasExited Then socat.Kill()
        LockServ.Stop()
        Try
            Directory.Delete(Dir, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
