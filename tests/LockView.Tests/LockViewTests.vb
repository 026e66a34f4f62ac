''' <summary>
''' LockView's start and login. The start stops at the licence check (the CrypKey stand-in always
''' refuses). The login tests begin behind that check: the DSN LockView5-Main is registered as
''' setup registers it (the SQL Server stand-in on 127.0.0.1,14330, login lockview), and the
''' database holds an operator made with the program's own NewCrypt.
''' </summary>
Public Class LockViewTests
    Private Const DsnName As String = "LockView5-Main"
    Private Const OperatorUser As String = "lvtest-operator"
    Private Const OperatorPassword As String = "Secret-17"

    ''' <summary>The texts of the modal windows that were shown and closed while a test ran.</summary>
    Private ReadOnly _closed As New List(Of String)
    ''' <summary>frmMain as it showed: visible, its File/Window/Lock-User menus, its shortcut bar.</summary>
    Private _mainShown As Boolean()

    Shared Sub New()
        ' As started with -k: no LockServ on this machine, none is started or connected to.
        Constant.LsDisabled = True
        Constant.LsNoConnect = True
        Using k = Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")
            k.SetValue(DsnName, "SQL Server")
        End Using
        Using k = Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\" & DsnName)
            k.SetValue("Server", "127.0.0.1,14330")
            k.SetValue("Database", "LockView")
            k.SetValue("LastUser", "lockview")
            k.SetValue("Trusted_Connection", "No")
        End Using
        clsSysParamUtil.SetIni("DSN", DsnName)
        clsSysParamUtil.SetDatabasePassword(DsnName, encodeString("lockview"))
        Using cn As New SqlClient.SqlConnection("Server=127.0.0.1,14330;Database=LockView;User ID=lockview;Password=lockview")
            cn.Open()
            ' The time function a SQL Server database of the program names (the install's row).
            Using cmd As New SqlClient.SqlCommand("DELETE FROM DbKeys WHERE DbKeyName = 'TimeFunction'; INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('TimeFunction', 'GETDATE()', GETDATE())", cn)
                cmd.ExecuteNonQuery()
            End Using
            Using cmd As New SqlClient.SqlCommand("DELETE FROM InterfaceUsers WHERE Username = @u; INSERT INTO InterfaceUsers (Username, Password, Acl) VALUES (@u, @p, 0)", cn)
                cmd.Parameters.AddWithValue("@u", OperatorUser)
                cmd.Parameters.AddWithValue("@p", NewCrypt(OperatorPassword))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Runs the job in a message loop, as the program runs (a form's Show returns at
    ''' once), while a timer closes each modal window it opens, noting its texts.</summary>
    Private Sub WithModalsClosed(job As Action)
        Using t As New Timer With {.Interval = 300}, host As New Form With {.ShowInTaskbar = False}
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal OrElse x.GetType().Name = "MessageBoxForm").ToList()
                                       _closed.Add(f.Text & "|" & String.Join("|", f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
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
        End Using
    End Sub

    Private Shared Sub ClickOk(login As frmLogin, user As String, password As String)
        Dsn = DsnName
        login.txtUserName.Text = user
        login.txtPassword.Text = password
        GetType(frmLogin).GetMethod("cmdOK_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(login, Nothing)
    End Sub

    <Fact>
    Public Sub LaunchStopsAtTheLicenceCheck()
        Dim ok As Boolean = True
        ' The licence dialog (frmRegister, modal) is closed as an operator would close it.
        Using t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub() Application.OpenForms.OfType(Of frmRegister)().ToList().ForEach(Sub(f) f.Close())
            t.Start()
            ok = AppLaunch.AppLaunchOk()
        End Using
        Assert.False(ok)
        Assert.Contains("LockView is not registered; launch aborted.", File.ReadAllText(Path.Combine(ZenteBex.clsAppLogging.GetLoggingPath(), "Lockview.log")))
    End Sub

    <Fact>
    Public Sub OperatorOfTheDatabaseLogsInToTheMainForm()
        ' AppLaunchOk's steps behind the licence check: no BCP key, the DSN is no Access file.
        Assert.Equal("", clsSysParamUtil.GetRegistry("BCPUnlock", ""))
        Assert.Equal("", clsSysParamUtil.GetDsnRegValue(clsSysParamUtil.GetIni("DSN", ""), "DBQ"))

        WithModalsClosed(Sub()
                             ClickOk(Global.ZenteBex.LockView.My.MyProject.Forms.frmLogin, OperatorUser, OperatorPassword)
                             ' frmMain as it shows; then the operator closes it (the exit question is answered).
                             Dim m = Application.OpenForms.OfType(Of frmMain)().Single()
                             _mainShown = {m.Visible, m.mnuFile.Visible, m.mnuWindow.Visible, m.mnuLockUserEditor.Visible, m.Picture1.Visible, m.ImgLockUser.Visible}
                             m.Close()
                         End Sub)

        Assert.Equal(OperatorUser, OperatorName)
        Assert.Equal({True, True, True, True, True, True}, _mainShown)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim login As New frmLogin
        WithModalsClosed(Sub() ClickOk(login, OperatorUser, "wrong-password"))

        Assert.Contains(_closed, Function(s) s.Contains("Invalid username or password"))
        Assert.False(login.IsDisposed)
    End Sub
End Class
