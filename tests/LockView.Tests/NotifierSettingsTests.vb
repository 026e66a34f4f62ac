''' <summary>
''' LockView's Notifier settings, Temperature options and About, from frmMain's menus (see
''' LockViewSession). Rows written here carry the tag H-notify.
''' </summary>
Public Class NotifierSettingsTests
    Private Const Responder As String = "H-notify responder"
    Private ReadOnly _activated As New HashSet(Of Form)

    Shared Sub New()
        LockViewSession.Prepare()
    End Sub

    ''' <summary>Xvfb has no window manager, so no window is ever activated: the first time a test
    ''' meets a modal window it activates it as the window manager would (its Activate handler runs).</summary>
    Private Function Activated(f As Form) As Boolean
        If Not _activated.Add(f) Then Return False
        Activate(f)
        Return True
    End Function

    ''' <summary>A message box is open (the next click waits until the timer has answered it).</summary>
    Private Shared Function MessageOpen() As Boolean
        Return Application.OpenForms.Cast(Of Form)().Any(Function(x) x.GetType().Name = "MessageBoxForm")
    End Function

    ''' <summary>Clicks a button on the message loop, after the timer tick that found its window.</summary>
    Private Shared Sub ClickLater(f As Form, b As Button)
        f.BeginInvoke(New Action(AddressOf b.PerformClick))
    End Sub

    ''' <summary>In the Notifier settings, Add opens the responder window, fill types into it and OK is
    ''' clicked; then the responder window and the settings are closed. Returns the windows' texts
    ''' before the exit question and the responders' list as it stood.</summary>
    Private Function AddResponder(fill As Action(Of frmMsgRecipConfig), ByRef listed As String) As List(Of String)
        Dim stage = 0, list As String = Nothing
        Dim closed = LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuAlert.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                Dim cfg = TryCast(f, frmMsgServiceConfig)
                If cfg IsNot Nothing Then
                    If Activated(cfg) Then Return True
                    If stage = 0 Then stage = 1 : ClickLater(cfg, cfg.cmdAddResponder)
                    If stage = 3 Then stage = 4 : list = String.Join(vbLf, cfg.lstRecipients.Items.Cast(Of Object)()) : ClickLater(cfg, cfg.cmdExit)
                    Return True
                End If
                Dim rc = TryCast(f, frmMsgRecipConfig)
                If rc IsNot Nothing Then
                    If Activated(rc) Then Return True
                    If stage = 1 Then stage = 2 : fill(rc) : ClickLater(rc, rc.cmdOK) : Return True
                    If stage = 2 AndAlso Not MessageOpen() Then stage = 3 : ClickLater(rc, rc.cmdClose)
                    Return True
                End If
                Return False
            End Function)
        Assert.Equal(4, stage)
        listed = list
        Return BeforeExit(closed).ToList()
    End Function

    <Fact>
    Public Sub ResponderAddedInTheNotifierSettingsIsSaved()
        Sql("DELETE FROM RecipDevice WHERE RecipID IN (SELECT RecipID FROM Recipients WHERE RecipName = @n); DELETE FROM Recipients WHERE RecipName = @n", Responder)
        Dim listed As String = Nothing
        Dim closed = AddResponder(Sub(rc)
                                      rc.txtRecipName.Text = Responder
                                      rc.chkEmail.Checked = True
                                      rc.txtEmail.Text = "h-notify@example.com"
                                      rc.chkSMS.Checked = True
                                      rc.txtSMSnum.Text = "5551234567"
                                  End Sub, listed)

        Assert.Contains(listed.Split(CChar(vbLf)), Function(s) s.StartsWith(Responder) AndAlso s.Contains("Email,SMS"))
        Assert.Equal("Email=h-notify@example.com=1;SMS=15551234567=1", Sql("SELECT DeviceType, DeviceNumber, DeviceActive FROM RecipDevice D JOIN Recipients R ON R.RecipID = D.RecipID WHERE R.RecipName = @n AND R.Deleted = 0 ORDER BY DeviceType", Responder))
        ' Nothing in the settings window itself was edited, so Exit closes it without the lose-changes question.
        Assert.DoesNotContain(closed, Function(s) s.Contains("lose changes") OrElse s.Contains("Error"))
    End Sub

    <Fact>
    Public Sub ResponderNameOfThreeCharactersIsRefused()
        Dim listed As String = Nothing
        Dim closed = AddResponder(Sub(rc) rc.txtRecipName.Text = " H-n ", listed)

        ' The name is trimmed first; a new responder needs four characters, so nothing is saved.
        Assert.Contains(closed, Function(s) s.Contains("Responder names must be at least four characters in length."))
        Assert.Equal("0", Sql("SELECT COUNT(*) FROM Recipients WHERE RecipName = @n", "H-n"))
        Assert.DoesNotContain(listed.Split(CChar(vbLf)), Function(s) s.StartsWith("H-n "))
    End Sub

    ''' <summary>Opens the Notifier settings, selects the responder id, clicks Edit, runs work in its window
    ''' and clicks Close (a save question answered No); then Exit. Returns whether the question came.</summary>
    Private Function EditResponder(id As Integer, work As Action(Of frmMsgRecipConfig)) As Boolean
        Dim stage = 0, asked = False
        LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuAlert.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                Dim cfg = TryCast(f, frmMsgServiceConfig)
                If cfg IsNot Nothing Then
                    If Activated(cfg) Then Return True
                    If stage = 0 Then
                        stage = 1
                        cfg.lstRecipients.ListIndex = Enumerable.Range(0, cfg.lstRecipients.ListCount).First(Function(i) cfg.lstRecipients.ItemData(i) = id)
                        ClickLater(cfg, cfg.cmdEditResponder)
                    End If
                    If stage = 2 AndAlso Not Application.OpenForms.OfType(Of frmMsgRecipConfig)().Any() Then stage = 3 : ClickLater(cfg, cfg.cmdExit)
                    Return True
                End If
                Dim rc = TryCast(f, frmMsgRecipConfig)
                If rc IsNot Nothing Then
                    If Activated(rc) Then Return True
                    If stage = 1 Then stage = 2 : work(rc) : ClickLater(rc, rc.cmdClose)
                    Return True
                End If
                If stage = 2 AndAlso f.Text = "Save Before Exit?" Then
                    If Not asked Then asked = True : ClickLater(f, f.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "No"))
                    Return True
                End If
                Return False
            End Function)
        Assert.Equal(3, stage)
        Return asked
    End Function

    ''' <summary>The operator opens a responder with Edit, changes its name and clicks Close: LockView
    ''' asks whether to save the change (No keeps the stored name).</summary>
    <Fact>
    Public Sub ResponderRenamedAndClosedIsAskedToSave()
        Sql("DELETE FROM Recipients WHERE RecipName LIKE @n", "H-notify edit%")
        Dim id = CInt(Sql("INSERT INTO Recipients (RecipName, Availability, Notes, NotifyLevel, NotifyOf) VALUES (@n, '', '', 1, ''); SELECT @@IDENTITY", "H-notify edit"))
        Try
            Assert.True(EditResponder(id, Sub(rc) rc.txtRecipName.Text = "H-notify edited"))
            Assert.Equal("H-notify edit", Sql("SELECT RecipName FROM Recipients WHERE RecipID = @n", CStr(id)))
        Finally
            Sql("DELETE FROM Recipients WHERE RecipName LIKE @n", "H-notify edit%")
        End Try
    End Sub

    ''' <summary>A responder available on Sundays from 10:00 PM for 120 minutes, opened with Edit: the day
    ''' ends at 12:00 AM (midnight).</summary>
    <Fact>
    Public Sub ResponderAvailableUntilMidnightShowsTwelveAm()
        Sql("DELETE FROM Recipients WHERE RecipName LIKE @n", "H-notify edit%")
        Dim id = CInt(Sql("INSERT INTO Recipients (RecipName, Availability, Notes, NotifyLevel, NotifyOf) VALUES (@n, 'D022000120D100001440D200001440D300001440D400001440D500001440D600001440', '', 1, ''); SELECT @@IDENTITY", "H-notify edit"))
        Dim shown As String = Nothing
        Try
            EditResponder(id, Sub(rc) shown = rc.txtFromTime(0).Text & "-" & rc.txtToTime(0).Text)
        Finally
            Sql("DELETE FROM Recipients WHERE RecipName LIKE @n", "H-notify edit%")
        End Try
        Assert.Equal("10:00 PM-12:00 AM", shown)
    End Sub

    <Fact>
    Public Sub SmtpServerIsSavedWithoutAnSmsProvider()
        ' The providers as an installed database holds them: the rows of the program's schema script.
        Sql("DELETE FROM ServiceProviders", "")
        For Each row In File.ReadLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "022_ZenteBexlvupdate", "src", "Schema", "LockView.sql")).Where(Function(l) l.StartsWith("INSERT INTO ServiceProviders"))
            Sql(row, "")
        Next
        Dim stage = 0
        Dim closed = LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuAlert.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                Dim cfg = TryCast(f, frmMsgServiceConfig)
                If cfg Is Nothing Then Return False
                If Activated(cfg) Then Return True
                ' Technical Setup, Edit, the SMTP server's settings with no SMS login, Save, Exit.
                If stage = 0 Then
                    stage = 1 : cfg.SSTab1.Tab = 2 : ClickLater(cfg, cfg.cmdEditTech)
                ElseIf stage = 1 Then
                    stage = 2
                    cfg.optEmailSvc(1).Value = True
                    cfg.txtSmtpHost.Text = "127.0.0.1"
                    cfg.txtSmtpPort.Text = "2525"
                    cfg.txtFromAddress.Text = "notifier@example.com"
                    cfg.txtFromName.Text = "H-notify"
                    ClickLater(cfg, cfg.cmdSave)
                ElseIf stage = 2 AndAlso Not MessageOpen() Then
                    stage = 3 : ClickLater(cfg, cfg.cmdExit)
                End If
                Return True
            End Function)

        Assert.Equal(3, stage)
        Assert.DoesNotContain(BeforeExit(closed), Function(s) s.Contains("Value cannot be null") OrElse s.Contains("Error"))
        Assert.Equal("SMTP Server=SMTP;TeleMessage OFF=SMS", Sql("SELECT ProviderName, ProviderType FROM ServiceProviders ORDER BY ProviderName", ""))
        Assert.Contains("127.0.0.1", Sql("SELECT MiscObj FROM ServiceProviders WHERE ProviderName = 'SMTP Server'", ""))
    End Sub

    <Fact>
    Public Sub ActiveAlertIsSquelchedFromTheNotifierSettings()
        Sql("DELETE FROM Notifications WHERE Subject LIKE @n", "%H-notify alert")
        Dim id = CInt(Sql("INSERT INTO Notifications (StatusID, FirstSent, Subject, Body, RepeatTime, Status) VALUES (0, GETDATE(), 'H-notify alert', @n, GETDATE(), 'REPEATL1T1M5'); SELECT @@IDENTITY", "H-notify: door ajar"))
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
                    ' Active alerts opens the list of repeating alerts; once it is closed, Exit is clicked.
                    If Activated(cfg) Then Return True
                    If stage = 0 Then stage = 1 : ClickLater(cfg, cfg.cmdSquelch)
                    If stage = 3 Then stage = 4 : ClickLater(cfg, cfg.cmdExit)
                    Return True
                End If
                Dim aa = TryCast(f, frmActiveAlerts)
                If aa IsNot Nothing Then
                    If Activated(aa) Then Return True
                    If stage = 1 Then
                        stage = 2
                        aa.lstAlerts.ListIndex = Enumerable.Range(0, aa.lstAlerts.ListCount).First(Function(i) aa.lstAlerts.ItemData(i) = id)
                        ClickLater(aa, aa.cmdSquelch)
                    ElseIf stage = 2 Then
                        stage = 3
                        ClickLater(aa, aa.cmdClose)
                    End If
                    Return True
                End If
                Return False
            End Function)

        Assert.Equal(4, stage)
        Assert.Equal("SQUELCH=SQUELCHED: H-notify alert=Alert SQUELCHED by " & OperatorUser & ":" & vbCrLf & "H-notify: door ajar", Sql("SELECT Status, Subject, Body FROM Notifications WHERE NotifyID = @n", CStr(id)))
        Assert.DoesNotContain(BeforeExit(closed), Function(s) s.Contains("Error"))
    End Sub

    <Fact>
    Public Sub TemperatureOptionsWithoutUsbLockPreselectNoLock()
        Dim shown As Object() = Nothing, mainEnabled As Boolean
        Dim closed = LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuTemp.PerformClick()
                mainEnabled = m.Enabled
                m.Close()
            End Sub,
            Function(f)
                Dim t = TryCast(f, elock3Options)
                If t Is Nothing Then Return False
                If Activated(t) Then Return True
                If shown Is Nothing Then shown = {CStr(t.Tag), t.lstLocks.ListIndex, t.txtMin.Text & "-" & t.txtMax.Text} : ClickLater(t, t.cmdClose)
                Return True
            End Function)

        ' No USB lock answers, so no lock is preselected; the window shows the preset limits and,
        ' nothing changed, closes without the lose-changes question; the main form is enabled again.
        Assert.Equal(New Object() {"", -1, "35-46"}, shown)
        Assert.True(mainEnabled)
        Assert.DoesNotContain(BeforeExit(closed), Function(s) s.Contains("lose changes") OrElse s.Contains("Error"))
    End Sub

    <Fact>
    Public Sub TemperatureLowLimitNotBelowHighIsRefused()
        Dim stage = 0
        Dim closed = LockViewSession.WithModalsClosed(
            Sub()
                Dim m = LogIn()
                m.mnuTemp.PerformClick()
                m.Close()
            End Sub,
            Function(f)
                Dim t = TryCast(f, elock3Options)
                If t Is Nothing Then Return False
                If Activated(t) Then Return True
                If stage = 0 Then stage = 1 : t.txtMin.Text = "50" : t.txtMax.Text = "40" : ClickLater(t, t.cmdOK) : Return True
                ' Closed once the refusal has been answered.
                If stage = 1 AndAlso Not MessageOpen() Then stage = 2 : ClickLater(t, t.cmdClose)
                Return True
            End Function)

        Assert.Equal(2, stage)
        Assert.Contains(BeforeExit(closed), Function(s) s.Contains("Low limit must be less than high limit."))
        Assert.DoesNotContain(BeforeExit(closed), Function(s) s.Contains("Temperature Parameters Saved"))
    End Sub

    <Fact>
    Public Sub AboutUnlicensedUnloadsTheMainForm()
        Dim m As frmMain = Nothing
        Dim closed = LockViewSession.WithModalsClosed(
            Sub()
                m = LogIn()
                m.mnuAbout.PerformClick()
                If Not m.IsDisposed Then m.Close()
            End Sub)

        Dim forced = bForceExit
        bForceExit = False
        ' frmAbout showed (its caption is the version line); the licence stand-in refuses, so
        ' frmMain was unloaded as a forced exit: no exit question.
        Assert.False(bCkAuthorized)
        Assert.True(forced)
        Assert.True(m.IsDisposed)
        Assert.Contains(closed, Function(s) s.StartsWith("LockView ") AndAlso s.Contains("build: "))
        Assert.DoesNotContain(closed, Function(s) s.Contains("Are you sure you want to exit LockView?"))
    End Sub

    ''' <summary>The windows' texts before the exit question (what closing frmMain brings is another job's).</summary>
    Private Shared Function BeforeExit(closed As List(Of String)) As IEnumerable(Of String)
        Return closed.TakeWhile(Function(s) Not s.Contains("Are you sure you want to exit LockView?"))
    End Function

    ''' <summary>Runs SQL with @n as the one value; returns the rows as "a=b;c=d".</summary>
    Private Shared Function Sql(text As String, n As String) As String
        Using cn As New SqlClient.SqlConnection(ConnectionString),
              cmd As New SqlClient.SqlCommand(text, cn)
            cn.Open()
            cmd.Parameters.AddWithValue("@n", n)
            Dim rows As New List(Of String)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    rows.Add(String.Join("=", Enumerable.Range(0, r.FieldCount).Select(Function(i) CStr(If(TypeOf r(i) Is Boolean, If(CBool(r(i)), "1", "0"), r(i))))))
                End While
            End Using
            Return String.Join(";", rows)
        End Using
    End Function
End Class
