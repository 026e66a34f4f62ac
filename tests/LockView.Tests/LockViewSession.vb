''' <summary>
''' What LockView's tests share: the DSN LockView5-Main registered as setup registers it (the SQL
''' Server stand-in on 127.0.0.1,14330, login lockview), a database holding an operator made with the
''' program's own NewCrypt, and a message loop whose modal windows are closed as an operator closes them.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module LockViewSession
    Friend Const DsnName As String = "LockView5-Main"
    Friend Const OperatorUser As String = "lvtest-operator"
    Friend Const OperatorPassword As String = "Secret-17"
    ''' <summary>The database the DSN names, as the tests reach it directly.</summary>
    Friend Const ConnectionString As String = "Server=127.0.0.1,14330;Database=LockView;User ID=lockview;Password=lockview"
    Private _prepared As Boolean

    Friend Sub Prepare()
        If _prepared Then Return
        _prepared = True
        ' As started with -k: no LockServ on this machine, none is started or connected to.
        Constant.LsDisabled = True
        Constant.LsNoConnect = True
        ' What AppLaunchOk sets before its licence check: connections through SqlClient.
        DorteTia.LightODBC.ADOConfig.LibraryKind = DorteTia.LightODBC.ADOLibraryKind.SqlClient
        DorteTia.LightODBC.ADOConfig.ODBCForceCursorClient = True
        AddDsn(DsnName, "LockView")
        clsSysParamUtil.SetIni("DSN", DsnName)
        ' The time function a SQL Server database of the program names (the install's row).
        Sql("DELETE FROM DbKeys WHERE DbKeyName = 'TimeFunction'; INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('TimeFunction', 'GETDATE()', GETDATE())")
        Sql("DELETE FROM InterfaceUsers WHERE Username = @p0; INSERT INTO InterfaceUsers (Username, Password, Acl) VALUES (@p0, @p1, 0)", OperatorUser, NewCrypt(OperatorPassword))
    End Sub

    ''' <summary>Registers the DSN name for the database of the SQL Server stand-in, as setup registers one.</summary>
    Friend Sub AddDsn(name As String, database As String)
        Using k = Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")
            k.SetValue(name, "SQL Server")
        End Using
        Using k = Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\" & name)
            k.SetValue("Server", "127.0.0.1,14330")
            k.SetValue("Database", database)
            k.SetValue("LastUser", "lockview")
            k.SetValue("Trusted_Connection", "No")
        End Using
        clsSysParamUtil.SetDatabasePassword(name, encodeString("lockview"))
    End Sub

    ''' <summary>How long a job's windows may stay open: past it the test fails, naming them.</summary>
    Friend ReadOnly TimeBound As TimeSpan = TimeSpan.FromMinutes(6)

    Private Function OpenWindows() As String
        Return String.Join(", ", Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType() IsNot GetType(Form)).Select(Function(f) f.GetType().Name & " '" & f.Text & "'"))
    End Function

    ''' <summary>Runs the job in a message loop, as the program runs (a form's Show returns at
    ''' once), while a timer closes each modal window it opens; returns their texts. A modal window
    ''' for which onModal returns True is left open (the test works in it). Past TimeBound every
    ''' window is hidden (which ends its modal loop) and the test fails naming them; a job that no
    ''' longer runs its message loop ends the test host a minute later.</summary>
    Friend Function WithModalsClosed(job As Action, Optional onModal As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim closed As New List(Of String), stuck As String = Nothing, deadline = Now + TimeBound
        Using t As New Timer With {.Interval = 300}, host As New Form With {.ShowInTaskbar = False}, done As New Threading.ManualResetEvent(False)
            Dim watchdog As New Threading.Thread(Sub()
                                                     If done.WaitOne(TimeBound + TimeSpan.FromMinutes(1)) Then Return
                                                     Console.Error.WriteLine("LockView's windows still open after " & TimeBound.TotalMinutes & " minutes: " & OpenWindows())
                                                     Process.GetCurrentProcess().Kill()
                                                 End Sub) With {.IsBackground = True}
            watchdog.Start()
            AddHandler t.Tick, Sub()
                                   If stuck Is Nothing AndAlso Now > deadline Then stuck = OpenWindows()
                                   If stuck IsNot Nothing Then
                                       Dim shown = Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot host AndAlso x.Visible).ToList()
                                       For Each f In shown
                                           f.Hide()
                                       Next
                                       ' A modal loop whose window was disposed inside it waits for a quit message
                                       ' (Mono): once nothing is left to hide, LockView is ended.
                                       If shown.Count = 0 Then Application.Exit()
                                       Return
                                   End If
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal OrElse x.GetType().Name = "MessageBoxForm").ToList()
                                       If onModal IsNot Nothing AndAlso onModal(f) Then Continue For
                                       closed.Add(f.Text & "|" & String.Join("|", f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
                                       f.Close()
                                   Next
                               End Sub
            AddHandler host.Shown, Sub()
                                       t.Start()
                                       job()
                                       ' Closing frmMain ends LockView (Application.Exit), which closes this form too.
                                       If Not host.IsDisposed Then host.Close()
                                   End Sub
            Application.Run(host)
            done.Set()
        End Using
        If stuck IsNot Nothing Then Throw New TimeoutException("LockView's windows still open after " & TimeBound.TotalMinutes & " minutes: " & stuck)
        Return closed
    End Function

    ''' <summary>Logs the database's operator in through the login window; returns frmMain once
    ''' its Shown handler has opened it for work (IsMainOpen), Nothing if it closed instead.</summary>
    Friend Function LogIn() As frmMain
        ' As in a new LockView process (an earlier test's frmMain unloaded and dropped the latches).
        IsMainOpen = False
        IsLoginOpen = False
        LatchIs = New ZenteBex.JColDLL.jCollection
        LatchToBe = New ZenteBex.JColDLL.jCollection
        ' ... and no ApplicationExit6 (an earlier test's end of LockView) under way.
        GetType(DorteTia.VB6Library.VB6Methods).GetField("ApplicationIsExiting", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, False)
        ClickOk(Global.ZenteBex.LockView.My.MyProject.Forms.frmLogin, OperatorUser, OperatorPassword)
        Dim until = Now.AddSeconds(20)
        While Not IsMainOpen AndAlso Now < until
            Application.DoEvents()
        End While
        Return Application.OpenForms.OfType(Of frmMain)().SingleOrDefault()
    End Function

    ''' <summary>Runs SQL with values as @p0, @p1, ...; returns the first column of the first row.</summary>
    Friend Function Sql(text As String, ParamArray values() As Object) As Object
        Using cn As New SqlClient.SqlConnection(ConnectionString), cmd As New SqlClient.SqlCommand(text, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Xvfb runs no window manager, so no window is ever activated: a test hands a
    ''' window the activation a window manager gives it (its Activate handler runs).</summary>
    Friend Sub Activate(f As Form)
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {EventArgs.Empty})
    End Sub

    ''' <summary>What a window manager does to a window when another takes the focus from it.</summary>
    Friend Sub Deactivate(f As Form)
        GetType(Form).GetMethod("OnDeactivate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {EventArgs.Empty})
    End Sub

    ''' <summary>Shows the login as LockView does, behind its licence check: the login's Activate
    ''' runs its own setup after AppLaunchOk (PrepLoginDsn: the DSN list, GetDsns) and passes over
    ''' only that check, as it does while frmMain is open; then types the user and password and clicks OK.</summary>
    Friend Sub ClickOk(login As frmLogin, user As String, password As String)
        login.Show()
        IsMainOpen = True
        Try
            Activate(login)
        Finally
            IsMainOpen = False
        End Try
        login.txtUserName.Text = user
        login.txtPassword.Text = password
        GetType(frmLogin).GetMethod("cmdOK_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(login, Nothing)
    End Sub

    ''' <summary>For the modal windows of type T that a job opens: the first gets the first
    ''' step, the next the second, ..., each run after the tick that found it (a step may open modal
    ''' windows of its own). The test works in these; other modal windows are closed.</summary>
    Friend Function Windows(Of T As Form)(ParamArray steps() As Action(Of T)) As Func(Of Form, Boolean)
        Dim seen As New List(Of Form)
        Return Function(w)
                   If Not TypeOf w Is T Then Return False
                   If Not seen.Contains(w) AndAlso seen.Count < steps.Length Then
                       Dim [step] = steps(seen.Count)
                       seen.Add(w)
                       w.BeginInvoke(Sub() [step](DirectCast(w, T)))
                   End If
                   Return True
               End Function
    End Function
    ''' <summary>Whether something answers on the port of this machine.</summary>
    Friend Function Listening(port As Integer) As Boolean
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As Net.Sockets.SocketException
            Return False
        End Try
    End Function

    ''' <summary>A played lock's serial number as LockView and the database write it.</summary>
    Friend Function LockSerial(lk As ClassicLock) As String
        Return String.Concat(lk.SN.Select(Function(b) b.ToString("X2")))
    End Function

    ''' <summary>Runs work with LockServ (019) started by hand (README) beside LockView and count
    ''' classic locks of a type (ClassicLock, from LockServ.Tests), each on a pseudo-terminal behind an
    ''' FTDI adapter that a relay 005 carries to LockServ; the locks' rows go after.</summary>
    Friend Sub WithClassicLocks(lockType As Byte, count As Integer, work As Action(Of ClassicLock()))
        Dim locks As New List(Of ClassicLock), socats As New List(Of Process), dirs As New List(Of String)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim lockServ As Process = Nothing
        Try
            For i = 1 To count
                Dim snb As Byte() = Guid.NewGuid.ToByteArray.Take(8).ToArray
                snb(2) = lockType
                snb(6) = &H20 : snb(7) = &H0 ' a serial that ends in four decimal digits, as LockView reads a new lock's (ShowLockAction)
                Dim dir As String = Path.Combine(Path.GetTempPath(), "classiclock" & String.Concat(snb.Select(Function(b) b.ToString("X2"))))
                Directory.CreateDirectory(dir)
                dirs.Add(dir)
                socats.Add(Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0}/lock pty,raw,echo=0,link={0}/dev", dir)) With {.UseShellExecute = False}))
                Dim until = Now.AddSeconds(5)
                While Not (File.Exists(dir & "/lock") AndAlso File.Exists(dir & "/dev")) AndAlso Now < until
                    Threading.Thread.Sleep(50)
                End While
                locks.Add(New ClassicLock(dir & "/lock", snb))
            Next
            Dim port As Integer = CInt(If(CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'TcpPort'")), "4308"))
            Dim psi As New ProcessStartInfo("mono", "LockServ.exe -P" & port) With {.UseShellExecute = False, .WorkingDirectory = bin}
            psi.EnvironmentVariables("LD_PRELOAD") = Path.Combine(bin, "libptytiocm.so")
            psi.EnvironmentVariables("FTD2XX_DEVICES") = String.Join(";", dirs.Select(Function(d, i) "1C411004:" & d & "/dev:FT7A" & i & ":Classic lock"))
            lockServ = Process.Start(psi)
            Dim started = Now.AddSeconds(30)
            While Now < started AndAlso Not Listening(port)
                Threading.Thread.Sleep(200)
            End While
            Constant.LsDisabled = False
            work(locks.ToArray())
        Finally
            Constant.LsDisabled = True
            If lockServ IsNot Nothing AndAlso Not lockServ.WaitForExit(5000) Then lockServ.Kill()
            For Each lk In locks
                lk.Dispose()
                For Each table In {"EntryLog", "EntryLogHistory", "lsLog", "lsLockLogInfo", "lsLockBin", "lsPasscodes", "LockStatus", "AccessRights", "Latch", "Locks", "lsLocks"}
                    Sql("DELETE FROM " & table & " WHERE LockSN = @p0", LockSerial(lk))
                Next
            Next
            For Each s In socats.Where(Function(x) Not x.HasExited)
                s.Kill()
            Next
            For Each d In dirs
                Directory.Delete(d, True)
            Next
        End Try
    End Sub

    Friend Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In AllControls(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>The text a message box or an input box shows.</summary>
    Friend Function Said(f As Form) As String
        Return String.Join("|", AllControls(f).OfType(Of Label)().Select(Function(l) l.Text).Concat(
            f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
    End Function

    ''' <summary>Clicks the button captioned text (as "&amp;Yes" shows "Yes"), after the timer tick that found its window.</summary>
    Friend Sub ClickLater(f As Form, text As String)
        Dim b = AllControls(f).OfType(Of ButtonBase)().First(Function(x) x.Text.Replace("&", "") = text)
        f.BeginInvoke(New Action(Sub() CObj(b).PerformClick()))
    End Sub
End Module
