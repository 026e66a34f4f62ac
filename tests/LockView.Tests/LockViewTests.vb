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

    ''' <summary>Clicks button on a message box whose text holds text, once, after the tick that found it.</summary>
    Private ReadOnly _answered As New HashSet(Of Form)
    Private Function Answered(f As Form, text As String, button As String) As Boolean
        If Not Said(f).Contains(text) Then Return False
        If _answered.Add(f) Then ClickLater(f, button)
        Return True
    End Function

    ''' <summary>The upgrade start (-u): the wizard's remaining import from a LockView 4 database that
    ''' lacks those tables fails, and its rollback is declined. The step is not saved as done, and
    ''' LockView does not take the upgrade for a success.</summary>
    <Fact>
    Public Sub RemainingImportFailedAndNotRolledBackIsNotTakenForDone()
        Sql("DROP DATABASE IF EXISTS LockView4H; CREATE DATABASE LockView4H")
        Using cn As New SqlClient.SqlConnection(ConnectionString.Replace("=LockView;", "=LockView4H;")), cmd As New SqlClient.SqlCommand("CREATE TABLE DbKeys (DbKeyName nvarchar(50), DbKeyValue nvarchar(50)); INSERT INTO DbKeys VALUES ('DbLevel', '450'), ('ScriptLevel', '450'), ('IndiLatch', 'True'), ('IndiSlave', 'True'), ('IndiMain', 'True'), ('Multilatch32', 'True')", cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        AddDsn("LOCKVIEW4-H", "LockView4H")
        Process.Start("sh", "-c ""printf '[LOCKVIEW4-H]\nDriver=SQL Server\nServer=127.0.0.1\nPort=14330\nDatabase=LockView4H\nTDS_Version=7.4\n' | odbcinst -i -s -l -r""").WaitForExit()
        Sql("DELETE FROM DbKeys WHERE DbKeyName IN ('UpgradeFromDSN', 'UpgradeState'); INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('UpgradeFromDSN', 'H', GETDATE()), ('UpgradeState', 'GroupsImported', GETDATE())")
        Dim offered As Boolean?, closed As List(Of String), state As Object
        Constant.StartUpgrade = True
        Try
            closed = LockViewSession.WithModalsClosed(
                Sub()
                    Dim m = LogIn()
                    ' On a slow start frmMain is still starting when LogIn stops waiting: its Shown opens the wizard.
                    While m IsNot Nothing AndAlso Not IsMainOpen AndAlso Not m.IsDisposed
                        Application.DoEvents()
                    End While
                    If IsMainOpen Then m.Close() : Return
                    ' LockView ended inside DoEvents, and Mono posted its quit message to this loop's
                    ' main form, already disposed, where it was lost: posted again with no main form.
                    Dim mwf = GetType(Application).GetNestedType("MWFThread", Reflection.BindingFlags.NonPublic)
                    Dim current = mwf.GetProperty("Current", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
                    CType(mwf.GetProperty("Context", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(current), ApplicationContext).MainForm = Nothing
                    Application.Exit()
                End Sub,
                Function(f)
                    Dim w = TryCast(f, frmUpgradeWiz)
                    If w Is Nothing Then Return Answered(f, "fully populated", "Yes") OrElse Answered(f, "Roll Back", "No")
                    ' Once it opened (no message over it): at the remaining step, Import Remaining; then Close.
                    If offered Is Nothing AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(x) x IsNot w AndAlso x.Modal) Then
                        offered = w.fraImportRemaining.Enabled
                        w.BeginInvoke(Sub()
                                          If offered Then w.btnRemaining.PerformClick()
                                          w.btnClose.PerformClick()
                                      End Sub)
                    End If
                    Return True
                End Function)
        Finally
            Constant.StartUpgrade = False
            Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\ODBC\ODBC.INI\LOCKVIEW4-H")
            Process.Start("odbcinst", "-u -s -l -n LOCKVIEW4-H").WaitForExit()
            state = Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'UpgradeState'")
            Sql("DELETE FROM DbKeys WHERE DbKeyName IN ('UpgradeFromDSN', 'UpgradeState')")
        End Try
        Assert.True(offered, String.Join(" / ", closed))
        Assert.Contains(closed, Function(s) s.Contains("An error occurred during the Upgrade action"))
        Assert.DoesNotContain(closed, Function(s) s.Contains("imported successfully"))
        Assert.Equal("GroupsImported", state)
    End Sub
End Class
