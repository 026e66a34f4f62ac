' Runs the main MDI window of LockView. Load reads registry and INI settings, picks the lock type
' and lays out the shortcut bar, and Shown converts stored dates, opens the TCP socket to the
' local LockServ and starts tmrUpdate. Menu items and shortcut images both call the same Show*
' helpers, which check IsMainOpen and IsUnloading and disable the main form while a child window
' opens. A single static tick counter in tmrUpdate runs several jobs at different multiples: the
' database check and log processing, USB polling, EFI import progress, new lock and user prompts,
' status flashing and database message boxes. Closing goes through QueryUnload, which can cancel,
' and then Unload, which releases the lock server and the latches.
Imports DorteTia.LightODBC
Imports Microsoft.VisualBasic.Strings
Imports JanusLock
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.VB6Winsock
Imports ZenteBex.LockView.Helpers
Imports System.Globalization
Imports System.Threading
Imports DorteTia.VB6Library

Partial Friend Class frmMain
    Inherits VB6MdiForm
    ''' <summary>
    ''' Set by MDIForm_Shown when the upgrade wizard ends the session, so that QueryUnload skips the
    ''' unsynced list and the exit confirmation.
    ''' </summary>
    Private _isSilentClose As Boolean
    Public currentDomain As AppDomain = AppDomain.CurrentDomain
    ''' <summary>
    ''' The status text and bar visibility that HidePBar saves and ShowPBar restores, so a modal
    ''' dialog does not leave the progress display changed.
    ''' </summary>
    Dim _statusWas As String = ""
    Dim _wasBarVisible As Boolean
    ''' <summary>
    ''' The last poll time seen by the auto-refresh step in tmrUpdate; it refreshes only when
    ''' GetLastPollTime returns a different value.
    ''' </summary>
    Private _lastLockPollWas As DateTime
    ''' <summary>
    ''' The number of tmrNewUserAlertDelay ticks before that timer disables itself.
    ''' </summary>
    Private Const AlertDelayMinutes As Short = 5
    ''' <summary>
    ''' Divisors of the tmrUpdate tick counter; by the handler's own comments a tick is 500 ms, so 7
    ''' ticks is 3.5 s and 9 ticks is 4.5 s.
    ''' </summary>
    Private Const TimerRefresh As Short = 7
    Private Const TimerDb As Short = 9
    ''' <summary>
    ''' Recomputed after each message check by UpdateTimerDbMsg as NotifyInterval*2-1, so the
    ''' default of 15 gives 29 ticks; 11 applies only until the first check.
    ''' </summary>
    Private _timerDbmsg As Short = 11
    ''' <summary>
    ''' USB poll divisor that tmrUpdate switches between 1, 4 and 6 depending on the lock status;
    ''' MyLoad sets it to 1 before the timer starts because Mod by zero throws.
    ''' </summary>
    Private _timerUsbVar As Integer
    ''' <summary>
    ''' Twelve slots (0 to 11) holding the alert texts shown in the previous pass of
    ''' ShowDbKeyAlertMsgs; MsgIsNew checks against them.
    ''' </summary>
    Private ReadOnly msgShown(11) As String

    ''' <summary>
    ''' Registered in MyLoad for unhandled exceptions in the domain and on the UI thread; TryCast
    ''' yields Nothing when the thrown object is not an Exception.
    ''' </summary>
    Private Shared Sub AppExcHandler(sender As Object, e As UnhandledExceptionEventArgs)
        FormHelper.ModalMsgError(TryCast(e.ExceptionObject, Exception))
    End Sub

    Private Shared Sub AppThreadHandler(sender As Object, e As ThreadExceptionEventArgs)
        FormHelper.ModalMsgError(e.Exception)
    End Sub

    Public Property currentScaleFactor As SizeF
    Private WithEvents Ni As NotifyIcon

    ''' <summary>
    ''' Keeps the last scale factor that Windows Forms applied, so other code can read it through
    ''' currentScaleFactor.
    ''' </summary>
    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
        MyBase.ScaleControl(factor, specified)
        currentScaleFactor = factor
    End Sub

    ''' <summary>
    ''' Called before a modal dialog opens; ShowPBar restores the bar and text only when the bar was
    ''' visible at this call.
    ''' </summary>
    Sub HidePBar()
        _wasBarVisible = ProgressBar1.Visible
        ProgressBar1.Visible = False
        _statusWas = StatusBar.Panels(2).Text
        StatusBar.Panels(2).Text = ""
    End Sub

    Sub ShowPBar()
        If _wasBarVisible Then
            ProgressBar1.Visible = True
            StatusBar.Panels(2).Text = _statusWas
        End If
    End Sub

    Private Sub Image1_Click() Handles ImgUserEditor.Click
        ShowOperatorEditor()
    End Sub

    ''' <summary>
    ''' When the setting is on, the dialog-based editor opens modally. Otherwise the older form is
    ''' restored or raised if already open, or shown if not. The Finally block re-enables the main
    ''' form even when showing the form throws.
    ''' </summary>
    Private Sub ShowOperatorEditor()
        If My.Settings.aOperatorEditorForm = True Then
            OperatorEditorForm.ShowDialog(Me)
        Else
            If IsMainOpen And Not IsUnloading Then
                Try
                    EnableFrmMain(False)
                    If IsOperatorOpen Then
                        If frmInterfaceUser.WindowState = FormWindowState.Minimized Then
                            frmInterfaceUser.WindowState = FormWindowState.Normal
                        Else
                            frmInterfaceUser.ZOrder()
                        End If
                    Else
                        frmInterfaceUser.Show()
                        frmInterfaceUser.SetFocus()
                        If frmInterfaceUser.WindowState = FormWindowState.Minimized Then
                            frmInterfaceUser.WindowState = FormWindowState.Normal
                        End If
                    End If
                Catch ex As Exception
                    LogThisIDE(ex)
                Finally
                    EnableFrmMain(True)
                End Try
            End If
        End If
    End Sub

    Private Sub Image2_Click() Handles ImgLockUser.Click
        ShowLockUserEditor()
    End Sub

    ''' <summary>
    ''' Same open-or-raise pattern as the operator editor, but without a Try, so an exception here
    ''' leaves the main form disabled.
    ''' </summary>
    Private Sub ShowLockUserEditor()
        If IsMainOpen And Not IsUnloading Then
            EnableFrmMain(False)
            If IsLockUserOpen Then
                If eLock2_frmLockUser.WindowState = FormWindowState.Minimized Then
                    eLock2_frmLockUser.WindowState = FormWindowState.Normal
                Else
                    eLock2_frmLockUser.ZOrder()
                End If
            Else
                eLock2_frmLockUser.Show()
                eLock2_frmLockUser.SetFocus()
            End If
            EnableFrmMain(True)
        End If
    End Sub

    Private Sub imgUSBok_Click() Handles imgUSBok.Click
        ShowReadWrite()
    End Sub

    Private Sub imgUSBng_Click() Handles imgUSBng.Click
        ShowReadWrite()
    End Sub

    ''' <summary>
    ''' Here the main form is disabled only while a new read/write window is shown, not when an open
    ''' one is restored or raised.
    ''' </summary>
    Private Sub ShowReadWrite()
        If IsMainOpen And Not IsUnloading Then
            If IsReadWriteOpen Then
                If eLock2_frmReadWrite.WindowState = FormWindowState.Minimized Then
                    eLock2_frmReadWrite.WindowState = FormWindowState.Normal
                Else
                    eLock2_frmReadWrite.ZOrder()
                End If
            Else
                EnableFrmMain(False)
                eLock2_frmReadWrite.Show()
                eLock2_frmReadWrite.SetFocus()
                EnableFrmMain(True)
            End If
        End If
    End Sub

    Private Sub Image4_Click() Handles ImgTemp.Click
        ShowTemperatureOptions()
    End Sub

    ''' <summary>
    ''' When a lock is attached over USB, its name (from the first connected serial) goes to the
    ''' options form through Tag; with no USB lock the Tag is empty. Show(1) is the VB6 modal call,
    ''' so the main form is re-enabled only after the dialog closes.
    ''' </summary>
    Private Sub ShowTemperatureOptions()
        If IsMainOpen And Not IsUnloading Then
            EnableFrmMain(False)
            If IsUsbAttached() Then
                Me.Cursor = Cursors.WaitCursor
                elock3Options.Tag = GetLockName(GetConnectedSnFirst(), True)
                Me.Cursor = Cursors.Default
            Else
                elock3Options.Tag = ""
            End If
            elock3Options.Show(1)
            EnableFrmMain(True)
        End If
    End Sub

    Private Sub Image5_Click() Handles ImgLogTrail.Click
        ShowSettings()
    End Sub

    ''' <summary>
    ''' The progress bar is hidden while the options dialog is open and brought back afterward.
    ''' </summary>
    Private Sub ShowSettings()
        If IsMainOpen And Not IsUnloading Then
            EnableFrmMain(False)
            HidePBar()
            frmOptions.Show(1)
            ShowPBar()
            EnableFrmMain(True)
        End If
    End Sub

    Private Sub Image6_Click() Handles ImgWizard.Click
        ShowWizards()
    End Sub

    ''' <summary>
    ''' IsWizardMode is set before the modal wizard opens; when it closes, the system state is
    ''' refreshed to pick up what the wizard changed.
    ''' </summary>
    Private Sub ShowWizards()
        If IsMainOpen And Not IsUnloading Then
            EnableFrmMain(False)
            IsWizardMode = True
            frmWizards.Show(1)
            RefreshSystemState(False)
            EnableFrmMain(True)
        End If
    End Sub

    Private Sub Image7_Click() Handles ImgAlert.Click
        ShowNotifier()
    End Sub

    Private Sub ShowNotifier()
        If IsMainOpen And Not IsUnloading Then
            EnableFrmMain(False)
            'this allows access to view but not modify if we are lacl
            If lacl = 0 Then
                If IsFrmMsgSvcConfigOpen Then
                    If frmMsgServiceConfig.WindowState = FormWindowState.Minimized Then
                        frmMsgServiceConfig.WindowState = FormWindowState.Normal
                    Else
                        frmMsgServiceConfig.ZOrder()
                    End If
                Else
                    frmMsgServiceConfig.ShowDialog(Me)
                End If
            Else
                frmDashboard.ShowDialog(Me)
            End If
            EnableFrmMain(True)
        End If
    End Sub

    Private Sub Image8_Click() Handles ImgNarcId.Click
        ShowNarcId()
    End Sub

    ''' <summary>
    ''' NarcId is an MDI child of this form, so it is raised with BringToFront instead of ZOrder.
    ''' </summary>
    Private Sub ShowNarcId()
        If IsMainOpen And Not IsUnloading Then
            EnableFrmMain(False)
            If IsNarcIdOpen Then
                If frmNarcId.WindowState = FormWindowState.Minimized Then
                    frmNarcId.WindowState = FormWindowState.Normal
                Else
                    frmNarcId.BringToFront()
                End If
            Else
                frmNarcId.MdiParent = Me
                frmNarcId.Show()
            End If
            EnableFrmMain(True)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when log processing was running and could not be halted; the caller uses
    ''' True to cancel shutdown. It returns False when the notifier state is Active, when the halt
    ''' succeeds, or when an exception is caught.
    ''' </summary>
    Private Function LockviewIsProcessingLogs() As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor

            'NOTE: You will see claims all over that if we CANNOT halt the audit processing our database
            '      from this system, then we MAY NOT START UP. This is documented in various locations like:
            '      para 5.6.8.1
            '      Following the acquisition of the database token, any database updates that are intended to be triggered 
            '      only by high priority asynchronous updates will detect high priority status having been previously granted 
            '      to another system and will cancel the update. Therefore generally speaking, the system communicates with 
            '      the database whenever it needs to, but asynchronous database updates will only occur when the request 
            '      originates from a high priority state.

            If GetNotifierState() <> NotifierState.Active Then
                ' Shown in the status bar while HaltLogProcessing runs; success clears it.
                StatusBar.Panels(2).Text = "Wait as we halt Log Processing..."
                'What We are going to do now is run EXACTLY what is run for PreQueryUnload when AuditProcessing is running
                If (New clsUpdate).HaltLogProcessing() Then
                    StatusBar.Panels(2).Text = ""
                Else
                    StatusBar.Panels(2).Text = "... Unable to Halt Log Processing"
                    FormHelper.ModalMsgInfo("Unable to halt Audit Trail processing; please try again.")
                    LogThisIDE("Unable to halt Log Processing.", "", True, "ERROR")
                    Return True
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
            StatusBar.Panels(2).Text = "... Halt Log Processing ERROR"
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Return False
    End Function

    ''' <summary>
    ''' IsUnloading is set for the whole check and reset in Finally, so a cancelled close leaves the
    ''' application in its normal state. A forced exit closes login and options without asking, and
    ''' a wizard-requested unload closes the wizards. Otherwise the user confirms, unless the close
    ''' is silent or a debugger is attached. Any non-zero cancel stops the close.
    ''' </summary>
    Private Sub MDIForm_QueryUnload(ByRef cancel As Short, ByRef unloadMode As Short) Handles Me.QueryUnload
        Dim frm As VB6Form
        Dim frmName As String

        IsUnloading = True
        Try
            ' Enabled here and disabled by its own handler after AlertDelayMinutes ticks.
            tmrNewUserAlertDelay.Enabled = True

            If bForceExit Then
                'Safe to Assume we aborted out of the logon process or options window, or accelerated shutdown time was done.
                If IsLoginOpen Then
                    Unload6(frmLogin)
                End If
                If OptionsOpen Then Unload6(frmOptions)
            Else
                If bWizMainUnload Then
                    Unload6(frmWizards)
                Else
                    If Not _isSilentClose Then
                        If bNotifyUnsync Then
                            ShowNotSyncList(False)
                        End If

                        If Diagnostics.Debugger.IsAttached = False Then
                            If FormHelper.ModalYesNo("Are you sure you want to exit LockView?") =
                                DialogResult.No Then
                                cancel = True
                            End If
                        End If
                    End If
                End If
            End If
            ' Checked after the user's answer, so failing to halt log processing still blocks the
            ' exit when the user said Yes.
            If LockviewIsProcessingLogs() Then cancel = True

            If Not cancel Then
                ' The main form is skipped by name so it is not unloaded from inside its own
                ' QueryUnload; EndCrypkey runs only after all other forms are unloaded.
                frmName = Name

                For Each frm In VisualBasic6_Support.Forms6
                    If Not frm.Name = frmName Then
                        Unload6(frm)
                    End If
                Next

                EndCrypkey()
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            IsUnloading = False
        End Try
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets the exit go ahead even if ApplicationExit6 throws.
    ''' </summary>
    Protected Overrides Sub Form_Terminate_VB6()
        On Error Resume Next
        ApplicationExit6()
    End Sub

    ''' <summary>
    ''' Runs after QueryUnload was not cancelled. The lock server is closed first, then each latch
    ''' is cleared with ZAP before its reference is dropped.
    ''' </summary>
    Private Sub MDIForm_Unload(ByRef Cancel As Short) Handles Me.Unload
        'log process current call activity
        CloseLockServ(False)
        LatchIs.ZAP()
        LatchIs = Nothing
        LatchToBe.ZAP()
        LatchToBe = Nothing

        'Application is ending here
        LogThisIDE("Terminated", "", True, "INFO")
    End Sub

    ''' <summary>
    ''' A pending wizard unload takes priority over re-enabling the form; any failure here shows the
    ''' error and ends the application.
    ''' </summary>
    Private Sub MDIForm_Activate() Handles Me.Activate
        Try
            If Not IsUnloading Then
                If bWizMainUnload Then
                    Unload6(Me)
                Else
                    EnableFrmMain(True)
                End If
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            ApplicationExit6()
        End Try
    End Sub

    ''' <summary>
    ''' With StartUpgrade, only a Yes from the upgrade wizard followed by Yes to viewing lets
    ''' loading continue; every other answer closes silently. tmrUpdate is enabled before the new
    ''' lock and unsync prompts, but its jobs wait because IsMainOpen is set only after them, and
    ''' any wizard request is shown last.
    ''' </summary>
    Private Sub MDIForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim continueLoading = True
        If Constant.StartUpgrade Then
            If frmUpgradeWiz.ShowDialog() = DialogResult.Yes Then
                'we returned the indicator to allow a view of the newly imported data
                Const msg = "It appears the data was imported successfully." & vbCrLf &
                    "Would you like to view the imported data with LockView5 Pro now?" & vbCrLf &
                    "Viewing will not activate the server or allow lock connections)"
                If FormHelper.ModalYesNo(msg) = DialogResult.No Then
                    Me._isSilentClose = True
                    continueLoading = False
                End If
            Else
                Me._isSilentClose = True
                continueLoading = False
            End If
        End If
        If continueLoading Then
            InitPBar(10, "Initialize system...")
            SetPBar(-91)

            ' Stored dates are normalised before PrepForLaunch and the timer start, so later code
            ' reads them in the DbSetDate form.
            ConvertDbKeyDates()

            PrepForLaunch()

            SetPBar(-91)

            ' In BcpOnly mode only the batch code programmer is shown modally; the update timer is
            ' not started and IsMainOpen stays False.
            If Constant.BcpOnly = True Then
                ClosePBar()
                frmBatchCodeProgrammer_Gen3.Show(1)
            Else
                tmrUpdate.Enabled = True
                ClosePBar()
                AskNameNewLocks(Me, False)
                ReportNotesRequired()
                If bNotifyUnsync Then ShowNotSyncList(False)
                If IsUniqueDual Then DisplayUniqueDualViolators(False)
                IsMainOpen = True
                If IsWizardMode Then ShowWizards()
            End If
        Else
            Close()
        End If
    End Sub

    ''' <summary>
    ''' If the form is created while a shutdown is already in progress, the process ends at once.
    ''' </summary>
    Protected Overrides Sub Form_Initialize_VB6()
        Try
            If IsUnloading Then
                ApplicationExit6()
                End
            End If
        Catch exc As Exception
            ApplicationExit6()
        End Try
    End Sub

    ''' <summary>
    ''' A click on the tray icon brings back a minimized main window as maximized; otherwise it does
    ''' nothing.
    ''' </summary>
    Private Sub ni_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Ni.MouseClick
        If WindowState = FormWindowState.Minimized Then
            WindowState = FormWindowState.Maximized
        End If
    End Sub


    ''' <summary>
    ''' Load runs the startup in order: exception handlers, culture, default indicator states, tray
    ''' icon, registry flags, server defaults, view options and background, then ConfigureMe. Any
    ''' failure shows the error and exits. The cursor is reset in Finally on every path.
    ''' </summary>
    Private Sub MyLoad() Handles Me.Load
        Try
            If IsUnloading Then
                ApplicationExit6()
                End
            End If
            AddHandler currentDomain.UnhandledException, AddressOf AppExcHandler
            AddHandler Application.ThreadException, AddressOf AppThreadHandler

            Me.Cursor = Cursors.WaitCursor
            ' Fixes the process culture to en-US, which the later date and number handling relies
            ' on.
            Application.CurrentCulture = CultureInfo.GetCultureInfo("en-US")

            imgDBOK.Visible = True
            imgDBNG.Visible = False
            lblDbStatus.Caption = "Database OK"

            ' Must be non-zero before tmrUpdate runs, because it is used as a Mod divisor.
            _timerUsbVar = 1

            EnableFrmMain(False)
            Ni = New NotifyIcon(components) With {
                .Icon = Icon,
                .Text = "LockView " & EnvHelper.GetBuildVersion(True) & vbNullChar,
                .Visible = True
            }

            LogVersions("")
            IsBcpOpen = False
            IsWizardMode = False

            SetGlobalVariables()

            '2009.10.23; nonexistent value for original version, so add it
            If clsSysParamUtil.GetRegistry("NotifyUnsync", "NoExist") = "NoExist" Then clsSysParamUtil.TransferUserRegistry()
            ' These flags are true only when the stored string is exactly "True"; any other value,
            ' including a missing one with a False default, reads as False.
            bNotifyUnsync = clsSysParamUtil.GetRegistry("NotifyUnsync", "True") = "True"
            bAutoRefreshOn = clsSysParamUtil.GetRegistry("AutoRefresh", "False") = "True"
            IsXlogOn = clsSysParamUtil.GetRegistry("XLog", "False") = "True"

            ' On a server install, MaxConn and TcpPort are seeded only when empty, so values
            ' already set by an administrator are kept.
            If IsInstalledAsServer Then
                If String.IsNullOrEmpty(SettingsHelper.DbGet("MaxConn", "")) Then
                    SettingsHelper.DbSet("MaxConn", "5")
                End If
                If String.IsNullOrEmpty(SettingsHelper.DbGet("TcpPort", "")) Then
                    SettingsHelper.DbSet("TcpPort", "4308")
                End If
            End If

            mnuShowBackground.Checked = (clsSysParamUtil.GetRegistry("Show Background", "True") = "True")
            mnuShowShortcutBar.Checked = (clsSysParamUtil.GetRegistry("Show Shortcut Bar", "True") = "True")
            mnuShowStatusBar.Checked = (clsSysParamUtil.GetRegistry("Show Status Bar", "True") = "True")

            ' The background path comes from the registry and defaults to Images\background.bmp
            ' under the application folder; a missing file throws into the Catch below, which
            ' exits.
            If mnuShowBackground.Checked = True Then
                Dim path As String = clsSysParamUtil.GetRegistry("Background Path", GetAppPath() & "\Images\background.bmp")
                BackgroundImage = New Bitmap(IO.File.OpenRead(path))
            End If

            imgUSBng.Visible = True
            MessageMaintenance()
            ConfigureMe()
            ' ConfigureMe sets IsDortaTroSystem through SetSystemLockType, so this test must stay
            ' after that call.
            If Not IsDortaTroSystem Then
                If (clsSysParamUtil.GetRegistryNoExists("Wizard Mode", "False") = "True") Then IsWizardMode = True
                ' IsUniqueDual is True only when DbKeyUpsert returns exactly "True".
                IsUniqueDual = (DbKeyUpsert("UniqueDual", "True") = "True")
            Else
                ' DortaTro systems always store UniqueDual as False and turn the flag off,
                ' whatever the database held.
                SettingsHelper.DbSet("UniqueDual", "False")
                IsUniqueDual = False
            End If

            ' Applies the two view options read above to the controls.
            StatusBar.Visible = mnuShowStatusBar.Checked
            Picture1.Visible = mnuShowShortcutBar.Checked
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            ApplicationExit6()
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' For each key in the fixed list, the raw text is parsed in either format, "dd-MMM-yyyy" or
    ''' "yyyyMMdd HH:mm:ss", and written back through DbSetDate only when its year is later than
    ''' lvMinDate's. A missing row is skipped. A failed parse sets dbKeyDate to DateTime.MinValue,
    ''' so the year test decides whether anything is written.
    ''' </summary>
    Private Sub ConvertDbKeyDates()
        Dim sql As String
        Dim aKey As String
        Dim keysToConvert As New List(Of String) From {
            "AALast",
            "NotifierPing"
        }
        Dim dbKeyDate As DateTime
        Dim format() = {"dd-MMM-yyyy", "yyyyMMdd HH:mm:ss"}
        For Each aKey In keysToConvert
            ' The key names come from the fixed list above, so only those constants are put into
            ' the SQL.
            sql = $"SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = '{aKey}'"
            Using rs As ADORecordset = db.ExecuteQuery(sql)
                If Not rs.EOF Then
                    Try
                        DateTime.TryParseExact(rs.Fields.Item("DbKeyValue").Value.ToString(), format,
                                CultureInfo.CreateSpecificCulture("en-US"),
                                DateTimeStyles.AssumeLocal, dbKeyDate)
                        If dbKeyDate.Year > lvMinDate.Year Then
                            SettingsHelper.DbSetDate(aKey, dbKeyDate)
                        End If
                    Catch ex As Exception
                        'all done, the date needs to be fixed
                        LogThisIDE(ex)
                    End Try
                End If
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Reads the INI values into globals. InstalledAs is compared case-insensitively with "SERVER",
    ''' so a missing entry ("MISSING") or any other value means a client install.
    ''' </summary>
    Private Sub SetGlobalVariables()
        RpBaud = clsSysParamUtil.GetIni("RP_BAUD", "40")
        RpLargeResponseAvgPkt = clsSysParamUtil.GetIni("LRAP", "70")
        RpRebootSeconds = clsSysParamUtil.GetIni("RP_BOOT_WAIT_SECS", "130")
        IsInstalledAsServer = (clsSysParamUtil.GetIni("InstalledAs", "MISSING").ToUpper = "SERVER")
    End Sub
    ''' <summary>
    ''' Strips double quotes, fills an empty MFNAME or LOCKSTYLE with a default, then reads both
    ''' again. Only LOCKSTYLE "DortaTro" selects type 4; every other value, unknown ones included,
    ''' becomes eLock4 with type 1.
    ''' </summary>
    Private Sub SetSystemLockType()
        Dim mf As String
        Dim lt As String

        mf = clsSysParamUtil.GetIni("MFNAME", "").Replace(Chr(34), "").Trim
        lt = clsSysParamUtil.GetIni("LOCKSTYLE", "").Replace(Chr(34), "").Trim
        If String.IsNullOrWhiteSpace(mf) Then
            clsSysParamUtil.SetIni("MFNAME", "BrasaLor")
        End If
        If String.IsNullOrWhiteSpace(lt) Then
            clsSysParamUtil.SetIni("LOCKSTYLE", "eLock4")
        End If
        mf = clsSysParamUtil.GetIni("MFNAME", "").Replace(Chr(34), "").Trim
        lt = clsSysParamUtil.GetIni("LOCKSTYLE", "").Replace(Chr(34), "").Trim
        If lt = "DortaTro" Then
            DefaultLocktype = 4
            SettingsHelper.DbSet("DefaultLockType", "DortaTro")
            IsDortaTroSystem = True
        Else
            DefaultLocktype = 1
            SettingsHelper.DbSet("DefaultLockType", "eLock4")
            IsDortaTroSystem = False
        End If
    End Sub
    ''' <summary>
    ''' Sets the time zone and lock type first, because later code and MyLoad read IsDortaTroSystem.
    ''' It then stacks the shortcut icons vertically, refreshes the system state, shows the form and
    ''' builds the caption as "LockView &lt;version&gt; Server" or "... Client".
    ''' </summary>
    Public Sub ConfigureMe()
        Dim theControls() As String
        Dim icount As Short
        Dim x As Integer
        Dim step_Renamed As Single


        Try
            SetDefaultTimeZone()
            SetSystemLockType()

            ' The icon order top to bottom; each step adds the first icon's height plus 40. For
            ' example, with a height of 32 the tops are 30, 102, 174 and so on. Position 2 places
            ' both USB images at the same spot, since only one of them is visible at a time.
            theControls = Split("1,2,3,7,4,8,5,6", ",")
            x = 30
            step_Renamed = ImgUserEditor.Height + 40
            For icount = 0 To theControls.Length - 1
                If icount = 2 Then '//// Skip Third Icon since it is a dialog pop up
                    'shortcut bar contains two icons in the third position
                    imgUSBok.Top = x
                    imgUSBng.Top = x
                Else
                    ' The lookup is by name string ("Image" plus the number), so a control missing
                    ' from Controls6 throws into the Catch and stops the layout part way through.
                    Controls6("Image" & theControls(icount)).Top = x
                End If
                x = x + step_Renamed
            Next icount

            RefreshSystemState(False)
            StatusBar.Panels(2).Text = ""

            If Not Visible Then
                Show()
            End If

            StatusBar.Panels(1).Text = OperatorName

            Caption = "LockView"
            Caption = Caption & " " & EnvHelper.GetBuildVersion(True)
            If IsInstalledAsServer Then
                Caption += " Server"
            Else
                Caption += " Client"
            End If
        Catch exc As Exception
            FormHelper.ModalMsgError(exc)
        End Try
    End Sub


    ''' <summary>
    ''' Skipped entirely under LsNoConnect. The port comes from TcpPort and defaults to 4308 when
    ''' empty. A non-numeric value or any OpenTCPsock result other than 7 shows an error and
    ''' terminates LockView.
    ''' </summary>
    Private Sub PrepForLaunch()
        Try
            If Constant.LsNoConnect Then Return

            Dim port As String = DbKeyUpsert("TcpPort", "4308")
            LsPort = If(String.IsNullOrEmpty(port), 4308, CInt(port))
            ' The socket is closed before the remote port is set, so a connection that is already
            ' open is replaced, not reused.
            CloseTCPsock(WinsockSnap)
            WinsockSnap.RemotePort = LsPort
            If OpenTCPsock(WinsockSnap) <> 7 Then _
                Throw New Exception("Failed to establish a TCP socket connection with local LockServ;" & vbCrLf &
                                    "You will be unable to connect to a USB connected lock")
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
            TerminateLockView()
        End Try
    End Sub

    ''' <summary>
    ''' A right-click (button 2) on the MDI background opens the Window menu as a popup.
    ''' </summary>
    Private Sub MDIForm_MouseUp(ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef Y As Single) Handles Me.MouseUp
        If button = 2 Then
            PopupMenu(mnuWindow)
        End If
    End Sub

    ''' <summary>
    ''' The About dialog shows the licence status; when bCkAuthorized is False after it closes,
    ''' bForceExit makes QueryUnload close without the confirmation prompt.
    ''' </summary>
    Private Sub mnuAbout_Click() Handles mnuAbout.Click
        HidePBar()

        frmAbout.Show(1)
        'this shows if we are licensed
        If Not bCkAuthorized Then
            bForceExit = True
            Unload6(Me)
            Exit Sub
        End If
        ShowPBar()
    End Sub

    Private Sub mnuAlert_Click() Handles mnuAlert.Click
        ShowNotifier()
    End Sub

    ''' <summary>
    ''' Turns the background back on with the bundled image and reloads it from the path just saved.
    ''' </summary>
    Private Sub mnuDefaults_Click() Handles mnuDefaults.Click
        clsSysParamUtil.SetRegistry("Show Background", True)
        clsSysParamUtil.SetRegistry("Background Path", GetAppPath() & "\Images\background.bmp")
        mnuShowBackground.Checked = True
        Dim path As String = clsSysParamUtil.GetRegistry("Background Path", GetAppPath() & "\Images\background.bmp")
        BackgroundImage = New Bitmap(IO.File.OpenRead(path))
    End Sub

    Public Sub MnuExit_Click() Handles mnuExit.Click
        Unload6(Me)
    End Sub


    Private Sub mnuInterfaceOptions_Click() Handles mnuLogTrails.Click
        ShowSettings()
    End Sub

    Private Sub mnuInterfaceUserEditor_Click() Handles mnuInterfaceUserEditor.Click
        ShowOperatorEditor()
    End Sub

    Private Sub mnuLockUserEditor_Click() Handles mnuLockUserEditor.Click
        ShowLockUserEditor()
    End Sub

    ''' <summary>
    ''' With a debugger attached, the code comes from Codez.MoreWindowsCode; otherwise the user
    ''' enters it and it is uppercased. An empty answer does nothing.
    ''' </summary>
    Private Sub mnuMore_Click() Handles mnuMore.Click
        Try
            Dim ans = If(Diagnostics.Debugger.IsAttached,
                New Codez.MoreWindowsCode().Code,
                UCase(FormHelper.ModalInput("Please enter the window code:", "")))
            If ans = "" Then Exit Sub
            MoreWindowsController.DoIt(ans)

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every comma from each LockLocation, e.g. "Bldg 1, Room 2" becomes "Bldg 1 Room 2",
    ''' and writes back only changed rows. A failed update skips that row; any other error ends the
    ''' pass silently.
    ''' </summary>
    Sub DoKillCommas()
        On Error GoTo KillCommasError
        Dim rs As New ADORecordset
        Dim SQL As String
        Dim lockLoc As String = ""

        SQL = "SELECT LockSN, LockLocation" &
            " FROM Locks"

        rs.Open(SQL, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)

        While Not rs.EOF
            Dim Pos As Integer
            Dim bChanged As Boolean

            bChanged = False
            lockLoc = rs.Fields.Item("LockLocation").Value & ""
            ' After a comma is removed, the next search starts at the same Pos, because the
            ' following character has moved into that place. For example, "a,,b" becomes "a,b" and
            ' then "ab".
            Pos = InStr(1, lockLoc, ",")
            While Pos > 0
                lockLoc = Strings.Left(lockLoc, Pos - 1) & Mid(lockLoc, Pos + 1)
                bChanged = True
                Pos = InStr(Pos, lockLoc, ",")
            End While

            ' Resume Next applies only to the UPDATE, so one failing row is skipped; the original
            ' handler is put back before MoveNext.
            On Error Resume Next
            If bChanged Then _
                db.ExecuteSqlNonQuery("UPDATE Locks SET LockLocation = '" & Replace(lockLoc, "'", "''") & "'" &
                                      " WHERE LockSN = '" & Replace(rs.Fields.Item("LockSN").Value & "", "'", "''") & "'")
            On Error GoTo KillCommasError

            rs.MoveNext()
        End While

        rs.Close()
        rs = Nothing

KillCommasError:

    End Sub

    Private Sub mnuReadWriteLock_Click() Handles mnuReadWriteLock.Click
        ShowReadWrite()
    End Sub

    ''' <summary>
    ''' A cancelled dialog leaves FileName empty, and the settings are then left as they were.
    ''' Otherwise the new path is saved, background display is turned on, and the image is loaded
    ''' from the path read back from the registry.
    ''' </summary>
    Private Sub mnuSelectFile_Click() Handles mnuSelectFile.Click
        Dim path As String

        Try
            CommonDialog1.InitDir = GetAppPath()
            CommonDialog1.ShowOpen()
            If String.IsNullOrEmpty(CommonDialog1.FileName) Then Exit Sub
            clsSysParamUtil.SetRegistry("Background Path", CommonDialog1.FileName)
            mnuShowBackground.Checked = True
            clsSysParamUtil.SetRegistry("Show Background", "True")
            path = clsSysParamUtil.GetRegistry("Background Path", GetAppPath() & "\Images\background.bmp")
            BackgroundImage = New Bitmap(IO.File.OpenRead(path))
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turning the background off loads Images\blank.jpg in place of the image, instead of clearing
    ''' it; turning it on reloads the saved path.
    ''' </summary>
    Private Sub mnuShowBackground_Click() Handles mnuShowBackground.Click
        Dim path As String

        Try
            If mnuShowBackground.Checked = True Then
                mnuShowBackground.Checked = False
                clsSysParamUtil.SetRegistry("Show Background", "False")
                BackgroundImage = New Bitmap(IO.File.OpenRead(GetAppPath() & "\Images\blank.jpg"))
            Else
                mnuShowBackground.Checked = True
                clsSysParamUtil.SetRegistry("Show Background", "True")
                path = clsSysParamUtil.GetRegistry("Background Path", GetAppPath() & "\Images\background.bmp")
                BackgroundImage = New Bitmap(IO.File.OpenRead(path))
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the menu check, saves it as a "True" or "False" string and applies it to the shortcut
    ''' bar; the status bar toggle below works the same way.
    ''' </summary>
    Private Sub mnuShowShortcutBar_Click() Handles mnuShowShortcutBar.Click
        If mnuShowShortcutBar.Checked = True Then
            mnuShowShortcutBar.Checked = False
            clsSysParamUtil.SetRegistry("Show Shortcut Bar", "False")
        Else
            mnuShowShortcutBar.Checked = True
            clsSysParamUtil.SetRegistry("Show Shortcut Bar", "True")
        End If
        Picture1.Visible = mnuShowShortcutBar.Checked
    End Sub

    Private Sub mnuShowStatusBar_Click() Handles mnuShowStatusBar.Click
        If mnuShowStatusBar.Checked Then
            mnuShowStatusBar.Checked = False
            clsSysParamUtil.SetRegistry("Show Status Bar", "False")
        Else
            mnuShowStatusBar.Checked = True
            clsSysParamUtil.SetRegistry("Show Status Bar", "True")
        End If
        StatusBar.Visible = mnuShowStatusBar.Checked
    End Sub

    Private Sub mnuTemp_Click() Handles mnuTemp.Click
        ShowTemperatureOptions()
    End Sub

    Private Sub mnuNarcID_Click() Handles mnuNarcID.Click
        ShowNarcId()
    End Sub

    ''' <summary>
    ''' Opens the Manuals folder under the application path in Explorer; a failure is shown to the
    ''' user.
    ''' </summary>
    Private Sub mnuUserManual_Click() Handles mnuUserManual.Click
        Try
            Dim sPath As String = GetAppPath() + "\Manuals"
            Process.Start("Explorer.exe", sPath)
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    Private Sub mnuWizards_Click() Handles mnuWizards.Click
        ShowWizards()
    End Sub

    ''' <summary>
    ''' A tag is valid only when it has exactly three comma-separated parts and the middle one is
    ''' numeric. "Text,0,Title" passes; "Hello, world,0,Title" has four parts and fails, so message
    ''' text cannot contain commas. Invalid tags are logged, not shown.
    ''' </summary>
    Private Function ValidMsgTag(ByVal tag As String) As Boolean
        Dim valid As Boolean
        Try
            Dim parts() As String = Split(tag, ",")
            If UBound(parts) = 2 AndAlso IsNumeric(parts(1)) Then
                valid = True
            Else
                valid = False
            End If
        Catch ex As Exception
            valid = False
        End Try
        If Not valid Then _
            LogThisIDE("Invalid MyMsgBox Tag value: " & tag, "", True, "ERROR")
        Return valid
    End Function

    ''' <summary>
    ''' Each valid tag gets a new frmMyMsgBox shown modally over this form; the tag is passed
    ''' through Tag.
    ''' </summary>
    Sub ShowMyMsgBox(ByVal tag As String)
        If ValidMsgTag(tag) Then
            Dim f As New frmMyMsgBox
            f.Tag = tag
            f.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Reads DbAlertMsgBox rows newest first and shows up to 12 that MsgIsNew accepts. After the
    ''' pass, msgShown is overwritten with only this pass's new entries, with unused slots left
    ''' Nothing. So a text shown in one pass is skipped in the next, and is deleted there when
    ''' GetNotifierPingMins is non-zero.
    ''' </summary>
    Private Sub ShowDbKeyAlertMsgs()
        If Not IsUnloading Then
            Dim sql As String
            Dim count As Short
            Dim msgs(11) As String
            Try
                sql = "SELECT DbKeyValue FROM DbKeys" &
                        " WHERE DBKeyName='DbAlertMsgBox'" &
                        " ORDER BY DbKeyDate DESC"
                Using rs As ADORecordset = db.ExecuteQuery(sql)
                    While Not rs.EOF AndAlso count < 12
                        If MsgIsNew(rs.Fields.Item("DbKeyValue").Value) Then
                            msgs(count) = rs.Fields.Item("DbKeyValue").Value
                            ShowMyMsgBox(msgs(count))
                            count += 1
                        End If
                        rs.MoveNext()
                    End While
                End Using
                'Convert array to queue after showing to window
                For count = 0 To 11
                    msgShown(count) = msgs(count)
                Next

            Catch ex As Exception
                FormHelper.ModalMsgError(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans all 12 slots of msgShown. When a match is found and GetNotifierPingMins is non-zero,
    ''' every DbKeys row with that value is deleted, whatever its key name.
    ''' </summary>
    Private Function MsgIsNew(ByVal msg As String) As Boolean
        Dim i As Short
        Dim alreadyShown As Boolean

        i = 0
        While i < 12 And Not alreadyShown
            If msgShown(i) = msg Then
                alreadyShown = True
            End If
            i += 1
        End While

        If alreadyShown Then
            If (New clsUpdate).GetNotifierPingMins() <> 0 Then
                db.ExecuteSqlNonQuery("DELETE FROM DbKeys WHERE DbKeyValue = '" & Replace(msg, "'", "''") & "'")
            End If
        End If
        Return Not alreadyShown
    End Function

    ''' <summary>
    ''' Shows DbMsgBox rows one at a time: show, delete by value, then query again. Duplicate texts
    ''' therefore appear once. After every 8 messages, if more than 4 remain, the user can view the
    ''' next batch of up to 8 or drop them all. For example, 6 remaining offers 6, 12 remaining
    ''' offers 8, and 3 remaining continues without asking.
    ''' </summary>
    Private Sub ShowDbKeyUpdateMsgs()
        Dim parts() As String
        Dim msgIdx As Short
        Dim remnant As Integer
        Dim showCount As Integer
        Dim dontShowAny As Boolean

        Try
            If IsUnloading Then Exit Sub
            Dim rs As ADORecordset = db.ExecuteQuery("SELECT Top 1 DbKeyValue FROM DbKeys WHERE DBKeyName = 'DbMsgBox'")
            While Not (rs.EOF Or dontShowAny)
                parts = VB6Methods.Split6(rs.Fields.Item("DbKeyValue").Value, ",")
                ' A value that does not split into three parts is shown as a corruption notice. If
                ' the raw text itself contains commas, the rebuilt tag fails ValidMsgTag and is
                ' only logged; the row is still deleted below.
                If VB6ArrayMethods.UBound6(parts) <> 2 Then
                    ReDim parts(2) 'this will cause the display of a messed up value
                    parts(0) = "Corrupted DbMsgBox value:" & vbCrLf & rs.Fields.Item("DbKeyValue").Value
                    parts(1) = 0
                    parts(2) = "Messaging Failure"
                End If

                ShowMyMsgBox($"{parts(0)},{parts(1)},{parts(2)}")
                db.ExecuteSqlNonQuery("DELETE FROM DbKeys WHERE DbKeyValue='" & Replace(rs.Fields.Item("DbKeyValue").Value & "", "'", "''") & "'")

                rs.Close()
                msgIdx += 1

                'show anded block every 8 messages
                If msgIdx > 7 Then
                    msgIdx = 0
                    remnant = Utility.GetSqlScalar("SELECT COUNT(DbKeyValue) FROM DbKeys" &
                                           " WHERE DBKeyName='DbMsgBox'")
                    If remnant > 4 Then
                        If remnant > 7 Then
                            showCount = 8
                        Else
                            showCount = remnant
                        End If

                        Dim msg As String = "There are " & remnant & " messages remaining. Do you want to see " &
                                              "more?" & vbCrLf &
                                              vbCrLf &
                                              "Click 'Yes' to view the next " & CStr(showCount) & " messages;" &
                                              vbCrLf &
                                              "Click 'No' to disregard all remaining messages."
                        If FormHelper.ModalYesNo(msg) = DialogResult.No Then dontShowAny = True
                    End If
                End If

                ' The previous recordset was closed above; the last one opened is closed after the
                ' loop.
                rs = db.ExecuteQuery("SELECT Top 1 DbKeyValue FROM DbKeys WHERE DBKeyName='DbMsgBox'")
            End While

            ' Choosing No removes every remaining DbMsgBox key through DbDel.
            If dontShowAny Then SettingsHelper.DbDel("DbMsgBox")

            rs.Close()

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The interval works as a state. Any value other than 3000 or 10000 is saved as a search
    ''' suffix in mInterval, and the interval then becomes 3000. At 3000 the status is cleared after
    ''' more than 40 ticks (about two minutes) or once an lsLocks row with RecordType 1 has a LockSN
    ''' ending in that suffix. At 10000 it is cleared on the next tick. Interval 0 stops the cycle.
    ''' </summary>
    Private Sub tmrClearNewRefused_Timer() Handles tmrClearNewRefused.Timer
        Static iGoCount As Short
        Static vIdx As Integer
        Static mInterval As String
        'this controls the clearing of the status box text; if an new lock was refused then set label
        'the label continues to flash timed and disallowed variations of new key flash
        On Error Resume Next
        If IsUnloading Or bKillAllTimers Or Not IsMainOpen Then Exit Sub

        Select Case tmrClearNewRefused.Interval
            Case 3000
            Case 10000
            Case Else
                ' Resets the count only when a new interval value arrives; a repeat of the same
                ' value keeps counting.
                If vIdx <> tmrClearNewRefused.Interval Then
                    vIdx = tmrClearNewRefused.Interval
                    mInterval = CStr(tmrClearNewRefused.Interval)
                    iGoCount = 0
                End If
        End Select

        If tmrClearNewRefused.Interval = 10000 Then
            'reset counter
            iGoCount = 0
            ClearNewRefused()
            tmrClearNewRefused.Interval = 0
        ElseIf tmrClearNewRefused.Interval = 3000 Then
            'clear when 3 minutes (40x4) elapsed from this occurrence (set at 3000 from code) or
            'when some acton happens; why 40? started at 100 figuring 5 minutes needed to arrive
            'From testing 20 seems enough
            If iGoCount > 40 _
            OrElse Utility.GetSqlScalar("SELECT COUNT(LockSN) FROM lsLocks WHERE LockSN LIKE '%" & mInterval & "' AND RecordType = 1") > 0 Then 'A NUMBER ASSIGNED
                iGoCount = 0
                ClearNewRefused()
                tmrClearNewRefused.Interval = 0
            End If
        Else
            tmrClearNewRefused.Interval = 3000
        End If
        iGoCount += 1
    End Sub

    ''' <summary>
    ''' Clears the status panel only when it holds one of the two transient texts, so other status
    ''' messages stay.
    ''' </summary>
    Private Sub ClearNewRefused()
        Dim lMesg As String = ""

        If Not IsUnloading Then
            'needed in case form unloaded while a time-related mesg was transient
            lMesg = StatusBar.Panels(2).Text

            If InStr(1, lMesg, "THIS MAY TAKE A WHILE...") > 0 OrElse InStr(1, lMesg, " has been DENIED.") > 0 Then _
                StatusBar.Panels(2).Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Counts ticks (one per minute, by the inline comment) and disables itself after
    ''' AlertDelayMinutes, resetting the count for the next time QueryUnload or other code enables
    ''' it.
    ''' </summary>
    Private Sub tmrNewUserAlertDelay_Timer() Handles tmrNewUserAlertDelay.Timer
        Static iAlertTime As Short
        If Not (IsUnloading Or bKillAllTimers) Then
            iAlertTime += 1  'called every 1 minute
            If iAlertTime >= AlertDelayMinutes Then
                tmrNewUserAlertDelay.Enabled = False
                iAlertTime = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' NotifyInterval is clamped to 10 to 60 and written back when out of range, then turned into a
    ''' tick divisor: 15 gives 29, 60 gives 119. A value that will not convert to Integer falls back
    ''' to 59.
    ''' </summary>
    Public Sub UpdateTimerDbMsg()
        Try
            'reinitialize timer
            Dim interval =
                    CType(SettingsHelper.DbGet("NotifyInterval", CStr(15)), Integer)
            If interval < 10 Then
                interval = 10
                SettingsHelper.DbSet("NotifyInterval", CStr(interval))
            ElseIf interval > 60 Then
                interval = 60
                SettingsHelper.DbSet("NotifyInterval", CStr(interval))
            End If
            _timerDbmsg = CShort(interval * 2 - 1)
        Catch ex As Exception
            _timerDbmsg = 59
        End Try
    End Sub

    ''' <summary>
    ''' On the first tick the counter is 0, and 0 Mod any divisor is 0, so every job runs then. The
    ''' counter wraps to 1 at 31321. Early Exit Sub paths skip NextTick, so the counter does not
    ''' advance on those ticks, while GoTo NextTick still advances it.
    ''' </summary>
    Private Sub tmrUpdate_Timer() Handles tmrUpdate.Timer
        On Error Resume Next

        Static zicounter As Short
        Static iConsecutiveBadCount As Short
        Static _flashOnAlternate As Boolean
        Static _wasProcessingEfi As Boolean
        Dim iNextPoll As Date
        Dim sTemp() As String

        If IsUnloading OrElse Not IsMainOpen Then GoTo NextTick
        'Every 4.5 seconds
        If zicounter Mod TimerDb = 0 Then
            'Check USB every five seconds when running as C/S on same computer;
            'this function verifies DB connection
            If Not IsLoginOpen Then
                If IsUnloading Then Exit Sub
                If DbConnectionOk() Then
                    imgDBOK.Visible = True
                    imgDBNG.Visible = False
                    lblDbStatus.Caption = "Database OK"
                    ' Log processing runs only on a good connection and when neither the
                    ' manufacturing form, the batch code programmer nor an EFI import is active.
                    If Not IsManufOpen AndAlso Not IsBcpOpen AndAlso Not _wasProcessingEfi Then DoProcessLogs(False)
                Else
                    imgDBOK.Visible = False
                    imgDBNG.Visible = True
                    lblDbStatus.Caption = "Lost Database"
                End If
            End If
        End If

        If bKillAllTimers Then GoTo NextTick

        'every 500 ms
        If zicounter Mod _timerUsbVar = 0 And iKillUSBTimer = 0 Then
            If IsUnloading Then Exit Sub
            Dim wInfTarget As Winsock = Nothing
            If SendTCPmsg("L", "L:", wInfTarget, 15) Then
                If IsUnloading Then Exit Sub
                If byteUSBstatus Then
                    iConsecutiveBadCount = 0
                    _timerUsbVar = 6 'slows down timer
                    imgUSBng.Visible = False
                    imgUSBok.Visible = True
                Else
                    'ERROR 117 this device is not ready ('usb unplugged?)
                    If iConsecutiveBadCount > 1 Then
                        imgUSBok.Visible = False
                        imgUSBng.Visible = True
                        _timerUsbVar = 4 'slows down timer
                        iConsecutiveBadCount = 3
                    Else
                        iConsecutiveBadCount += 1
                        _timerUsbVar = 1 'speeds up timer
                    End If
                End If
            End If
        End If

        'Every 3.5 seconds
        If zicounter Mod TimerRefresh = 0 Then
            'If we have a change in EFI state, manage effects
            If EFIing() Then
                If Not _wasProcessingEfi Then
                    IncrProhibitUsbUpdate() 'KILL ANY USB ACTIVITY
                    _wasProcessingEfi = True
                End If
                sTemp = VB6Methods.Split6(SettingsHelper.DbGet("ImportProgress", "0,-1"), ",")
                If VB6ArrayMethods.UBound6(sTemp) <> 1 Then
                    ReDim sTemp(1)
                    sTemp(0) = "0"
                    sTemp(1) = "-1"
                End If
                If CInt(sTemp(1)) > 0 Then
                    If CInt(sTemp(0)) <> CInt(sTemp(1)) Then
                        If StatusBar.Panels(2).Text = "" Then
                            InitPBar(CInt(sTemp(1)), "EFI Import in progress. Database locked against updates...")
                        ElseIf StatusBar.Panels(2).Text = "EFI Import in progress. Database locked against updates..." Then
                            SetPBar(CInt(sTemp(0)))
                        End If
                    Else
                        SettingsHelper.DbDel("ImportProgress")
                    End If
                End If
            Else
                If _wasProcessingEfi Then
                    _wasProcessingEfi = False
                    If StatusBar.Panels(2).Text = "EFI Import in progress. Database locked against updates..." Then
                        ClosePBar()
                    End If
                    DecrProhibitUsbUpdate()
                    ' After an import ends, the connected lock is updated; on normal ticks a newly
                    ' connected lock is handled.
                    UpdateConnectedLock(False, 12)
                Else
                    UpdateFreshlyConnectedLock()
                End If

                ' NewLock is a one-time flag: it is deleted before the naming prompt so the prompt
                ' is not shown again on the next tick.
                If SettingsHelper.DbGet("NewLock", "F") = "T" Then
                    SettingsHelper.DbDel("NewLock")
                    AskNameNewLocks(Me, False)
                    DoPostLockAddDeleteRefresh()
                End If

                'when we get here, the BrasaLor dongled new lock will have been set to refused
                AskNameNewUsers(Me, False, False)
                ' Auto-refresh acts only when the last poll time has changed. It refreshes the tab
                ' of the active form if that form is the lock user or read/write form, then
                ' refreshes the system state.
                If bAutoRefreshOn Then
                    iNextPoll = GetLastPollTime("")
                    If _lastLockPollWas <> iNextPoll Then
                        _lastLockPollWas = iNextPoll
                        If IsUnloading Then Exit Sub
                        Select Case VisualBasic6_Support.Screen6.ActiveForm.Name
                            Case "eLock2_frmLockUser"
                                RefreshFrmLuTab("013")
                            Case "eLock2_frmReadWrite"
                                RefreshFrmRwTab("")
                            Case Else
                        End Select
                        RefreshSystemState(False)
                    End If
                End If
            End If
        End If

        ' Each tick switches the colour of the "Changes Pending" text between two values and
        ' copies the status RTF to the connect wizard footer while that wizard is open.
        If bFlashOn Then
            If IsUnloading Then Exit Sub
            RtbSelectText(rtbStatus, "Changes Pending", 1)
            If _flashOnAlternate Then
                RtbColorSelected(rtbStatus, 255)
            Else
                RtbColorSelected(rtbStatus, 0)
            End If
            If bConnectWizOpen Then
                frmWiz.rtbCmdFoot.Rtf = rtbStatus.Rtf
            End If
            _flashOnAlternate = Not _flashOnAlternate
        End If

        ' The message boxes are skipped while login is open, but the divisor is still recomputed,
        ' so a changed NotifyInterval takes effect from the next check.
        If zicounter Mod _timerDbmsg = 0 Then
            If Not IsLoginOpen Then
                ' not worried about label change, timer will pick up databse connection
                ' change on next occurence
                If IsUnloading Then Exit Sub

                ShowDbKeyAlertMsgs()
                ShowDbKeyUpdateMsgs()
            End If
            UpdateTimerDbMsg()
        End If

