''' <summary>
''' The manufacturing screen (File > More Windows with the manufacturing code, see LockViewSession)
''' on its two Access databases, SQLite files here (stubs/AccessOdbcSetup), that the tests make in a
''' folder of their own: each job from its button. Rows written here carry the tag H-mfg.
''' </summary>
Public Class ManufacturingTests
    Implements IDisposable

    Private Const Code As String = "ZKJHNR83JSALF81LF89M"
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "H-mfg " & Guid.NewGuid().ToString("N"))
    Private ReadOnly bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly seen As New HashSet(Of Form)
    ''' <summary>What the file dialogs are answered, in turn.</summary>
    Private ReadOnly files As New Queue(Of String)
    ''' <summary>A message box (or input box) showing the text is answered with the button (or the
    ''' text typed); the others are closed.</summary>
    Private ReadOnly replies As New List(Of KeyValuePair(Of String, String))

    Shared Sub New()
        LockViewSession.Prepare()
        OperatorAndSettingsTests.RegisterAccessDriver()
    End Sub

    Public Sub New()
        Directory.CreateDirectory(dir)
        For Each key In {"PresetPath", "ManufPath"}
            clsSysParamUtil.SetRegistry(key, "")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each key In {"PresetPath", "ManufPath", "MergePath1", "MergePath2", "TempPath"}
            clsSysParamUtil.SetRegistry(key, "")
        Next
        For Each dsn In {"Config", "Manuf", "Transient", "Merge1", "Merge2"}
            Privilege("DELETEDSN", dsn & "DSN", "Microsoft Access Driver (*.mdb)")
        Next
        Directory.Delete(dir, True)
    End Sub

    Private Sub Privilege(ParamArray args() As String)
        Process.Start(New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(bin, "Privilege.exe")}.Concat(args).Select(Function(a) """" & a & """"))) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ''' <summary>Logs in, opens the manufacturing screen from File > More Windows and, once it shows with
    ''' no other window over it, runs work in it and closes it with its Close button. The file dialogs,
    ''' message and input boxes it opens are answered as files and replies say; other windows go to
    ''' other, else are closed. Returns the texts of the windows closed unanswered.</summary>
    Private Function InScreen(work As Action(Of frmManufacturer), Optional other As Func(Of Form, Boolean) = Nothing, Optional before As Action = Nothing) As List(Of String)
        Dim typed = False, opened = False, failed As Exception = Nothing
        Dim closed = WithModalsClosed(
            Sub()
                Dim m = LogIn()
                If before IsNot Nothing Then before()
                m.mnuMore.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                If f.Text.EndsWith(" - Input") AndAlso Said(f).Contains("Please enter the window code:") Then
                    If Not typed Then typed = True : Answer(f, Code)
                    Return True
                End If
                Dim mf = TryCast(f, frmManufacturer)
                If mf IsNot Nothing Then
                    ' Once its Load is over (with LockServ, Load's calls pump messages, and this tick can run inside it).
                    If Not opened AndAlso mf.Visible AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(x) x IsNot mf AndAlso x.Modal) AndAlso Not Environment.StackTrace.Contains("frmManufacturer.Form_Load") Then
                        opened = True
                        Activate(mf)
                        mf.BeginInvoke(New Action(Sub()
                                                      Try
                                                          work(mf)
                                                      Catch ex As Exception
                                                          failed = ex
                                                      Finally
                                                          mf.cmdClose.PerformClick()
                                                      End Try
                                                  End Sub))
                    End If
                    Return True
                End If
                If seen.Contains(f) Then Return True
                If AllControls(f).Any(Function(c) c.GetType().Name = "DirComboBox") AndAlso files.Count > 0 Then
                    ' Mono's file dialog: the file's name typed, Open or Save clicked.
                    seen.Add(f)
                    AllControls(f).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = files.Dequeue()
                    ClickLater(f, If(AllControls(f).OfType(Of ButtonBase)().Any(Function(b) b.Text.Replace("&", "") = "Save"), "Save", "Open"))
                    Return True
                End If
                If Said(f).Contains("disconnected your cables") Then seen.Add(f) : ClickLater(f, "OK") : Return True
                Dim reply = replies.FirstOrDefault(Function(r) Said(f).Contains(r.Key) AndAlso (f.Text.EndsWith(" - Input") OrElse AllControls(f).OfType(Of ButtonBase)().Any(Function(b) b.Text.Replace("&", "") = r.Value)))
                If reply.Key IsNot Nothing Then
                    seen.Add(f)
                    If f.Text.EndsWith(" - Input") Then Answer(f, reply.Value) Else ClickLater(f, reply.Value)
                    Return True
                End If
                Return other IsNot Nothing AndAlso other(f)
            End Function)
        Assert.True(opened)
        If failed IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failed).Throw()
        Return closed
    End Function

    ''' <summary>The error messages shown but the one the screen shows on opening here (no bootloader
    ''' of its default lock in the database's firmware) and the login's refusal of a wrong password.</summary>
    Private Shared Function Errors(closed As List(Of String)) As String()
        Return closed.Where(Function(s) s.Contains(" - Error|") AndAlso Not s.Contains("bootload file") AndAlso Not s.Contains("Invalid entry")).ToArray()
    End Function

    ''' <summary>While busy, the windows that a job brings are noted in brought (title and text) and
    ''' closed: for InScreen's other.</summary>
    Private busy As Boolean
    Private ReadOnly brought As New List(Of String)

    Private Function Bringing(f As Form) As Boolean
        If busy Then brought.Add(f.Text & "|" & Said(f))
        Return False
    End Function

    ''' <summary>Types answer into LockView's input box and clicks OK.</summary>
    Private Shared Sub Answer(f As Form, answer As String)
        For Each c In AllControls(f).Where(Function(x) x.GetType().Name = "TextEdit")
            CObj(c).EditValue = answer
        Next
        ClickLater(f, "OK")
    End Sub

    ''' <summary>Create New Configuration Database and Create New Manufacturing Database copy their
    ''' templates to the files named and connect to them through new DSNs; a file that exists is
    ''' refused; with both databases the screen's other two tabs open.</summary>
    <Fact>
    Public Sub BothDatabasesAreCreatedAndTheOtherTabsEnable()
        Dim taken = Path.Combine(dir, "taken.mdb"), presets = Path.Combine(dir, "H-mfg config.mdb"), manuf = Path.Combine(dir, "H-mfg manuf.mdb")
        File.WriteAllText(taken, "")
        For Each f In {taken, presets, taken, manuf}
            files.Enqueue(f)
        Next
        replies.Add(New KeyValuePair(Of String, String)("Do you want to overwrite it?", "OK"))
        Dim before As Boolean(), after As Boolean() = Nothing, paths As String = Nothing
        Dim closed = InScreen(Sub(mf)
                                  before = {mf.SSTab1.TabEnabled(1), mf.SSTab1.TabEnabled(2)}
                                  mf.cmdCreateNewPresetDb.PerformClick()
                                  mf.cmdNewDatabase.PerformClick()
                                  mf.cmdNewDatabase.PerformClick()
                                  after = {mf.SSTab1.TabEnabled(1), mf.SSTab1.TabEnabled(2)}
                                  paths = mf.txtPresetPath.Text & "|" & mf.txtManufPath.Text
                              End Sub)

        Assert.Contains(closed, Function(s) s.Contains("File already exists. Please enter a different database name."))
        Assert.Contains(closed, Function(s) s.Contains(taken) AndAlso s.Contains("already exists"))
        Assert.Equal({False, False}, before)
        Assert.Equal({True, True}, after)
        Assert.Equal(presets & "|" & manuf, paths)
        Assert.Equal(presets, clsSysParamUtil.GetRegistry("PresetPath", ""))
        Assert.Equal(manuf, clsSysParamUtil.GetRegistry("ManufPath", ""))
        Assert.Equal(0, New FileInfo(taken).Length)
        Assert.Equal(File.ReadAllBytes(Path.Combine(bin, "Presets.tpl")), File.ReadAllBytes(presets))
        Assert.Equal(File.ReadAllBytes(Path.Combine(bin, "batch.tpl")), File.ReadAllBytes(manuf))
    End Sub

    ''' <summary>From now on a message or input box showing text is answered with answer (the
    ''' button clicked, or the text typed).</summary>
    Private Sub Answering(text As String, answer As String)
        replies.RemoveAll(Function(r) r.Key = text)
        replies.Add(New KeyValuePair(Of String, String)(text, answer))
    End Sub

    ''' <summary>Runs SQL on an Access DSN with values as ? parameters; returns the first column of the first row.</summary>
    Private Shared Function Odbc(dsn As String, sql As String, ParamArray values() As Object) As Object
        Using cn As New Data.Odbc.OdbcConnection("DSN=" & dsn), cmd As New Data.Odbc.OdbcCommand(sql, cn)
            For Each v In values
                cmd.Parameters.AddWithValue("?", v)
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Rows(dsn As String, sql As String) As String()
        Dim all As New List(Of String)
        Using cn As New Data.Odbc.OdbcConnection("DSN=" & dsn), cmd As New Data.Odbc.OdbcCommand(sql, cn)
            cn.Open()
            Using r = cmd.ExecuteReader()
                While r.Read()
                    all.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) r(i).ToString())))
                End While
            End Using
        End Using
        Return all.ToArray()
    End Function

    ''' <summary>Both databases made as the screen makes them (a copy of its template, a DSN through
    ''' Privilege.exe) and stored as the screen stores them, so that it opens on them; returns their paths.</summary>
    Private Function MakeDatabases() As String()
        Dim made = {Path.Combine(dir, "H-mfg config.mdb"), Path.Combine(dir, "H-mfg manuf.mdb")}
        File.Copy(Path.Combine(bin, "Presets.tpl"), made(0))
        File.Copy(Path.Combine(bin, "batch.tpl"), made(1))
        Privilege("CREATEDSN", "ConfigDSN", made(0))
        Privilege("CREATEDSN", "ManufDSN", made(1))
        clsSysParamUtil.SetRegistry("PresetPath", made(0))
        clsSysParamUtil.SetRegistry("ManufPath", made(1))
        Return made
    End Function

    ''' <summary>A configuration with its columns as SavePreset writes them (the lock the screen selects
    ''' by default); users are "PIN,dual PIN" of Pushbutton users. Returns its ID.</summary>
    Private Shared Function AddPreset(name As String, manuf As String, ParamArray users() As String) As Integer
        ' The screen keeps a "None Selected" configuration in every configuration database.
        If name <> "None Selected" AndAlso CInt(Odbc("ConfigDSN", "SELECT COUNT(*) FROM Presets")) = 0 Then AddPreset("None Selected", "NA")
        Dim jc As New ZenteBex.JColDLL.jCollection
        jc.AddInt("LockIndex", 13)
        jc.AddString("FWFlag", "0000")
        Dim cols As New Dictionary(Of String, Object) From {
            {"PresetName", name}, {"Description", name & " notes"}, {"DateModified", "2024-03-15 10:20:30"}, {"Archived", False},
            {"FRC", "12345678"}, {"cmbFRC", "Pushbutton"}, {"MK", ""}, {"cmbMK", jc.dumpString()}, {"Random", False}, {"MKS", False},
            {"CardDeviceSnap", 0}, {"Volume", 5}, {"Tilt", 0}, {"chkLockOut", False}, {"CardDeviceEl2", 0}, {"LockType", 0},
            {"PoundNewUser", False}, {"LockOut", "5/5/5"}, {"Volts", "9"}, {"SD", "NA"}, {"Customer", "H-mfg Co"}, {"ReprintLabel", False},
            {"Labels", 0}, {"AddUsers", users.Length > 0}, {"AdjustTime", False}, {"TimeIndex", 0}, {"PrintMode", 2}, {"PrintWhat", ""},
            {"LockFamily", 0}, {"el2Family", 0}, {"ManufDbPath", manuf}}
        For i = 0 To 4
            cols("User" & i) = If(i < users.Length, users(i), "")
            cols("cmbUser" & i) = If(i < users.Length, "Pushbutton", "")
            cols("chkUser" & i) = i = 0 AndAlso users.Length > 0
        Next
        Odbc("ConfigDSN", "INSERT INTO Presets (" & String.Join(",", cols.Keys) & ") VALUES (" & String.Join(",", cols.Keys.Select(Function(k) "?")) & ")", cols.Values.ToArray())
        Return CInt(Odbc("ConfigDSN", "SELECT MAX(ID) FROM Presets"))
    End Function

    ''' <summary>A lock's record as StoreMfrDbRecord writes it.</summary>
    Private Shared Sub AddLock(dsn As String, sn As String, made As String, shipped As String, Optional presetId As Integer = 0, Optional presets As String = "")
        Odbc(dsn, "INSERT INTO Locks (SerialNumber, PassCode, REG_Reset, ALL_Reset, MasterKey, LockType, PasscodeDate, ManufactureDate, FirmwareDate, FirmwareState, Company, CompanyShipDate, MasterKey_Supervisor, PresetID, PresetDbPath) VALUES (?, '4455667788990011', '', '12345678PB', '', '', '', ?, '01/02/2024', '4.1.18', 'H-mfg Co', ?, False, ?, ?)",
             sn, made, shipped, presetId, presets)
    End Sub

    Private Const Admin As String = "H-mfg-admin", AdminPassword As String = "Mfg-pw-17"

    ''' <summary>The manufacturing administrator, and the login window answered with his name and
    ''' first a wrong password (refused), then his own.</summary>
    Private Shared Function AdminLogsIn() As Func(Of Form, Boolean)
        Sql("DELETE FROM MfrAdminUsers WHERE Username LIKE 'H-mfg%'; INSERT INTO MfrAdminUsers (Username, Password, Supervisor) VALUES (@p0, @p1, 0)", Admin, NewCrypt(AdminPassword))
        Return Windows(Of frmMfrLogin)(
            Sub(l)
                Activate(l)
                For Each pw In {"Wrong-pw", AdminPassword}
                    l.txtUserName.Text = Admin
                    l.txtPassword.Text = pw
                    l.cmdOK.PerformClick()
                Next
            End Sub)
    End Function

    ''' <summary>The database tab's buttons open to an administrator editing a configuration (the
    ''' screen asks at its close whether to save it: No).</summary>
    Private Sub EditOnTheDatabaseTab(mf As frmManufacturer)
        Answering("save your configuration before exiting", "No")
        mf.cmdAdminLogin.PerformClick()
        mf.cmdSaveOrEditPreset.PerformClick()
        mf.SSTab1.Tab = 0
    End Sub

    ''' <summary>Browse: the database window names another manufacturing database; the screen connects to it.</summary>
    <Fact>
    Public Sub BrowsingToAnotherManufacturingDatabaseReconnects()
        Dim made = MakeDatabases()
        Dim other = Path.Combine(dir, "H-mfg other.mdb")
        File.Copy(made(1), other)
        Privilege("CREATEDSN", "TransientDSN", other)
        AddLock("TransientDSN", "H-mfg-other", "03/15/2024", "04/01/2024")
        Dim shown As String = Nothing, listed As String = Nothing
        Dim login = AdminLogsIn()
        Dim closed = InScreen(Sub(mf)
                                  EditOnTheDatabaseTab(mf)
                                  mf.cmdBrowse.PerformClick()
                                  shown = mf.txtManufPath.Text
                                  mf.SSTab1.Tab = 2
                                  listed = mf.grdManuf.TextMatrix(1, 0) & "|" & mf.grdManuf.Rows
                              End Sub,
                              Function(f) login(f) OrElse Windows(Of frmSetMSAccessDb)(Sub(w)
                                                                                         Activate(w)
                                                                                         w.txtDatabase.Text = other
                                                                                         w.cmdOK.PerformClick()
                                                                                     End Sub)(f))

        Assert.Empty(Errors(closed))
        Assert.Equal(other, shown)
        Assert.Equal(other, clsSysParamUtil.GetRegistry("ManufPath", ""))
        Assert.Equal("H-mfg-other|2", listed)
    End Sub

    ''' <summary>Administrate Mode: the login refuses a wrong password and takes the right one; the screen
    ''' turns to admin mode.</summary>
    <Fact>
    Public Sub AdminLogsInAndAWrongPasswordIsRefused()
        MakeDatabases()
        Dim shown As String = Nothing
        Dim closed = InScreen(Sub(mf)
                                  mf.cmdAdminLogin.PerformClick()
                                  shown = String.Join("|", mf.lblMode.Caption, mf.cmdAdminLogin.Caption, mf.cmdAdminUsers.Visible, IsManufAdminLogged)
                              End Sub, AdminLogsIn())

        Assert.Contains(closed, Function(s) s.Contains("Invalid entry, please try again!"))
        Assert.Equal("ADMIN MODE|Production Mode|True|True", shown)
    End Sub

    ''' <summary>Admin user maintenance lists the administrators and adds one.</summary>
    <Fact>
    Public Sub AdminUserMaintenanceListsTheAdminsAndAddsOne()
        MakeDatabases()
        Dim listed As String() = Nothing, after As String() = Nothing
        Dim login = AdminLogsIn()
        Dim maintenance = Windows(Of frmManufInterfaceUser)(
            Sub(u)
                listed = Enumerable.Range(0, u.lstUsers.ListCount).Select(Function(i) Trim(u.lstUsers.List(CShort(i)))).ToArray()
                u.cmdAddUser.PerformClick()
                u.txtUserName.Text = "H-mfg-new"
                u.txtPassword1.Text = "New-pw-17"
                u.txtPassword2.Text = "New-pw-17"
                u.cmdOK.PerformClick()
                after = Enumerable.Range(0, u.lstUsers.ListCount).Select(Function(i) Trim(u.lstUsers.List(CShort(i)))).ToArray()
                u.cmdClose.PerformClick()
            End Sub)
        Dim closed = InScreen(Sub(mf)
                                  mf.cmdAdminLogin.PerformClick()
                                  mf.cmdAdminUsers.PerformClick()
                              End Sub, Function(f) login(f) OrElse maintenance(f))

        Assert.Empty(Errors(closed))
        Assert.Contains(Admin, listed)
        Assert.DoesNotContain("H-mfg-new", listed)
        Assert.Contains("H-mfg-new", after)
        Assert.True(CheckCrypt("New-pw-17", CStr(Sql("SELECT Password FROM MfrAdminUsers WHERE Username = 'H-mfg-new'"))))
        Assert.Equal(Admin, CStr(Sql("SELECT ModifyUser FROM MfrAdminUsers WHERE Username = 'H-mfg-new'")))
    End Sub

    ''' <summary>The users window opens from Edit Users with the users of the selected configuration.</summary>
    <Fact>
    Public Sub UsersWindowShowsTheConfigurationsUsers()
        Dim made = MakeDatabases()
        AddPreset("H-mfg-users", made(1), "1234,5678", "4321,")
        Dim shown As String() = Nothing
        Dim closed = InScreen(Sub(mf)
                                  mf.cmbPresets.ListIndex = CShort(Enumerable.Range(0, mf.cmbPresets.ListCount).First(Function(i) mf.cmbPresets.List(CShort(i)) = "H-mfg-users"))
                                  mf.cmdEditUsers.PerformClick()
                              End Sub,
                              Windows(Of frmMFUsers)(Sub(u)
                                                         shown = Enumerable.Range(0, 5).Select(Function(i) String.Join(",", u.txtUser(CShort(i)).Text, u.cmbUser(CShort(i)).Text, u.txtDual(CShort(i)).Text, u.chkUser(CShort(i)).Checked, u.txtUser(CShort(i)).Enabled)).ToArray()
                                                         u.cmdCancel.PerformClick()
                                                     End Sub))

        Assert.Empty(Errors(closed))
        ' Shown only (the operator is no administrator).
        Assert.Equal({"1234,Pushbutton,5678,True,False", "4321,Pushbutton,,False,False", ",,,False,False", ",,,False,False", ",,,False,False"}, shown)
    End Sub

    ''' <summary>An administrator editing a configuration of two users clears the first user's row and
    ''' presses OK: the users window shows that row empty and the other user in his own row alone.</summary>
    <Fact>
    Public Sub AUserClearedInTheUsersWindowLeavesHisRowEmpty()
        Dim made = MakeDatabases()
        AddPreset("H-mfg-users", made(1), "1234,5678", "4321,")
        Answering("save your configuration before exiting", "No")
        Dim shown As String() = Nothing
        Dim login = AdminLogsIn()
        Dim users = Windows(Of frmMFUsers)(Sub(u)
                                               u.txtUser(0).Text = ""
                                               u.cmdOK.PerformClick()
                                           End Sub,
                                           Sub(u)
                                               shown = Enumerable.Range(0, 5).Select(Function(i) u.txtUser(CShort(i)).Text).ToArray()
                                               u.cmdCancel.PerformClick()
                                           End Sub)
        Dim closed = InScreen(Sub(mf)
                                  mf.cmdAdminLogin.PerformClick()
                                  mf.cmbPresets.ListIndex = CShort(Enumerable.Range(0, mf.cmbPresets.ListCount).First(Function(i) mf.cmbPresets.List(CShort(i)) = "H-mfg-users"))
                                  mf.cmdSaveOrEditPreset.PerformClick()
                                  mf.cmdEditUsers.PerformClick()
                                  mf.cmdEditUsers.PerformClick()
                              End Sub, Function(f) login(f) OrElse users(f))

        Assert.Empty(Errors(closed))
        Assert.Equal({"", "4321", "", "", ""}, shown)
    End Sub

    ''' <summary>An administrator editing a configuration of two users types a credential too short
    ''' into the second row, presses OK (refused) and then Cancel: both users are shown again.</summary>
    <Fact>
    Public Sub UsersCancelledAfterARefusedRowStayAsSaved()
        Dim made = MakeDatabases()
        AddPreset("H-mfg-users", made(1), "1234,5678", "4321,")
        Answering("save your configuration before exiting", "No")
        Dim shown As String() = Nothing
        Dim login = AdminLogsIn()
        Dim users = Windows(Of frmMFUsers)(Sub(u)
                                               u.txtUser(1).Text = "4"
                                               u.cmdOK.PerformClick()
                                               u.cmdCancel.PerformClick()
                                           End Sub,
                                           Sub(u)
                                               shown = Enumerable.Range(0, 5).Select(Function(i) u.txtUser(CShort(i)).Text).ToArray()
                                               u.cmdCancel.PerformClick()
                                           End Sub)
        Dim closed = InScreen(Sub(mf)
                                  mf.cmdAdminLogin.PerformClick()
                                  mf.cmbPresets.ListIndex = CShort(Enumerable.Range(0, mf.cmbPresets.ListCount).First(Function(i) mf.cmbPresets.List(CShort(i)) = "H-mfg-users"))
                                  mf.cmdSaveOrEditPreset.PerformClick()
                                  mf.cmdEditUsers.PerformClick()
                                  mf.cmdEditUsers.PerformClick()
                              End Sub, Function(f) login(f) OrElse users(f))

        Assert.Contains(closed, Function(s) s.Contains("Please fix the Cred entry for User #1"))
        Assert.Equal({"1234", "4321", "", "", ""}, shown)
    End Sub

    ''' <summary>An administrator saves two configurations (Edit, Save As...), edits one (saved again
    ''' under its name, the old one archived) and deletes the other.</summary>
    <Fact>
    Public Sub ConfigurationsAreSavedEditedAndDeleted()
        MakeDatabases()
        Answering("OK to replace configuration", "Yes")
        Answering("Are you sure you want to delete configuration", "Yes")
        Dim listed As String() = Nothing
        Dim closed = InScreen(Sub(mf)
                                  mf.cmdAdminLogin.PerformClick()
                                  Dim pick = Sub(name As String) mf.cmbPresets.ListIndex = CShort(Enumerable.Range(0, mf.cmbPresets.ListCount).First(Function(i) mf.cmbPresets.List(CShort(i)) = name))
                                  For Each c In {"H-mfg-A", "H-mfg-B", "H-mfg-A"}
                                      If c = "H-mfg-A" AndAlso listed IsNot Nothing Then pick(c)
                                      mf.cmdSaveOrEditPreset.PerformClick()
                                      mf.txtDescription.Text = c & If(listed Is Nothing, " first", " edited")
                                      mf.txtFWFlag.Text = "0000"
                                      mf.cmbFRC.Text = "Pushbutton"
                                      mf.txtFRC.Text = "12345678"
                                      mf.cmbCustomer.Text = "H-mfg Co"
                                      Answering("Save as:", c)
                                      mf.cmdSaveOrEditPreset.PerformClick()
                                      If c = "H-mfg-B" Then listed = Enumerable.Range(0, mf.cmbPresets.ListCount).Select(Function(i) mf.cmbPresets.List(CShort(i))).ToArray()
                                  Next
                                  pick("H-mfg-B")
                                  mf.cmdDelCanx.PerformClick()
                              End Sub, AdminLogsIn())

        Assert.Empty(Errors(closed))
        Assert.Equal({"None Selected", "H-mfg-A", "H-mfg-B"}, listed)
        Assert.Equal({"H-mfg-A|H-mfg-A first|True", "H-mfg-B|H-mfg-B first|True", "H-mfg-A|H-mfg-A edited|False"},
                     Rows("ConfigDSN", "SELECT PresetName, Description, Archived FROM Presets WHERE PresetName LIKE 'H-mfg%' ORDER BY ID"))
    End Sub

    <Fact>
    Public Sub AConfigurationSavedOverWithAnEmptyMinutesBoxStaysListed()
        MakeDatabases()
        Answering("OK to replace configuration", "Yes")
        Answering("Save as:", "H-mfg-A")
        Dim listed As String() = Nothing
        Dim closed = InScreen(Sub(mf)
                                  mf.cmdAdminLogin.PerformClick()
                                  For Each emptied In {False, True}
                                      If emptied Then mf.cmbPresets.ListIndex = CShort(Enumerable.Range(0, mf.cmbPresets.ListCount).First(Function(i) mf.cmbPresets.List(CShort(i)) = "H-mfg-A"))
                                      mf.cmdSaveOrEditPreset.PerformClick()
                                      mf.txtFWFlag.Text = "0000"
                                      mf.cmbFRC.Text = "Pushbutton"
                                      mf.txtFRC.Text = "12345678"
                                      mf.cmbCustomer.Text = "H-mfg Co"
                                      If emptied Then mf.txtSuccessRepeat.Text = ""
                                      mf.cmdSaveOrEditPreset.PerformClick()
                                  Next
                                  listed = Enumerable.Range(0, mf.cmbPresets.ListCount).Select(Function(i) mf.cmbPresets.List(CShort(i))).ToArray()
                              End Sub, AdminLogsIn())

        Assert.Equal({"None Selected", "H-mfg-A"}, listed)
        Assert.Equal({"H-mfg-A|False"}, Rows("ConfigDSN", "SELECT PresetName, Archived FROM Presets WHERE PresetName LIKE 'H-mfg%' ORDER BY ID"))
    End Sub

    ''' <summary>View Database lists the lock records with their dates, and filters and sorts them.</summary>
    <Fact>
    Public Sub ViewDatabaseListsTheRecordsWithTheirDatesAndFiltersThem()
        Dim made = MakeDatabases()
        AddLock("ManufDSN", "H-mfg-0001", "03/15/2024", "04/01/2024")
        AddLock("ManufDSN", "H-mfg-0002", "12/05/2023", "11/30/2024")
        AddLock("ManufDSN", "H-mfg-0003", "07/04/2024", "01/31/2025")
        Dim grid = Function(mf As frmManufacturer) Enumerable.Range(1, mf.grdManuf.Rows - 1).Select(Function(r) String.Join("|", mf.grdManuf.TextMatrix(r, 0), mf.grdManuf.TextMatrix(r, 7), mf.grdManuf.TextMatrix(r, 8))).ToArray()
        Dim listed As String() = Nothing, filtered As String() = Nothing, sorted As String() = Nothing
        Dim closed = InScreen(Sub(mf)
                                  mf.SSTab1.Tab = 2
                                  listed = grid(mf)
                                  mf.Combo1.Text = "Filter By"
                                  mf.Combo2.Text = "SerialNumber"
                                  mf.Combo4.Text = "H-mfg-0002"
                                  mf.cmdGo.PerformClick()
                                  filtered = grid(mf)
                                  mf.Combo1.Text = "Sort By"
                                  mf.Combo2.Text = "Ship Date"
                                  mf.Combo3.Text = "DESC"
                                  mf.cmdGo.PerformClick()
                                  sorted = grid(mf)
                              End Sub)

        Assert.Empty(Errors(closed))
        ' Ship Date and Manuf Date: the text dates of the records as CDATE reads them.
        Assert.Equal({"H-mfg-0001|2024-04-01|2024-03-15", "H-mfg-0002|2024-11-30|2023-12-05", "H-mfg-0003|2025-01-31|2024-07-04"}, listed)
        Assert.Equal({"H-mfg-0002|2024-11-30|2023-12-05"}, filtered)
        Assert.Equal({"H-mfg-0003", "H-mfg-0002", "H-mfg-0001"}, sorted.Select(Function(r) r.Split("|"c)(0)))
    End Sub

    ''' <summary>An administrator deletes a lock record in View Database and saves the grid to a text file.</summary>
    <Fact>
    Public Sub AdminDeletesARecordAndSavesTheGridToAFile()
        MakeDatabases()
        For Each sn In {"H-mfg-0001", "H-mfg-0002", "H-mfg-0003"}
            AddLock("ManufDSN", sn, "03/15/2024", "04/01/2024")
        Next
        Dim saved = Path.Combine(dir, "H-mfg view.txt")
        files.Enqueue(saved)
        Dim closed = InScreen(Sub(mf)
                                  mf.cmdAdminLogin.PerformClick()
                                  mf.SSTab1.Tab = 2
                                  mf.grdManuf.Row = 2
                                  mf.cmdDelete.PerformClick()
                                  mf.cmdSaveGridToFile.PerformClick()
                              End Sub, AdminLogsIn())

        Assert.Contains(closed, Function(s) s.Contains("Save Successful!"))
        Assert.Equal({"H-mfg-0001", "H-mfg-0003"}, Rows("ManufDSN", "SELECT SerialNumber FROM Locks ORDER BY SerialNumber"))
        Dim lines = File.ReadAllLines(saved)
        Assert.StartsWith("View Data   -   File Saved: ", lines(0))
        Assert.StartsWith("|SerialNumber    |PassCode        |MAC Addr", lines(1))
        Assert.Equal(5, lines.Length)
        Assert.StartsWith("|H-mfg-0003      |4455667788990011|", lines(4))
    End Sub

    ''' <summary>View Lock Configuration shows the configuration that the selected lock was programmed
    ''' with, from the configuration database its record names.</summary>
    <Fact>
    Public Sub ViewLockConfigurationShowsTheLocksConfiguration()
        Dim made = MakeDatabases()
        Dim id = AddPreset("H-mfg-conf", made(1))
        AddLock("ManufDSN", "H-mfg-0001", "03/15/2024", "04/01/2024", id, made(0))
        Dim shown As String = Nothing
        Dim closed = InScreen(Sub(mf)
                                  mf.SSTab1.Tab = 2
                                  mf.grdManuf.Row = 1
                                  mf.cmdViewLockConfig.PerformClick()
                                  shown = String.Join("|", mf.grdManuf.Rows, mf.grdManuf.TextMatrix(1, 0), mf.grdManuf.TextMatrix(1, 1), mf.grdManuf.TextMatrix(1, 2), CDate(mf.grdManuf.TextMatrix(1, 3)).ToString("yyyy-MM-dd HH:mm:ss"), mf.cmdViewLockConfig.Caption)
                              End Sub)

        Assert.Empty(Errors(closed))
        ' Its date modified shown without its time of day (FixDateModified).
        Assert.Equal(String.Join("|", 2, id, "H-mfg-conf", "H-mfg-conf notes", "2024-03-15 00:00:00", "View Locks"), shown)
    End Sub

    ''' <summary>AutoFetch with a classic lock behind LockServ (LockViewSession.WithClassicLocks), the
    ''' lock taken in by LockServ's first sync: the screen reads the lock's serial; its secure data
    ''' (exclusive mode M1, then ZS:), which LockServ does not serve for a classic lock, is not had, and
    ''' the fetch ends as failed once the screen's waits are over.</summary>
    <Fact>
    Public Sub AutoFetchReadsTheLocksSerialAndShowsTheRefusalOfItsSecureData()
        Dim made = MakeDatabases()
        AddPreset("H-mfg-fetch", made(1))
        Dim sn As String = Nothing, shown As String = Nothing, took As TimeSpan, closed As List(Of String) = Nothing
        WithClassicLocks(&H31, 1,
            Sub(locks)
                sn = LockSerial(locks(0))
                Constant.LsNoConnect = False
                Try
                    closed = InScreen(Sub(mf)
                                          mf.cmbPresets.ListIndex = CShort(Enumerable.Range(0, mf.cmbPresets.ListCount).First(Function(i) mf.cmbPresets.List(CShort(i)) = "H-mfg-fetch"))
                                          Dim t0 = Now
                                          mf.cmdAutoFetch.PerformClick()
                                          took = Now - t0
                                          shown = String.Join("|", mf.txtSN.Text, mf.lblStatus.Caption)
                                      End Sub,
                                      before:=Sub()
                                                  Dim until = Now.AddSeconds(240)
                                                  While Now < until AndAlso CInt(Sql("SELECT COUNT(*) FROM EntryLogHistory WHERE LockSN = @p0", sn)) = 0
                                                      Application.DoEvents()
                                                      Threading.Thread.Sleep(200)
                                                  End While
                                              End Sub)
                Finally
                    Constant.LsNoConnect = True
                    ModTCP.LocksSn = Nothing
                    Sql("DELETE FROM DbKeys WHERE DbKeyName = 'FreshUsbConn'")
                End Try
            End Sub)

        Assert.Equal(sn & "|AutoFetch Failed", shown)
        Assert.Contains(closed, Function(s) s.Contains("Unable to fetch secure data"))
        Assert.True(took < TimeSpan.FromMinutes(3), took.ToString())
    End Sub

    ''' <summary>The PDF files in the folder where the cups-pdf printer (set up by .ci/run) writes them,
    ''' as its configuration names it ("Out"; ${HOME} is the job's user's home, this test's).</summary>
    Private Shared Function PrintedPdfs() As String()
        Dim out = File.ReadAllLines("/etc/cups/cups-pdf.conf").Select(Function(l) l.Trim()).Last(Function(l) l.StartsWith("Out ")).Substring(4).Trim()
        out = out.Replace("${HOME}", Environment.GetEnvironmentVariable("HOME")).Replace("${USER}", Environment.UserName)
        Return If(Directory.Exists(out), Directory.GetFiles(out, "*.pdf"), New String() {})
    End Function

    ''' <summary>The one PDF printed since before, once cups-pdf has written it whole: for each of its
    ''' pages, as pdftoppm (poppler-utils) renders it, whether it carries ink.</summary>
    Private Shared Function Printed(before As String()) As Boolean()
        Dim pdf As String = Nothing, until = Now.AddSeconds(90)
        While pdf Is Nothing AndAlso Now < until
            Threading.Thread.Sleep(500)
            pdf = PrintedPdfs().Except(before).SingleOrDefault(Function(f) File.ReadAllText(f).TrimEnd().EndsWith("%%EOF"))
        End While
        Assert.NotNull(pdf)
        Dim pages = Path.Combine(Path.GetTempPath(), "H-mfg pages " & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(pages)
        Try
            Tool("pdftoppm", "-r", "30", "-gray", "-png", pdf, Path.Combine(pages, "p"))
            Return Directory.GetFiles(pages).OrderBy(Function(f) f).Select(
                Function(f)
                    Using page As New Drawing.Bitmap(f)
                        Return Enumerable.Range(0, page.Width * page.Height).Any(Function(k) page.GetPixel(k Mod page.Width, k \ page.Width).R < 128)
                    End Using
                End Function).ToArray()
        Finally
            Directory.Delete(pages, True)
        End Try
    End Function

    Private Shared Function Tool(name As String, ParamArray args() As String) As String
        Using p = Process.Start(New ProcessStartInfo(name, String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ''' <summary>View Database's Print: the records go to the printer chosen in the printer window.</summary>
    <Fact>
    Public Sub ViewDatabasePrintsTheRecords()
        MakeDatabases()
        For Each sn In {"H-mfg-0001", "H-mfg-0002", "H-mfg-0003"}
            AddLock("ManufDSN", sn, "03/15/2024", "04/01/2024")
        Next
        Dim before = PrintedPdfs(), chosen As String = Nothing
        Dim closed = InScreen(Sub(mf)
                                  mf.SSTab1.Tab = 2
                                  mf.cmdPrint.PerformClick()
                              End Sub,
                              Windows(Of frmPrinters)(Sub(p)
                                                          chosen = p.cmbPrinters.Text
                                                          p.cmdOK.PerformClick()
                                                      End Sub))

        Assert.Empty(Errors(closed))
        Assert.Contains(closed, Function(s) s.Contains("Print Successful!"))
        Assert.Equal("PDF", chosen)
        Assert.Equal({True}, Printed(before))
    End Sub

    ''' <summary>The operator clicks the header of the screen's tab index.</summary>
    Private Shared Sub ClickTab(mf As frmManufacturer, index As Integer)
        Dim r = mf.SSTab1.GetTabRect(index)
        NarcIdTests.ClickAt(mf.SSTab1, New Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
    End Sub

    ''' <summary>View Database's Print Label: the selected record's labels, for the lock of the
    ''' configuration it was programmed with (read from the configuration database its record names),
    ''' each label a page, with no message box.</summary>
    <Fact>
    Public Sub ViewDatabasePrintsALocksLabels()
        Dim made = MakeDatabases()
        Dim id = AddPreset("H-mfg-label", made(1))
        AddLock("ManufDSN", "1031123456782000", "03/15/2024", "04/01/2024", id, made(0))
        Dim before = PrintedPdfs()
        InScreen(Sub(mf)
                     ClickTab(mf, 2)
                     Dim grid = mf.grdManuf.Controls.OfType(Of DataGridView)().Single()
                     Dim cell = grid.GetCellDisplayRectangle(0, 0, False)
                     NarcIdTests.ClickAt(grid, New Drawing.Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2))
                     busy = True
                     NarcIdTests.Click(mf.cmdViewPrintLabel)
                     busy = False
                 End Sub, AddressOf Bringing)

        Assert.Empty(brought)
        ' Its three labels (the lock's, the logo's, the serial's with its data code), no blank page after them.
        Assert.Equal({True, True, True}, Printed(before))
    End Sub

    ''' <summary>Merge: the records of a source manufacturing database are added to the destination.</summary>
    <Fact>
    Public Sub TwoManufacturingDatabasesAreMerged()
        Dim made = MakeDatabases()
        AddLock("ManufDSN", "H-mfg-0001", "03/15/2024", "04/01/2024")
        Dim source = Path.Combine(dir, "H-mfg source.mdb")
        File.Copy(Path.Combine(bin, "batch.tpl"), source)
        Privilege("CREATEDSN", "Merge1DSN", source)
        AddLock("Merge1DSN", "H-mfg-0002", "12/05/2023", "11/30/2024")
        AddLock("Merge1DSN", "H-mfg-0003", "07/04/2024", "01/31/2025")
        files.Enqueue(source)
        files.Enqueue(made(1))
        Dim closed = InScreen(Sub(mf)
                                  EditOnTheDatabaseTab(mf)
                                  mf.cmdMerge.PerformClick()
                              End Sub, AdminLogsIn())

        Assert.Contains(closed, Function(s) s.Contains("Databases merged successfully!"))
        Assert.Equal({"H-mfg-0001|03/15/2024|04/01/2024", "H-mfg-0002|12/05/2023|11/30/2024", "H-mfg-0003|07/04/2024|01/31/2025"},
                     Rows("ManufDSN", "SELECT SerialNumber, ManufactureDate, CompanyShipDate FROM Locks ORDER BY SerialNumber"))
    End Sub

    ''' <summary>Merge closes only the databases it opened: from a file that is not a database only
    ''' that error shows, from a source with no records only the success.</summary>
    <Fact>
    Public Sub AMergeFromABadOrEmptySourceShowsOnlyItsOwnMessage()
        MakeDatabases()
        Dim notDb = Path.Combine(dir, "H-mfg text.mdb"), empty = Path.Combine(dir, "H-mfg empty.mdb")
        File.WriteAllText(notDb, "H-mfg: a text file, not a database")
        File.Copy(Path.Combine(bin, "batch.tpl"), empty)
        files.Enqueue(notDb)
        files.Enqueue(empty)
        Dim login = AdminLogsIn()
        Answering("save your configuration before exiting", "No")
        InScreen(Sub(mf)
                     NarcIdTests.Click(mf.cmdAdminLogin)
                     NarcIdTests.Click(mf.cmdSaveOrEditPreset)
                     ClickTab(mf, 0)
                     busy = True
                     NarcIdTests.Click(mf.cmdMerge)
                     NarcIdTests.Click(mf.cmdMerge)
                     busy = False
                 End Sub, Function(f) login(f) OrElse Bringing(f))

        Assert.Equal(2, brought.Count)
        Assert.Contains("file is not a database", brought(0))
        Assert.Contains("Databases merged successfully!", brought(1))
    End Sub
End Class
