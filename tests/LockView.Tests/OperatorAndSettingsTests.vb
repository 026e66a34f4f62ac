''' <summary>
''' LockView's Operator Editor (Window > Operator Editor) and Settings (Window > Settings), driven
''' from frmMain after login as an operator drives them.
''' </summary>
Public Class OperatorAndSettingsTests

    Shared Sub New()
        LockViewSession.Prepare()
    End Sub

    ''' <summary>Logs in, opens the Operator Editor from the menu, adds an operator through Add
    ''' Operator / OK; returns the texts of the messages shown.</summary>
    Private Shared Function AddOperator(name As String, password1 As String, password2 As String, acl As Integer) As List(Of String)
        Return LockViewSession.WithModalsClosed(Sub()
                                                    Dim m = LogIn()
                                                    m.mnuInterfaceUserEditor.PerformClick()
                                                    Dim ed = Application.OpenForms.OfType(Of frmInterfaceUser)().Single()
                                                    ed.cmdAddUser.PerformClick()
                                                    ed.txtUserName.Text = name
                                                    ed.txtPassword1.Text = password1
                                                    ed.txtPassword2.Text = password2
                                                    ed.LookUpEdit1.EditValue = acl
                                                    ed.cmdOK.PerformClick()
                                                    ed.cmdClose.PerformClick()
                                                    m.Close()
                                                End Sub)
    End Function

    <Fact>
    Public Sub OperatorAddsAnOperatorWhosePasswordTheLoginAccepts()
        Const name = "H-ops-new"
        Sql("DELETE FROM InterfaceUsers WHERE Username = @p0", name)

        Dim closed = AddOperator(name, "Pass-H1", "Pass-H1", ZenteBex.LockView.View.Forms.OperatorEditorForm.Acl.NarcId)

        Assert.DoesNotContain(closed, Function(s) s.Contains("Error"))
        Assert.True(CheckCrypt("Pass-H1", CStr(Sql("SELECT Password FROM InterfaceUsers WHERE Username = @p0", name))))
        Assert.Equal(2, CInt(Sql("SELECT Acl FROM InterfaceUsers WHERE Username = @p0", name)))
        Assert.Equal(OperatorUser, CStr(Sql("SELECT ModifyUser FROM InterfaceUsers WHERE Username = @p0", name)))
    End Sub

    <Fact>
    Public Sub NameInUseIsRefusedAndTheOperatorKeepsHisPassword()
        Const name = "H-ops-dup"
        Sql("DELETE FROM InterfaceUsers WHERE Username = @p0; INSERT INTO InterfaceUsers (Username, Password, Acl) VALUES (@p0, @p1, 0)", name, NewCrypt("Dup-pw1"))

        Dim closed = AddOperator(name, "Other-pw", "Other-pw", 0)

        Assert.Contains(closed, Function(s) s.Contains("That username is already in use."))
        Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM InterfaceUsers WHERE Username = @p0", name)))
        Assert.True(CheckCrypt("Dup-pw1", CStr(Sql("SELECT Password FROM InterfaceUsers WHERE Username = @p0", name))))
    End Sub

    <Fact>
    Public Sub BlankPasswordIsRefused()
        Const name = "H-ops-blank"
        Sql("DELETE FROM InterfaceUsers WHERE Username = @p0", name)

        Dim closed = AddOperator(name, "", "", 0)

        Assert.Contains(closed, Function(s) s.Contains("Password must be at least 4 characters."))
        Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM InterfaceUsers WHERE Username = @p0", name)))
    End Sub

    <Fact>
    Public Sub EditingTheAccessLeavesThePasswordAlone()
        Const name = "H-ops-edit"
        Sql("DELETE FROM InterfaceUsers WHERE Username = @p0; INSERT INTO InterfaceUsers (Username, Password, Acl) VALUES (@p0, @p1, 0)", name, NewCrypt("Edit-pw1"))

        Dim closed = LockViewSession.WithModalsClosed(Sub()
                                                          Dim m = LogIn()
                                                          m.mnuInterfaceUserEditor.PerformClick()
                                                          Dim ed = Application.OpenForms.OfType(Of frmInterfaceUser)().Single()
                                                          ed.lstUsers.ListIndex = Enumerable.Range(0, ed.lstUsers.ListCount).First(Function(i) Trim(ed.lstUsers.List(CShort(i))) = name)
                                                          ed.cmdEditUser.PerformClick()
                                                          ed.LookUpEdit1.EditValue = ZenteBex.LockView.View.Forms.OperatorEditorForm.Acl.Notifier
                                                          ed.cmdOK.PerformClick()
                                                          ed.cmdClose.PerformClick()
                                                          m.Close()
                                                      End Sub)

        Assert.DoesNotContain(closed, Function(s) s.Contains("Error"))
        Assert.Equal(1, CInt(Sql("SELECT Acl FROM InterfaceUsers WHERE Username = @p0", name)))
        Assert.True(CheckCrypt("Edit-pw1", CStr(Sql("SELECT Password FROM InterfaceUsers WHERE Username = @p0", name))))
    End Sub

    <Fact>
    Public Sub AnOperatorOtherThanAdminCannotDeleteTheAdminAccount()
        Sql("DELETE FROM InterfaceUsers WHERE Username = 'Admin'; INSERT INTO InterfaceUsers (Username, Password, Acl) VALUES ('Admin', @p0, 0)", NewCrypt("Admin-pw1"))
        Try
            Dim closed = LockViewSession.WithModalsClosed(Sub()
                                                              Dim m = LogIn()
                                                              m.mnuInterfaceUserEditor.PerformClick()
                                                              Dim ed = Application.OpenForms.OfType(Of frmInterfaceUser)().Single()
                                                              ed.lstUsers.ListIndex = Enumerable.Range(0, ed.lstUsers.ListCount).First(Function(i) Trim(ed.lstUsers.List(CShort(i))) = "Admin")
                                                              ed.cmdDelUser.PerformClick()
                                                              ed.cmdClose.PerformClick()
                                                              m.Close()
                                                          End Sub,
                                                          Function(f)
                                                              If f.Text <> "Delete Confirmation" Then Return False
                                                              Click(f, "Yes")
                                                              Return True
                                                          End Function)

            Assert.Contains(closed, Function(s) s.Contains("You must be logged in as Admin if you want to delete the Admin account."))
            Assert.Equal(1, CInt(Sql("SELECT COUNT(*) FROM InterfaceUsers WHERE Username = 'Admin'")))
        Finally
            Sql("DELETE FROM InterfaceUsers WHERE Username = 'Admin'")
        End Try
    End Sub

    ''' <summary>Logs in on the server install (the machine LockServ runs on: Config.ini's
    ''' InstalledAs=SERVER, which login reads into IsInstalledAsServer; set here in this process only,
    ''' as the file is shared), opens Settings from the menu and hands the window to work (once);
    ''' other modal windows go to other. Returns the texts of the messages shown.</summary>
    Private Shared Function InSettings(work As Action(Of frmOptions), Optional other As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim done As Boolean
        Return LockViewSession.WithModalsClosed(Sub()
                                                    Dim m = LogIn()
                                                    IsInstalledAsServer = True
                                                    m.mnuLogTrails.PerformClick()
                                                    m.Close()
                                                End Sub,
                                                Function(f)
                                                    If Not TypeOf f Is frmOptions Then Return other IsNot Nothing AndAlso other(f)
                                                    If Not done Then
                                                        done = True
                                                        ' After this tick: ticks do not run inside one, and work may open modal windows.
                                                        f.BeginInvoke(Sub() work(DirectCast(f, frmOptions)))
                                                    End If
                                                    Return Not f.IsDisposed AndAlso f.Visible
                                                End Function)
    End Function

    <Fact>
    Public Sub MaxConnectionsSavedByOkShowWhenSettingsOpenAgain()
        Dim was = CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'MaxConn'"))
        Dim shown As String = Nothing, dsn As String = Nothing
        Try
            Dim closed = InSettings(Sub(o)
                                        o.txtMaxConn.Text = "17"
                                        o.cmdOK.PerformClick()
                                    End Sub)
            closed.AddRange(InSettings(Sub(o)
                                           shown = o.txtMaxConn.Text
                                           dsn = o.cmbDSNs.Text
                                           o.Close()
                                       End Sub))

            Assert.DoesNotContain(closed, Function(s) s.Contains("Error"))
            Assert.Equal("17", CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'MaxConn'")))
            Assert.Equal("17", shown)
            ' The DSN list names this machine's DSN without its "LockView5-" and selects it.
            Assert.Equal("Main", dsn)
        Finally
            Sql("UPDATE DbKeys SET DbKeyValue = @p0 WHERE DbKeyName = 'MaxConn'", If(was, "5"))
        End Try
    End Sub

    ''' <summary>Clicks the button of a message or input box that shows this text.</summary>
    Private Shared Sub Click(f As Form, text As String)
        f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    <Fact>
    Public Sub ReservedPortIsAskedAgainAndTheNextPortIsStored()
        Dim was = CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'TcpPort'"))
        Dim entries As New Queue(Of String)({"9999", "5310"})
        Dim caption As String = Nothing
        Try
            Dim closed = InSettings(Sub(o)
                                        o.cmdPortSet.PerformClick()
                                        caption = o.lblPort.Caption
                                        o.Close()
                                    End Sub,
                                    Function(f)
                                        If f.Text = "Are You Sure?" Then
                                            Click(f, "Yes")
                                        ElseIf f.Text = "Port Edit" AndAlso entries.Count > 0 Then
                                            f.Controls.OfType(Of TextBox)().Single().Text = entries.Dequeue()
                                            Click(f, "OK")
                                        Else
                                            Return False
                                        End If
                                        Return True
                                    End Function)

            Assert.Contains(closed, Function(s) s.Contains("The TCP/IP Port you selected is reserved."))
            Assert.Equal("5310", CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'TcpPort'")))
            Assert.Equal("LockServ Server Port: 5310", caption)
        Finally
            LsPort = ""
            Sql("UPDATE DbKeys SET DbKeyValue = @p0 WHERE DbKeyName = 'TcpPort'", If(was, "4308"))
        End Try
    End Sub

    ''' <summary>The Access driver registered as .ci/run and the README register it for Privilege.exe's
    ''' CREATEDSN: Debian's SQLite ODBC driver (where its package put it) with the setup part
    ''' stubs/AccessOdbcSetup (built beside the tests).</summary>
    Friend Shared Sub RegisterAccessDriver()
        Dim driver As String
        Using p = Process.Start(New ProcessStartInfo("dpkg", "-L libsqliteodbc") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            driver = p.StandardOutput.ReadToEnd().Split(ControlChars.Lf).First(Function(l) l.EndsWith("/libsqlite3odbc.so"))
        End Using
        Dim psi As New ProcessStartInfo("odbcinst", "-i -d -r") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using p = Process.Start(psi)
            p.StandardInput.Write("[Microsoft Access Driver (*.mdb)]" & vbLf & "Driver=" & driver & vbLf &
                                  "Setup=" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libaccessodbcsetup.so") & vbLf)
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
    End Sub

    Private Shared Function Listed(o As frmOptions) As String()
        Return o.cmbDSNs.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
    End Function

    ''' <summary>Settings > DSN for an existing database: the DSN names the file, through
    ''' Privilege.exe; the list shows it selected. Delete DSN (answered Yes) removes it again.</summary>
    <Fact>
    Public Sub DsnForAnExistingDatabaseIsAddedAndDeleteDsnRemovesIt()
        RegisterAccessDriver()
        Dim mdb = Path.Combine(Path.GetTempPath(), "H21 exist.mdb")
        File.WriteAllText(mdb, "")
        Dim added As String() = Nothing, selected As String = Nothing, deleted As String() = Nothing, ini As String = Nothing
        Dim forms = Windows(Of frmAddNewDSN)(
            Sub(a)
                ' A name in use is refused, then the new one is taken.
                a.txtDSNName.Text = "Main"
                a.txtFilename.Text = mdb
                a.cmdOK.PerformClick()
                a.txtDSNName.Text = "H21exist"
                a.cmdOK.PerformClick()
            End Sub)
        Dim closed = InSettings(Sub(o)
                                    ' The DSN buttons are on the Database tab.
                                    o.SSTab1.Tab = 1
                                    Application.DoEvents()
                                    o.cmdExistDSN.PerformClick()
                                    added = Listed(o)
                                    selected = o.cmbDSNs.Text
                                    ini = File.ReadAllText("/etc/odbc.ini")
                                    o.cmdDeleteDSN.PerformClick()
                                    deleted = Listed(o)
                                    o.cmdCancel.PerformClick()
                                End Sub,
                                Function(f)
                                    If f.Text <> "LockView - Question" Then Return forms(f)
                                    Click(f, "Yes")
                                    Return True
                                End Function)

        Assert.Contains(closed, Function(s) s.Contains("That DSN name is already in use."))
        Assert.Contains("H21exist", added)
        Assert.Equal("H21exist", selected)
        Assert.Contains("[LockView5-H21exist]" & vbLf & "Driver=Microsoft Access Driver (*.mdb)" & vbLf & "DBQ=" & mdb, ini)
        Assert.DoesNotContain("H21exist", deleted)
        Assert.Contains("Main", deleted)
        Assert.DoesNotContain("[LockView5-H21exist]", File.ReadAllText("/etc/odbc.ini"))
    End Sub

    ''' <summary>Settings > Create DSN: a new database file from the program's template and its DSN,
    ''' through Privilege.exe; a file that exists already is refused.</summary>
    <Fact>
    Public Sub CreateDsnMakesTheDatabaseFromTheTemplateAndItsDsn()
        RegisterAccessDriver()
        Dim taken = Path.Combine(Path.GetTempPath(), "H21 taken.mdb"), mdb = Path.Combine(Path.GetTempPath(), "H21 new.mdb")
        File.WriteAllText(taken, "")
        File.Delete(mdb)
        Dim added As String() = Nothing, ini As String = Nothing
        Dim forms = Windows(Of frmAddNewDSN)(
            Sub(a)
                a.txtDSNName.Text = "H21new"
                a.txtFilename.Text = taken
                a.cmdOK.PerformClick()
                a.txtFilename.Text = mdb
                a.cmdOK.PerformClick()
            End Sub)
        Try
            Dim closed = InSettings(Sub(o)
                                        ' The DSN buttons are on the Database tab.
                                        o.SSTab1.Tab = 1
                                        Application.DoEvents()
                                        o.cmdAddNewDSN.PerformClick()
                                        added = Listed(o)
                                        ini = File.ReadAllText("/etc/odbc.ini")
                                        o.cmdCancel.PerformClick()
                                    End Sub, forms)

            Assert.Contains(closed, Function(s) s.Contains("File already exists, please enter a new database filename."))
            Assert.Contains("H21new", added)
            Assert.Contains("[LockView5-H21new]" & vbLf & "Driver=Microsoft Access Driver (*.mdb)" & vbLf & "DBQ=" & mdb, ini)
            Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LockView5.tpl")), File.ReadAllBytes(mdb))
        Finally
            Process.Start("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Privilege.exe") & " DELETEDSN LockView5-H21new ""Microsoft Access Driver (*.mdb)""").WaitForExit()
        End Try
    End Sub

    ''' <summary>Settings > Server activity: a server's IP and port that answer are kept (DbKeys
    ''' MRUIpPort) and shown when the viewer opens again; a port where nothing answers is refused.
    ''' LockView here connects to LockServ (started without -k), which runs beside it as the lock
    ''' service runs it.</summary>
    <Fact>
    Public Sub ServerActivityKeepsTheServerThatAnswers()
        Dim was = CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'MRUIpPort'"))
        Dim port = CInt(If(CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'TcpPort'")), "4308"))
        Dim dead As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        dead.Start()
        Dim deadPort = CType(dead.LocalEndpoint, Net.IPEndPoint).Port
        dead.Stop()
        Dim lockServ = Process.Start(New ProcessStartInfo("mono", "LockServ.exe -P" & port) With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        Dim until = Now.AddSeconds(30)
        While Now < until AndAlso Not Listening(port)
            Threading.Thread.Sleep(200)
        End While
        Dim shown As String = Nothing
        Dim viewers = Windows(Of frmServerActivity)(
            Sub(s)
                Activate(s)
                For Each p In {deadPort, port}
                    s.cmdIpPort.PerformClick()
                    s.txtIP.Text = "127.0.0.1"
                    s.txtPort.Text = CStr(p)
                    s.cmdIpPort.PerformClick()
                Next
                s.cmdDone.PerformClick()
            End Sub,
            Sub(s)
                Activate(s)
                shown = s.txtIP.Text & ":" & s.txtPort.Text & "|" & s.Caption
                s.cmdDone.PerformClick()
            End Sub)
        Try
            Dim closed = InSettings(Sub(o)
                                        Constant.LsNoConnect = False
                                        o.cmdLsActivity.PerformClick()
                                        o.cmdLsActivity.PerformClick()
                                        o.Close()
                                    End Sub, viewers)

            Assert.Contains(closed, Function(s) s.Contains("Please verify or edit the Server IP and Port."))
            Assert.Equal("127.0.0.1:" & port, CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'MRUIpPort'")))
            Assert.Equal("127.0.0.1:" & port & "|Lockserver Activity", shown)
        Finally
            Constant.LsNoConnect = True
            If Not lockServ.HasExited Then lockServ.Kill()
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'MRUIpPort'")
            If was IsNot Nothing Then Sql("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('MRUIpPort', @p0, GETDATE())", was)
        End Try
    End Sub

    ''' <summary>Settings > Server activity, connected to LockServ (its last server), lists two
    ''' classic locks new to LockServ as they connect (LockView's #USB starts their relays) and keeps
    ''' them listed over three persistence ticks while they stay connected; one unplugged (its
    ''' adapter, the socat pair, gone) is dropped and the other stays.</summary>
    <Fact>
    Public Sub ServerActivityKeepsConnectedLocksListed()
        Dim was = CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'MRUIpPort'"))
        Dim port = CInt(If(CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'TcpPort'")), "4308"))
        Dim ticks As New List(Of String)   ' the serials listed as each persistence tick begins
        Dim both As String = Nothing, kept As String = Nothing, unplugged As Integer = -1
        Try
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'MRUIpPort'; INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('MRUIpPort', @p0, GETDATE())", "127.0.0.1:" & port)
            WithClassicLocks(&H31, 2,
                Sub(locks)
                    both = String.Join(" ", locks.Select(AddressOf LockSerial).OrderBy(Function(x) x))
                    kept = LockSerial(locks(0))
                    ' The window works on as the operator watches it. After four ticks that began with
                    ' both listed (three sweeps kept them) the second lock is unplugged; the window
                    ' closes once a tick begins with the first alone, or after 30 ticks.
                    Dim viewers = Windows(Of frmServerActivity)(
                        Sub(s)
                            AddHandler s.tmrPersist.Tick,
                                Sub()
                                    ticks.Add(String.Join(" ", Enumerable.Range(0, s.lstLocks.ListCount).Select(Function(i) Strings.Right(s.lstLocks.List(i), 16)).OrderBy(Function(x) x)))
                                    If unplugged < 0 AndAlso ticks.Where(Function(t) t = both).Count() >= 4 Then
                                        ' pkill, as Mono's process list throws when a process ends while it is read.
                                        Using k = Process.Start("pkill", "-f classiclock" & LockSerial(locks(1)))
                                            k.WaitForExit()
                                            If k.ExitCode = 0 Then unplugged = ticks.Count
                                        End Using
                                    ElseIf ticks.Last() = kept OrElse ticks.Count = 30 Then
                                        s.BeginInvoke(Sub() s.cmdDone.PerformClick())
                                    End If
                                End Sub
                            s.txtPersist.Text = "3"
                            Activate(s)
                        End Sub)
                    InSettings(Sub(o)
                                   Constant.LsNoConnect = False
                                   o.cmdLsActivity.PerformClick()
                                   o.Close()
                               End Sub, viewers)
                End Sub)
        Finally
            Constant.LsNoConnect = True
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'MRUIpPort'")
            If was IsNot Nothing Then Sql("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('MRUIpPort', @p0, GETDATE())", was)
        End Try
        ' From the tick that first began with both listed, the next three still do; the unplugged
        ' lock is gone within eight ticks (24 s), and the other is listed throughout.
        Dim seen = ticks.IndexOf(both)
        Assert.True(seen >= 0 AndAlso ticks.Count > seen + 3, String.Join(" | ", ticks))
        Assert.All(ticks.Skip(seen).Take(4), Sub(t) Assert.Equal(both, t))
        Assert.True(unplugged > 0 AndAlso ticks.Last() = kept AndAlso ticks.Count - unplugged <= 8, String.Join(" | ", ticks))
        Assert.All(ticks.Skip(seen), Sub(t) Assert.Contains(kept, t))
    End Sub

    ''' <summary>Settings > Server activity lists both locks of two records that come in one packet
    ''' (two locks connected at once; the server here sends them as LockServ frames them).</summary>
    <Fact>
    Public Sub ServerActivityListsEachLockOfOnePacket()
        Dim was = CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'MRUIpPort'"))
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Dim accepted = server.AcceptTcpClientAsync()
        Dim sns = {"0A1B2C3D4E5F0001", "0A1B2C3D4E5F0002"}
        Dim listed As String() = Nothing
        Dim viewers = Windows(Of frmServerActivity)(
            Sub(s)
                Activate(s)
                Dim packet = Encoding.ASCII.GetBytes(String.Concat(sns.Select(Function(sn) "%L:" & sn & vbCrLf)))
                If accepted.Wait(10000) Then accepted.Result.GetStream().Write(packet, 0, packet.Length)
                Dim until = Now.AddSeconds(5)
                While s.lstLocks.ListCount < 2 AndAlso Now < until
                    Application.DoEvents()
                End While
                listed = Enumerable.Range(0, s.lstLocks.ListCount).Select(Function(i) Strings.Right(s.lstLocks.List(i), 16)).ToArray()
                s.cmdDone.PerformClick()
            End Sub)
        Try
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'MRUIpPort'; INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('MRUIpPort', @p0, GETDATE())", "127.0.0.1:" & CType(server.LocalEndpoint, Net.IPEndPoint).Port)
            InSettings(Sub(o)
                           Constant.LsNoConnect = False
                           o.cmdLsActivity.PerformClick()
                           o.Close()
                       End Sub, viewers)
        Finally
            Constant.LsNoConnect = True
            If accepted.IsCompleted Then accepted.Result.Close()
            server.Stop()
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'MRUIpPort'")
            If was IsNot Nothing Then Sql("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('MRUIpPort', @p0, GETDATE())", was)
        End Try
        Assert.Equal(sns, listed)
    End Sub
End Class