NextTick:
        zicounter += 1
        If zicounter >= 31321 Then zicounter = 1
    End Sub

    ''' <summary>
    ''' Reading InterfaceUsers is the connection test; an empty table also counts as a lost
    ''' connection, and any exception is logged and returns False.
    ''' </summary>
    Private Shared Function DbConnectionOk() As Boolean
        'simplest test for example, valid table at least exists
        'Perform a query to check connection
        Try
            Using rs As ADORecordset = db.ExecuteQuery("SELECT Username from InterfaceUsers")
                If rs.EOF Then
                    LogThisIDE("Lost DB? Unexpected empty recordset in DbConnectionOK()", "", True, "ERROR")
                    Return False
                End If
            End Using

            Return True
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' "X" is the missing-key default, so any stored ImportProgress value other than "X" counts as
    ''' an import in progress.
    ''' </summary>
    Public Function EFIing() As Boolean
        Return SettingsHelper.DbGet("ImportProgress", "X") <> "X"
    End Function
    ''' <summary>
    ''' Pumps pending events while the progress bar is visible; once the bar is hidden it stops
    ''' itself by setting its interval to 0.
    ''' </summary>
    Private Sub tmrPbarRefresh_Timer() Handles tmrPbarRefresh.Timer
        If IsUnloading Then Exit Sub

        If Not ProgressBar1.Visible Then
            tmrPbarRefresh.Interval = 0
            Exit Sub

        End If
        DoEvents6()
    End Sub

    ''' <summary>
    ''' Incoming socket text is appended to the shared Buff before ProcessTcpData, so data split
    ''' across several arrivals is joined before it is parsed.
    ''' </summary>
    Private Sub WinsockSnap_DataArrival(sender As Object, e As WinsockDataArrivalEventArgs) _
        Handles WinsockSnap.DataArrival

        Dim lSnapStr As String = ""

        If IsUnloading Then Exit Sub

        WinsockSnap.GetData(lSnapStr, VariantType.String)
        Buff &= lSnapStr
        ProcessTcpData()
    End Sub

    Private Sub mnuWindow_DropDownOpened(ByVal sender As Object, ByVal e As EventArgs) _
        Handles mnuWindow.DropDownOpened
        Invalidate()
    End Sub
    Public Sub OpenLogsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLogsToolStripMenuItem.Click
        EnvHelper.OpenPath(clsCommonAppData.GetAppDataFolderPath("BrasaLor", "Lockview5"))
    End Sub
    ''' <summary>
    ''' TimerPause and TimerResume only disable and enable tmrUpdate; its static counters keep their
    ''' values, so the job schedule picks up where it stopped.
    ''' </summary>
    Public Sub TimerPause()
        tmrUpdate.Enabled = False
    End Sub

    Public Sub TimerResume()
        tmrUpdate.Enabled = True
    End Sub

End Class
