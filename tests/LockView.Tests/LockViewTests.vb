''' <summary>
''' LockView's start and login. The start stops at the licence check (the CrypKey stand-in always
''' refuses). The login tests begin behind that check (see LockViewSession).
''' </summary>
Public Class LockViewTests
    ''' <summary>frmMain as it showed: open for work, visible, its File/Window/Lock-User menus, its shortcut bar.</summary>
    Private _mainShown As Boolean()

    Shared Sub New()
        LockViewSession.Prepare()
    End Sub

    <Fact>
    Public Sub LaunchStopsAtTheLicenceCheck()
        Dim ok As Boolean = True
        Dim kind = DorteTia.LightODBC.ADOConfig.LibraryKind
        ' The licence dialog (frmRegister, modal) is closed as an operator would close it.
        Using t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub() Application.OpenForms.OfType(Of frmRegister)().ToList().ForEach(Sub(f) f.Close())
            t.Start()
            ok = AppLaunch.AppLaunchOk()
        End Using
        ' The connection kind it set is put back for the tests after it: in LockView it is set before
        ' Utility's clsUpdate (first used on the login's path) sets ODBC, once a process.
        DorteTia.LightODBC.ADOConfig.LibraryKind = kind
        Assert.False(ok)
        Assert.Contains("LockView is not registered; launch aborted.", File.ReadAllText(Path.Combine(ZenteBex.clsAppLogging.GetLoggingPath(), "Lockview.log")))
    End Sub

    <Fact>
    Public Sub OperatorOfTheDatabaseLogsInToTheMainForm()
        ' AppLaunchOk's steps behind the licence check: no BCP key, the DSN is no Access file.
        Assert.Equal("", clsSysParamUtil.GetRegistry("BCPUnlock", ""))
        Assert.Equal("", clsSysParamUtil.GetDsnRegValue(clsSysParamUtil.GetIni("DSN", ""), "DBQ"))

        LockViewSession.WithModalsClosed(Sub()
                             ' frmMain as it shows; then the operator closes it (the exit question is answered).
                             Dim m = LogIn()
                             _mainShown = {IsMainOpen, m.Visible, m.mnuFile.Visible, m.mnuWindow.Visible, m.mnuLockUserEditor.Visible, m.Picture1.Visible, m.ImgLockUser.Visible}
                             m.Close()
                         End Sub)

        Assert.Equal(OperatorUser, OperatorName)
        Assert.Equal({True, True, True, True, True, True, True}, _mainShown)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim login As New frmLogin
        Dim closed = LockViewSession.WithModalsClosed(Sub() ClickOk(login, OperatorUser, "wrong-password"))

        Assert.Contains(closed, Function(s) s.Contains("Invalid username or password"))
        Assert.False(login.IsDisposed)
        ' The login's own setup listed this machine's DSN (registry and ODBC) and chose it.
        Assert.Equal({"Main"}, login.cmbDSNs.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray())
        Assert.Equal("Log in to: Main", login.lblLoginDB.Caption)
        Assert.Equal(DsnName, Dsn)
    End Sub
End Class
