''' <summary>
''' The windows that File > More Windows codes, and the Notifier settings' and manufacturing
''' screen's buttons, open from frmMain (see LockViewSession), each with its main work. Rows and
''' files written here carry the tag H-mwin.
''' </summary>
Public Class MoreWindowsCodesTests
    Private ReadOnly _seen As New HashSet(Of Form)

    Shared Sub New()
        LockViewSession.Prepare()
    End Sub

    ''' <summary>Clicks the button captioned text (as "&amp;Yes" shows "Yes") on the message loop,
    ''' after the timer tick that found its window (a tick does not run inside another).</summary>
    Private Shared Sub ClickLater(f As Form, text As String)
        Dim b = AllControls(f).OfType(Of ButtonBase)().First(Function(x) x.Text.Replace("&", "") = text)
        Later(f, Sub() CObj(b).PerformClick())
    End Sub

    ''' <summary>Runs work on the message loop once the window takes input: while a modal window is
    ''' over it (a message that a lock's sync puts up) it is disabled and a click on it is lost, so
    ''' that message is closed first, as a user closes it before clicking on.</summary>
    Private Shared Sub Later(f As Form, work As Action)
        f.BeginInvoke(New Action(Sub()
                                     If f.Enabled Then
                                         work()
                                         Return
                                     End If
                                     Dim t As New Timer With {.Interval = 200}
                                     AddHandler t.Tick, Sub()
                                                            t.Dispose()
                                                            If Not f.IsDisposed Then Later(f, work)
                                                        End Sub
                                     t.Start()
                                 End Sub))
    End Sub

    ''' <summary>The text a message box or an input box shows.</summary>
    Private Shared Function IsMessage(f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm" OrElse f.Text.EndsWith(" - Input")
    End Function

    ''' <summary>Types answer into LockView's input box and clicks OK.</summary>
    Private Shared Sub Answer(f As Form, answer As String)
        For Each c In AllControls(f).Where(Function(x) x.GetType().Name = "TextEdit")
            CObj(c).EditValue = answer
        Next
        ClickLater(f, "OK")
    End Sub

    ''' <summary>Clicks the answer on a message box the first time this test meets it (the
    ''' other windows' own answer is WithModalsClosed's closing).</summary>
    Private Function Reply(f As Form, answer As String) As Boolean
        If _seen.Add(f) Then ClickLater(f, answer)
        Return True
    End Function

    ''' <summary>True the first time this test meets the window: Xvfb runs no window manager, so
    ''' the window gets the activation a window manager gives it.</summary>
    Private Function FirstSeen(f As Form) As Boolean
        If Not _seen.Add(f) Then Return False
        Activate(f)
        Return True
    End Function

    ''' <summary>Logs in, runs before, then File > More Windows with each of codes typed into the
    ''' window code prompt in turn; work handles the other modal windows (as WithModalsClosed's
    ''' onModal). Returns the texts of the windows closed unhandled.</summary>
    Private Shared Function RunCodes(codes As String(), work As Func(Of Form, Boolean), Optional before As Action = Nothing) As List(Of String)
        Dim typed = 0
        Return LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                before?.Invoke()
                For Each c In codes
                    m.mnuMore.PerformClick()
                Next
                m.Close()
            End Sub,
            Function(f)
                If f.Text.EndsWith(" - Input") AndAlso Said(f).Contains("Please enter the window code:") Then
                    If f.Tag Is Nothing Then f.Tag = "typed" : Answer(f, codes(typed)) : typed += 1
                    Return True
                End If
                Return work(f)
            End Function)
    End Function

    <Fact>
    Public Sub FirmwareFtpSettingsAreSavedAndReadBack()
        Sql("DELETE FROM DbKeys WHERE DbKeyName = 'FwFtp'")
        Dim stage = 0, shown As String = Nothing
        Dim closed = RunCodes({"SETFWFTP", "SETFWFTP"},
            Function(f)
                Dim ftp = TryCast(f, frmFwFtp)
                If ftp Is Nothing Then Return False
                If Not FirstSeen(ftp) Then Return True
                If stage = 0 Then
                    stage = 1
                    ftp.txtFtpPath.Text = "ftp://h-mwin.example/fw/"
                    ftp.txtUsername.Text = " h-mwin "
                    ftp.txtPassword.Text = "pw-17"
                    ftp.chkAllowFirmware.Value = 1
                    Later(ftp, AddressOf ftp.cmdSave.PerformClick)
                    Later(ftp, AddressOf ftp.Close)
                Else
                    shown = String.Join(",", ftp.txtFtpPath.Text, ftp.txtUsername.Text, ftp.txtPassword.Text, CInt(ftp.chkAllowFirmware.Value))
                    Later(ftp, AddressOf ftp.Close)
                End If
                Return True
            End Function)

        ' Saved: nothing was left unsaved, so Close asked nothing.
        Assert.DoesNotContain(closed, Function(s) s.Contains("lose your changes") OrElse s.Contains("Error"))
        Assert.Equal("ftp://h-mwin.example/fw/,h-mwin,pw-17,1", shown)
        Assert.StartsWith("ftp://h-mwin.example/fw/,h-mwin,", CStr(Sql("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'FwFtp'")))
    End Sub

    <Fact>
    Public Sub SpreadsheetImportAddsItsUsersAndRefusesABadRow()
        Sql("DELETE FROM UserGroup WHERE UserID IN (SELECT UserID FROM UserDef WHERE UserName LIKE 'H-mwin-%'); DELETE FROM UserDef WHERE UserName LIKE 'H-mwin-%'")
        ' A message that a lock's sync queued (modUpdate.AddMsgBox) comes up over the import window as it opens.
        Sql("DELETE FROM DbKeys WHERE DbKeyName = 'DbMsgBox'; INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('DbMsgBox', @p0, GETDATE())", "A lock was refused a user.,48,Lock User Add Denied")
        Dim csv = Path.Combine(Path.GetTempPath(), "H-mwin-users.csv")
        ' user, full name, company, credential, its type, prox facility, prox code, prox format, super, passage, 2nd PIN
        File.WriteAllLines(csv, {
            "UserName,FullName,Company,Credential,CredType,ProxFacility,ProxCode,ProxFormat,Super,Passage,Pin2",
            "H-mwin-u1,Ada One,H-mwin Co,583920,PIN,,,,N,N,",
            "H-mwin-u2,Bo Two,H-mwin Co,774411,PIN,,,,Y,N,",
            "H-mwin-u3,Cy Three,H-mwin Co,12,PIN,,,,N,N,"})
        Dim messages As New List(Of String)
        Dim browsed, denied As Boolean
        Dim closed = RunCodes({"XLTODB"},
            Function(f)
                ' The queued message comes on frmMain's timer, its first pass or one 5.5 s on.
                If f.Text = "Lock User Add Denied" Then denied = True : Return False
                Dim ui = TryCast(f, frmUserImport)
                If ui IsNot Nothing Then
                    If denied AndAlso FirstSeen(ui) Then Later(ui, AddressOf ui.cmdBrowse.PerformClick)
                    If Not browsed AndAlso ui.txtFilePathName.Text <> "" Then browsed = True : Later(ui, AddressOf ui.cmdOK.PerformClick)
                    Return True
                End If
                If AllControls(f).Any(Function(c) c.GetType().Name = "DirComboBox") Then
                    ' Mono's file dialog: the spreadsheet's name typed, Open clicked.
                    If FirstSeen(f) Then
                        AllControls(f).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = csv
                        ClickLater(f, "Open")
                    End If
                    Return True
                End If
                ' Yes: go on with the remaining users.
                If Said(f).Contains("Shall we go on") Then messages.Add(Said(f)) : Return Reply(f, "Yes")
                Return False
            End Function)

        Assert.Contains(messages, Function(s) s.Contains("H-mwin-u3") AndAlso s.Contains("Invalid credential data supplied"))
        Assert.Contains(closed, Function(s) s.Contains("Users completed: 2 - Users skipped: 1"))
        Assert.Contains(closed, Function(s) s.StartsWith("Lock User Add Denied|"))
        Assert.Equal(2, CInt(Sql("SELECT COUNT(*) FROM UserDef WHERE UserName LIKE 'H-mwin-%'")))
        Assert.Equal("z583920EA", Sql("SELECT PIN FROM UserDef WHERE UserName = 'H-mwin-u1' AND FullName = 'Ada One' AND PinType = 'EA' AND Superlevel = 1"))
        ' "Y" in the super column makes a supervisor (level 9).
        Assert.Equal("z774411EA", Sql("SELECT PIN FROM UserDef WHERE UserName = 'H-mwin-u2' AND Superlevel = 9"))
    End Sub

    ''' <summary>Logs in with LockServ on its port, runs codes, and puts back the no-LockServ start of
    ''' the other tests.</summary>
    Private Shared Function RunCodesWithLockServ(codes As String(), work As Func(Of Form, Boolean), Optional before As Action = Nothing) As List(Of String)
        Constant.LsNoConnect = False
        Try
            Return RunCodes(codes, work, before)
        Finally
            ' ... and the locks unplugged: none listed, none waiting for its first update.
            Constant.LsNoConnect = True
            ModTCP.LocksSn = Nothing
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'FreshUsbConn'")
        End Try
    End Function

    ''' <summary>LockView's "#USB" has LockServ start the relays; waits until each lock's first sync is
    ''' in, and LockView shows a lock connected and has given it its update (UpdateFreshlyConnectedLock
    ''' on frmMain's timer), as a user who plugs a lock in sees before going on.</summary>
    Private Shared Sub WaitForLocks(locks As ClassicLock())
        Dim wait = Now.AddSeconds(240)
        While Now < wait AndAlso (locks.Any(Function(lk) CInt(Sql("SELECT COUNT(*) FROM EntryLogHistory WHERE LockSN = @p0", LockSerial(lk))) = 0) OrElse
                GetRtbStatusName(Application.OpenForms.OfType(Of frmMain)().Single().rtbStatus.Text) = "" OrElse
                CInt(Sql("SELECT COUNT(*) FROM DbKeys WHERE DbKeyName = 'FreshUsbConn'")) > 0)
            Application.DoEvents()
            Threading.Thread.Sleep(200)
        End While
    End Sub

    ''' <summary>The calibrator reads the lock's temperature and stores new factors in it through
    ''' LockServ and the lock's relay.</summary>
    <Fact>
    Public Sub TemperatureCalibrationIsSavedToTheLock()
        Dim stage = 0, deadline As Date
        WithClassicLocks(&H27, 1,
            Sub(locks)
                Dim closed = RunCodesWithLockServ({"TEMPCAL"},
                    Function(f)
                        Dim tc = TryCast(f, frmTempCalibrator)
                        If tc IsNot Nothing Then
                            If FirstSeen(tc) Then
                                deadline = Now.AddSeconds(90)
                                ' A one-point calibration at the target shown (0 C).
                                tc.optCalPoints(0).Value = True
                                Later(tc, AddressOf tc.cmdAccept.PerformClick)
                            ElseIf stage = 0 AndAlso tc.fraCalControls.Visible AndAlso tc.rtbCurrTemp.Text <> "" Then
                                stage = 1
                                Later(tc, AddressOf tc.cmdTarget(0).PerformClick)
                            ElseIf stage = 1 AndAlso tc.cmdSave.Visible Then
                                stage = 2
                                Later(tc, AddressOf tc.cmdSave.PerformClick)
                            ElseIf stage >= 0 AndAlso stage < 2 AndAlso Now > deadline Then
                                stage = -1   ' no reading or no save from the lock: given up
                                Later(tc, AddressOf tc.Close)
                            End If
                            Return True
                        End If
                        Dim text = Said(f)
                        If f.Text = "Enter Exact Applied Temperature" Then Return Reply(f, "OK")
                        If text.Contains("not indicating temperature 'Stable'") OrElse text.Contains("It is unusual") OrElse text.Contains("Do you want to exit") Then Return Reply(f, "Yes")
                        If text.Contains("add a note") Then Return Reply(f, "No")
                        Return False
                    End Function,
                    Sub() WaitForLocks(locks))
                Assert.Equal(2, stage)
                Assert.Contains(closed, Function(s) s.Contains("Lock has been successfully calibrated."))
                Assert.DoesNotContain(closed, Function(s) s.Contains("Error"))
                ' The lock now reads the applied temperature, 0.00 C, at the probe's count.
                Assert.Equal(27315, locks(0).K100)
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelledAppliedTemperatureOffersThePointAgain()
        Dim stage = 0, deadline As Date
        Dim prompts As New List(Of Form)
        WithClassicLocks(&H27, 1,
            Sub(locks)
                Dim closed = RunCodesWithLockServ({"TEMPCAL"},
                    Function(f)
                        Dim tc = TryCast(f, frmTempCalibrator)
                        If tc IsNot Nothing Then
                            If FirstSeen(tc) Then
                                deadline = Now.AddSeconds(90)
                                tc.optCalPoints(0).Value = True
                                Later(tc, AddressOf tc.cmdAccept.PerformClick)
                            ElseIf stage = 0 AndAlso tc.fraCalControls.Visible AndAlso tc.rtbCurrTemp.Text <> "" Then
                                stage = 1
                                Later(tc, AddressOf tc.cmdTarget(0).PerformClick)
                            ElseIf stage = 1 AndAlso prompts.Count = 1 AndAlso tc.cmdTarget(0).Enabled Then
                                ' The applied temperature was cancelled: the point is offered again.
                                stage = 2
                                Later(tc, AddressOf tc.cmdTarget(0).PerformClick)
                            ElseIf stage = 2 AndAlso tc.cmdSave.Visible Then
                                stage = 3
                                Later(tc, AddressOf tc.cmdSave.PerformClick)
                            ElseIf stage >= 0 AndAlso stage < 3 AndAlso Now > deadline Then
                                stage = -1
                                Later(tc, AddressOf tc.Close)
                            End If
                            Return True
                        End If
                        Dim text = Said(f)
                        If f.Text = "Enter Exact Applied Temperature" Then
                            If Not prompts.Contains(f) Then prompts.Add(f)
                            Return Reply(f, If(prompts.IndexOf(f) = 0, "Cancel", "OK"))
                        End If
                        If text.Contains("not indicating temperature 'Stable'") OrElse text.Contains("It is unusual") OrElse text.Contains("Do you want to exit") Then Return Reply(f, "Yes")
                        If text.Contains("add a note") Then Return Reply(f, "No")
                        Return False
                    End Function,
                    Sub() WaitForLocks(locks))
                Assert.Equal(3, stage)
                Assert.Contains(closed, Function(s) s.Contains("Lock has been successfully calibrated."))
                Assert.Equal(27315, locks(0).K100)
            End Sub)
    End Sub

    <Fact>
    Public Sub TwoLocksOnUsbAreOfferedInTheLockSelection()
        Dim listed As String() = Nothing, picked As String = Nothing, sns As String() = Nothing
        WithClassicLocks(&H27, 2,
            Sub(locks)
                sns = locks.Select(AddressOf LockSerial).ToArray()
                RunCodesWithLockServ({"TEMPCAL"},
                    Function(f)
                        Dim tc = TryCast(f, frmTempCalibrator)
                        If tc IsNot Nothing Then
                            ' Accept looks for the lock to calibrate; once one is picked and reads, the calibrator is closed.
                            If FirstSeen(tc) Then Later(tc, AddressOf tc.cmdAccept.PerformClick)
                            If picked IsNot Nothing AndAlso (tc.cmdAccept.Visible OrElse tc.fraCalControls.Visible) AndAlso Not Application.OpenForms.Cast(Of Form)().Any(AddressOf IsMessage) Then Later(tc, AddressOf tc.Close)
                            Return True
                        End If
                        Dim sl = TryCast(f, frmSelectLock)
                        If sl IsNot Nothing Then
                            If FirstSeen(sl) Then
                                listed = Enumerable.Range(0, sl.lstLocks.ListCount).Select(Function(i) Trim(Strings.Left(sl.lstLocks.List(i), 18))).ToArray()
                                sl.lstLocks.ListIndex = 1
                                sl.lstLocks.Selected(1) = True
                                Later(sl, Sub()
                                              sl.OkButton.PerformClick()
                                              picked = PickedLsn
                                          End Sub)
                            End If
                            Return True
                        End If
                        ' Yes to choosing from the list, and to leaving the calibrator unsaved.
                        If Said(f).Contains("select from a list") OrElse Said(f).Contains("Do you want to exit") Then Return Reply(f, "Yes")
                        Return False
                    End Function,
                    Sub()
                        WaitForLocks(locks)
                        PickedLsn = ""   ' as in a LockView that has not yet picked a lock
                    End Sub)
            End Sub)
        Assert.Equal(sns.OrderBy(Function(s) s), listed.OrderBy(Function(s) s))
        Assert.Equal(listed(1), picked)
    End Sub

    <Fact>
    Public Sub BatchCoderCodeOpensTheBatchCodeProgrammer()
        Dim states As New List(Of String), closed As List(Of String) = Nothing
        clsSysParamUtil.SetRegistry("PRIRALIX", "True")
        Try
            closed = RunCodes({"JSKERLSMV73HANFV9DFN"},
                Function(f)
                    Dim bcp = TryCast(f, Global.ZenteBex.LockView.View.Forms.BcpForm)
                    If bcp IsNot Nothing Then
                        ' Where no connection string is saved yet, the programmer asks for one as it
                        ' shows: it takes the test's work once that prompt is answered and gone.
                        If Application.OpenForms.Cast(Of Form)().Any(Function(x) x IsNot bcp AndAlso IsMessage(x)) Then Return True
                        If FirstSeen(bcp) Then
                            Later(bcp, Sub()
                                           Dim fld = Function(n As String) CObj(bcp.GetType().GetField(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(bcp))
                                           Dim program = fld("_ac1")
                                           fld("_ctrlLt").SelectedIndex = 0
                                           fld("_ctrlUc").Text = "1234567890123456"
                                           fld("_ctrlSc").Text = "12345678"
                                           fld("_ctrlSn").Text = "12345678"
                                           states.Add("7-prefix:" & program.Enabled)
                                           fld("_ctrlSn").Text = "91234567"
                                           states.Add("9-prefix:" & program.Enabled)
                                           bcp.Close()
                                       End Sub)
                        End If
                        Return True
                    End If
                    If TypeOf f Is frmBatchCodeProgrammer_Gen3 Then states.Add("Gen3") : Later(f, AddressOf f.Close) : Return True
                    If Said(f).Contains("connection string") Then
                        If _seen.Add(f) Then Answer(f, "Server=127.0.0.1,14330;Database=LockViewBcp;User ID=lockview;Password=lockview")
                        Return True
                    End If
                    If Said(f).Contains("disconnect all locks") Then Return Reply(f, "Yes")
                    Return False
                End Function)
        Finally
            clsSysParamUtil.SetRegistry("PRIRALIX", "False")
        End Try
        Assert.Equal({"7-prefix:False", "9-prefix:True"}, states)
    End Sub

    <Fact>
    Public Sub ManufacturingScreenOpensWithoutAnError()
        Dim opened = False
        ' This machine has no manufacturing database (an Access file): the screen's own messages
        ' about it are closed as an operator closes them.
        Dim closed = RunCodes({"ZKJHNR83JSALF81LF89M"},
            Function(f)
                Dim mf = TryCast(f, frmManufacturer)
                ' Closing asks for the cables to be unplugged first; only OK lets the screen close.
                If mf Is Nothing Then Return (Said(f).Contains("save your configuration") AndAlso Reply(f, "No")) OrElse (Said(f).Contains("disconnected your cables") AndAlso Reply(f, "OK"))
                ' Opened: the window shows with no other window over it; then its Close button.
                If mf.Visible AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(x) x IsNot mf AndAlso (x.Modal OrElse IsMessage(x))) Then
                    If FirstSeen(mf) Then opened = True
                    Later(mf, AddressOf mf.cmdClose.PerformClick)
                End If
                Return True
            End Function)
        Assert.True(opened)
        Assert.DoesNotContain(closed, Function(s) s.Contains("readonly"))
    End Sub

    <Fact>
    Public Sub ServiceAccountsOpenOnAServerInstallWithTheSavedAccount()
        Sql("DELETE FROM DbKeys WHERE DbKeyName IN ('LSAcct', 'NAcct'); INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('NAcct', @p0, GETDATE())", "h-mwin-svc,H-MWIN," & encodeString("svc-pw-17"))
        Dim shown As String = Nothing
        Try
            RunCodes({"ALTEREGO"},
                Function(f)
                    Dim ae = TryCast(f, frmAlterEgo)
                    If ae Is Nothing Then Return False
                    If FirstSeen(ae) Then
                        shown = String.Join(",", ae.chkDefault(0).Checked, ae.chkDefault(1).Checked, ae.txtUserName(1).Text, ae.txtDomain(1).Text, ae.txtPassword(1).Text)
                        Later(ae, AddressOf ae.cmdCancel.PerformClick)
                    End If
                    Return True
                End Function,
                Sub() IsInstalledAsServer = True)
        Finally
            Sql("DELETE FROM DbKeys WHERE DbKeyName = 'NAcct'")
        End Try
        ' The LockServ account is the default; the Notifier's is the one saved.
        Assert.Equal("True,False,h-mwin-svc,H-MWIN,svc-pw-17", shown)
    End Sub

    <Fact>
    Public Sub NotifierSettingsReportDestinationsAddAFolderAndAnEmail()
        Sql("DELETE FROM Destination WHERE DestName LIKE 'H-mwin%'")
        Dim folder = Path.Combine(Path.GetTempPath(), "H-mwin-reports")
        Directory.CreateDirectory(folder)
        Dim listed As String = Nothing
        Dim stage = 0
        Dim closed = LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuAlert.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                Dim cfg = TryCast(f, frmMsgServiceConfig)
                If cfg IsNot Nothing Then
                    If FirstSeen(cfg) Then
                        stage = 3
                        Later(cfg, Sub()
                                       cfg.SSTab1.Tab = 3
                                       cfg.cmdDest.PerformClick()
                                   End Sub)
                    ElseIf stage = 4 AndAlso Application.OpenForms.Count = 3 Then
                        stage = 5
                        Later(cfg, AddressOf cfg.cmdExit.PerformClick)
                    End If
                    Return True
                End If
                Dim rd = TryCast(f, frmReportDestinations)
                If rd IsNot Nothing Then
                    If FirstSeen(rd) Then
                        Later(rd, Sub()
                                      rd.cmdAddDest.PerformClick()
                                      rd.txtDestName.Text = "H-mwin folder"
                                      rd.optFolder.Value = True
                                      rd.txtDest.Text = folder
                                      rd.cmdSave.PerformClick()
                                      rd.cmdAddDest.PerformClick()
                                      rd.txtDestName.Text = "H-mwin mail"
                                      rd.optEmail.Value = True
                                      rd.txtDest.Text = "h-mwin@example.com"
                                      rd.cmdSave.PerformClick()
                                      listed = String.Join(",", Enumerable.Range(0, rd.cmbDestName.ListCount).Select(Function(i) rd.cmbDestName.List(i)).Where(Function(s) s.StartsWith("H-mwin")))
                                      stage = 4
                                      rd.cmdExit.PerformClick()
                                  End Sub)
                    End If
                    Return True
                End If
                If Said(f).Contains("lose your changes") Then Return Reply(f, "Yes")
                Return False
            End Function)
        Assert.Equal(5, stage)
        Assert.Equal("H-mwin folder,H-mwin mail", listed)
        Assert.Equal("F|" & folder, Sql("SELECT CONCAT(DestType, '|', DestAddress) FROM Destination WHERE DestName = 'H-mwin folder'"))
        Assert.Equal("E|h-mwin@example.com", Sql("SELECT CONCAT(DestType, '|', DestAddress) FROM Destination WHERE DestName = 'H-mwin mail'"))
    End Sub

    <Fact>
    Public Sub NotesRequiredAtLoginAreEntered()
        Sql("DELETE FROM EntryLog WHERE SessionID = @p0; DELETE FROM EntryLogHistory WHERE SessionID = @p0", "H-mwin-S1")
        Sql("INSERT INTO EntryLogHistory (SessionID, LastNumber, DateTimeRead, Archived, LockSN, LockName) VALUES (@p0, 1, GETDATE(), 0, 'H-mwin-SN', 'H-mwin-lock')", "H-mwin-S1")
        Sql("INSERT INTO EntryLog (SessionID, Username, TypeofAccess, Status, ExtraData, DateOfEntry, TimeOfEntry, LockSN) VALUES (@p0, 'H-mwin-u1', 'PIN', 'Opened', 'XYESX', GETDATE(), GETDATE(), 'H-mwin-SN')", "H-mwin-S1")
        Dim shown As String = Nothing, note As Object
        Try
            LockViewSession.WithModalsClosed(
                Sub()
                    Dim m = LogIn()
                    m.Close()
                End Sub,
                Function(f)
                    Dim nr = TryCast(f, frmNotesReqd)
                    If nr IsNot Nothing Then
                        If FirstSeen(nr) Then
                            shown = nr.txtLockName(0).Text & "," & nr.txtStatus(0).Text
                            nr.txtNotes(0).Text = "H-mwin note"
                            Later(nr, AddressOf nr.cmdSave.PerformClick)
                        End If
                        Return True
                    End If
                    If Said(f).Contains("enter notes now") Then Return Reply(f, "Yes")
                    Return False
                End Function)
        Finally
            note = Sql("SELECT ExtraData FROM EntryLog WHERE SessionID = @p0", "H-mwin-S1")
            Sql("DELETE FROM EntryLog WHERE SessionID = @p0; DELETE FROM EntryLogHistory WHERE SessionID = @p0", "H-mwin-S1")
        End Try
        Assert.Equal("H-mwin-lock,Opened", shown)
        Assert.Equal("H-mwin note", note)
    End Sub

    ''' <summary>The NorviRel post-join delay code: its prompt cancelled keeps the saved delay.</summary>
    <Fact>
    Public Sub PostJoinDelayCancelledKeepsTheSavedDelay()
        clsSysParamUtil.SetIni("RPJOINWAITSECS", "7")
        RunCodes({"RPPJD"}, Function(f) Said(f).Contains("Post-Join-Delay") AndAlso Reply(f, "Cancel"))
        Assert.Equal("7", clsSysParamUtil.GetIni("RPJOINWAITSECS", ""))
    End Sub
End Class
