' Loads the application's options into this dialog, tracks the user's edits, and writes the
' options back to the registry and the database settings store. The edit handlers funnel through
' DoChangesMade, which raises HasChanges and enables Apply and Cancel. SaveChanges is the single
' write path, shared by Apply, OK and the unsaved-changes prompt in Form_Unload, and Apply reruns
' InitializeMe after a successful save to resync the controls. Form_Load records which operator,
' read/write and lock-user screens are open and where they sit. This matters because switching the
' data source in SaveChanges unloads those screens, and OK reopens them at their old positions.
Option Strict Off
Option Explicit On

Imports System.Management
Imports DorteTia.VB6Library
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.LockView.Helpers.FormHelper

Partial Friend Class frmOptions
    Inherits VB6Form

    'Public varible indicating changes were made
    Public HasChanges As Boolean
    ''' <summary>
    ''' Set True only by a successful SaveChanges and cleared by any later edit; Form_Unload prompts
    ''' only when HasChanges is set and this flag is False.
    ''' </summary>
    Dim _changesSaved As Boolean
    ''' <summary>
    ''' Raised by picking an entry in cmbDSNs; SaveChanges attempts a data source switch only while
    ''' this is set, and clears it once a switch completes.
    ''' </summary>
    Dim _changedDsn As Boolean
    ''' <summary>
    ''' Form-level counter reused by SaveChanges for both the shutdown wait loop and the combo index
    ''' search.
    ''' </summary>
    Dim i As Short
    Dim bOp As Boolean ' Stores whether op screen was open on load
    Dim bRW As Boolean ' Stores whether r/w screen was open on load
    Dim bLU As Boolean ' Stores whether l/u screen was open on load
    ''' <summary>
    ''' Positions captured in Form_Load so that cmdOK_Click can restore each reopened screen where
    ''' it was.
    ''' </summary>
    Dim iOpLeft, iOpTop As Integer ' Stores position of op screen on load
    Dim iRWLeft, iRWTop As Integer ' Stores position of r/w screen on load
    Dim iLULeft, iLUTop As Integer ' Stores position of l/u screen on load

    'Procedure describes what happens when a change is made
    Private Sub DoChangesMade()

        'Indicate changes were made
        HasChanges = True

        'Enable the Apply and Cancel controls
        Me.cmdApply.Enabled = True
        Me.cmdCancel.Enabled = True

        'Indicate changes were NOT saved
        _changesSaved = False
    End Sub

    Private Sub chkAutoRefresh_Click() Handles chkAutoRefresh.Click
        DoChangesMade()
    End Sub

    Private Sub chkNotifyUnsynced_Click() Handles chkNotifyUnsynced.Click
        DoChangesMade()
    End Sub

    Private Sub chkUniqueDual_Click() Handles chkUniqueDual.Click
        DoChangesMade()
    End Sub

    Private Sub cmbDSNs_Click() Handles cmbDSNs.Click
        DoChangesMade()
        _changedDsn = True
        cmdPWcorrect.Visible = False
        ' Stored names carry the "LockView5-" prefix that the combo hides. Both sides are
        ' upper-cased, so a type containing "sql s" with trust "No" shows the password button,
        ' while trust "yes" hides it.
        If InStr(UCase(clsSysParamUtil.GetDatabaseType("LockView5-" & cmbDSNs.Text)), "SQL S") > 0 Then
            If Not UCase(clsSysParamUtil.GetDatabaseTrust("LockView5-" & cmbDSNs.Text)) = "YES" Then cmdPWcorrect.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A successful save reloads the controls and resets the dirty state. If the save failed and
    ''' Dsn is now empty, the dialog closes because no data source remains to edit.
    ''' </summary>
    Private Sub cmdApply_Click() Handles cmdApply.Click
        If SaveChanges() Then
            InitializeMe()
            HasChanges = False
            _changesSaved = False
            cmdApply.Enabled = False
            cmdCancel.Enabled = False
            _changedDsn = False
            ' Reopens the dialog modally if it is hidden at this point.
            If Visible = False Then Me.Show(1, Nothing)
        Else
            If Dsn = "" Then
                Me.Close()
            End If
            Exit Sub
        End If
    End Sub
    Private Sub cmdBrowse_Click() Handles cmdBrowse.Click
        Dim x

        Try
            ' Opens the Windows ODBC Data Source Administrator; Shell returns immediately, so the
            ' combo refresh below runs without waiting for that window to close.
            x = Shell("rundll32.exe shell32.dll,Control_RunDLL odbccp32.cpl", 5)
            RefreshCmbDSN(cmbDSNs, "")
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click

        'Indicate NO changes were made
        HasChanges = False
        ' HasChanges is cleared first so Form_Unload skips the save prompt and pending edits are
        ' discarded.
        Me.Close()

    End Sub

    Private Sub cmdAddNewDSN_Click() Handles cmdAddNewDSN.Click
        Try
            ' The same modal dialog serves new and existing databases, and only its caption and
            ' label differ from cmdExistDSN_Click. sAddedNewDSN is read after the dialog closes
            ' and passed to RefreshCmbDSN.
            frmAddNewDSN.Caption = "Add New DSN and Database"
            frmAddNewDSN.Label2.Caption = "New Database Path\Name:"
            frmAddNewDSN.Show(1, Nothing)
            RefreshCmbDSN(cmbDSNs, sAddedNewDSN)
        Catch ex As Exception
            ModalMsgError(ex)
        End Try


    End Sub
    Private Sub cmdDeleteDSN_Click() Handles cmdDeleteDSN.Click
        If ModalYesNo("Are you sure you want to delete the DSN '" & cmbDSNs.Text & "'?") = DialogResult.Yes Then
            ' The registry name is rebuilt with the "LockView5-" prefix, and the database type is
            ' looked up first because DeleteDSN needs it.
            DeleteDSN("LockView5-" & cmbDSNs.Text, clsSysParamUtil.GetDatabaseType("LockView5-" & cmbDSNs.Text))
            RefreshCmbDSN(Me.cmbDSNs, "")
        End If

    End Sub
    Private Sub cmdExistDSN_Click() Handles cmdExistDSN.Click
        Try
            frmAddNewDSN.Caption = "Add New DSN From Existing Database"
            frmAddNewDSN.Label2.Caption = "Existing Database Path:"
            frmAddNewDSN.Show(1, Nothing)
            RefreshCmbDSN(cmbDSNs, sAddedNewDSN)
        Catch ex As Exception
            ModalMsgError(ex)
        End Try


    End Sub

    Private Sub cmdEthernetConfig_Click() Handles cmdEthernetConfig.Click

        'Disable this menu item to prevent re-entrence
        cmdEthernetConfig.Enabled = False

        'Show the network module config for ethernet
        frmNetwModuleConfig.Tag = "Ethernet"
        frmNetwModuleConfig.Show(1, Nothing)

        'Enable this menu item
        cmdEthernetConfig.Enabled = True

    End Sub

    Private Sub cmdLsActivity_Click() Handles cmdLsActivity.Click

        'Disable this menu item to prevent re-entrence
        Me.cmdLsActivity.Enabled = False

        'Show the form
        frmServerActivity.Show(1, Nothing)

        'Enable this menu item
        Me.cmdLsActivity.Enabled = True

    End Sub

    Private Sub cmdPortSet_Click() Handles cmdPortSet.Click
        'Show a warning before changing the port property.
        Dim sTemp As String
        ' Changing the port rewrites the stored TcpPort and updates LsPort, then closes
        ' frmMain.WinsockSnap and points it at the new remote port.
        sTemp = ""

        'show a warning for the curious user to check whether they are want to change the port.
        If MsgBox6("WARNING! If you have already configured network locks to communicate through" & vbCrLf & "port " & ModTCP.LsPort & " and change the server port now, you will have to reconfigure" & vbCrLf & "each of those locks to use the new port number to maintain communications." & vbCrLf & vbCrLf & "ARE YOU SURE you want to change the server port number now?", vbCritical Or vbYesNo Or vbQuestion, "Are You Sure?") = vbNo Then GoTo PortAssignmentCanceled


        'Disable button until done
        Me.cmdPortSet.Enabled = False
' Loops back here until the input passes ValidatePort, is left empty, or equals the current port.
' The last two exit with nothing changed, so re-entering the current number leaves at once.
TryAgain:
        sTemp = InputBox6("Enter the new port number:", "Port Edit", LsPort)
        If sTemp = "" Or LsPort = sTemp Then
            Me.cmdPortSet.Enabled = True
            Exit Sub
        End If
        If ValidatePort(sTemp) = False Then
            'Display the input box to enter a new port number
            GoTo TryAgain
        End If

        'Set the new port number
        SettingsHelper.DbSet("TcpPort", sTemp)
        ' The settings store is written before the in-memory port; the socket is closed only after
        ' both, then given the new remote port.
        LsPort = sTemp
        Threading.Thread.Sleep(300)
        ModTCP.CloseTCPsock(frmMain.WinsockSnap)
        frmMain.WinsockSnap.RemotePort = LsPort

        lblPort.Caption = "LockServ Server Port: " & LsPort

        Me.cmdPortSet.Enabled = True

' Reached when the warning is answered No; on that path the button was never disabled.
PortAssignmentCanceled:

    End Sub

    Private Sub cmdUniqueDual_Click() Handles cmdUniqueDual.Click
        modRedFlag.DisplayUniqueDualViolators(True)
    End Sub

    Private Sub cmdWirelessConfig_Click() Handles cmdWirelessConfig.Click

        'Disable this menu item to prevent re-entrence
        cmdWirelessConfig.Enabled = False

        'Show the network module config for wireless
        frmNetwModuleConfig.Tag = "Wireless"
        frmNetwModuleConfig.Show(1, Nothing)

        'Enable this menu item
        cmdWirelessConfig.Enabled = True

    End Sub
    Private Sub cmdOK_Click() Handles cmdOK.Click
        ' Apply's enabled state is captured before all buttons are disabled, so that a failed save
        ' can restore Cancel and Apply to exactly that state.
        Dim bCancel As Boolean = cmdApply.Enabled


        'Disables all button options to prevent re-entry
        cmdRefresh.Enabled = False
        cmdOK.Enabled = False
        cmdCancel.Enabled = False
        Me.cmdApply.Enabled = False
        Me.cmbDSNs.Enabled = False

        If Me.SaveChanges Then
            ' The dialog closes first. Each screen that was open when the options loaded is then
            ' shown again at its recorded position, including any that SaveChanges unloaded for a
            ' data source switch.
            Me.Close()
            'Show the child forms
            If bOp Then
                frmInterfaceUser.Show(0, Nothing)
                frmInterfaceUser.Left = iOpLeft
                frmInterfaceUser.Top = iOpTop
            End If
            If bRW Then
                eLock2_frmReadWrite.Show(0, Nothing)
                eLock2_frmReadWrite.Left = iRWLeft
                eLock2_frmReadWrite.Top = iRWTop
            End If
            If bLU Then
                eLock2_frmLockUser.Show(0, Nothing)
                eLock2_frmLockUser.Left = iLULeft
                eLock2_frmLockUser.Top = iLUTop
            End If
        Else
            ' With no data source left after a failed save the dialog closes; otherwise the
            ' controls are re-enabled so the user can correct and retry.
            If Dsn = "" Then
                Me.Close()
            Else
                cmdRefresh.Enabled = True
                cmdOK.Enabled = True
                cmdCancel.Enabled = bCancel
                Me.cmdApply.Enabled = bCancel
                Me.cmbDSNs.Enabled = True
            End If
        End If


    End Sub

    Private Sub cmdRefresh_Click() Handles cmdRefresh.Click
        RefreshCmbDSN(Me.cmbDSNs, "")
    End Sub

    Private Sub InitializeMe()
        ' Reloads the controls from stored settings, both on load and after Apply. An exception is
        ' shown to the user and skips the remaining steps.
        Try
            RefreshCmbDSN(Me.cmbDSNs, "")
            ' Access databases hide the password button, the module and server frames, the port
            ' label and the activity button. Otherwise the module frame and port are shown, and
            ' the server frame appears only on a server install.
            If IsAccessDb Then
                cmdPWcorrect.Visible = False
                fraModule.Visible = False
                fraServerSettings.Visible = False
                lblPort.Visible = False
                cmdLsActivity.Visible = False
            Else
                If Not UCase(clsSysParamUtil.GetDatabaseTrust(Dsn)) = "YES" Then
                    cmdPWcorrect.Visible = True
                Else
                    cmdPWcorrect.Visible = False
                End If
                'Display option for tcp socket configs
                fraModule.Visible = True
                If IsInstalledAsServer Then
                    fraServerSettings.Visible = True
                Else
                    fraServerSettings.Visible = False
                End If
                lblPort.Visible = True
                lblPort.Caption = "LockServ Server Port: " & LsPort
            End If


            ' When IsDortaTroSystem is set, the unique dual checkbox is hidden and cleared, so a
            ' later SaveChanges turns unique dual off if it was on.
            If IsDortaTroSystem Then
                fraWizStartup.Visible = False
                chkUniqueDual.Visible = False
                chkUniqueDual.Checked = False
                cmdUniqueDual.Visible = False
            Else
                fraWizStartup.Visible = True
                ' Registry flags default to "True" when absent and are compared as exact strings,
                ' so any other stored text, such as "true", reads as off.
                If clsSysParamUtil.GetRegistry("Wizard Mode", "True") = "True" Then
                    optWizard.Value = True
                Else
                    optManual.Value = True
                End If

                chkUniqueDual.Visible = True
                If IsUniqueDual Then
                    chkUniqueDual.Checked = True
                    cmdUniqueDual.Visible = True
                Else
                    chkUniqueDual.Checked = False
                    cmdUniqueDual.Visible = False
                End If
            End If

            If clsSysParamUtil.GetRegistry("NotifyUnsync", "True") = "True" Then
                chkNotifyUnsynced.Checked = True
            Else
                chkNotifyUnsynced.Checked = False
            End If

            If clsSysParamUtil.GetRegistry("AutoRefresh", "True") = "True" Then
                chkAutoRefresh.Checked = True
            Else
                chkAutoRefresh.Checked = False
            End If

            If DisplayDateFormatIsAmerican() Then
                optAmerican.Value = True
                optEuropean.Value = False
            Else
                optAmerican.Value = False
                optEuropean.Value = True
            End If

            If DisplayTimeFormatIsAMPM() Then
                optAMPM.Value = True
                opt24Hr.Value = False
            Else
                optAMPM.Value = False
                opt24Hr.Value = True
            End If

            ' MaxConn defaults to "5". Val maps empty, zero or non-numeric text to 0, so "abc" or
            ' "0" is shown as 5.
            txtMaxConn.Text = SettingsHelper.DbGet("MaxConn", "5")
            If Val(txtMaxConn.Text) = 0 Then
                txtMaxConn.Text = "5"
            End If

        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        ' Raised here and cleared in Form_Unload only when the close is not cancelled.
        OptionsOpen = True

        'Set this to prevent tab selection upon load
        SSTab1.Tab = 0

        'Determine which screens are open
        bOp = IsOperatorOpen
        bRW = IsReadWriteOpen
        bLU = IsLockUserOpen

        'Get the positions of any open screen
        If bOp Then
            iOpLeft = frmInterfaceUser.Left
            iOpTop = frmInterfaceUser.Top
        End If
        If bRW Then
            iRWLeft = eLock2_frmReadWrite.Left
            iRWTop = eLock2_frmReadWrite.Top
        End If
        If bLU Then
            iLULeft = eLock2_frmLockUser.Left
            iLUTop = eLock2_frmLockUser.Top
        End If

        InitializeMe()

        'Start with no changes
        HasChanges = False
        _changesSaved = False
        cmdApply.Enabled = False
        cmdCancel.Enabled = False
        _changedDsn = False

    End Sub
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        Dim response As Object = Nothing
        ' An empty Dsn skips the prompt. Cancel = 1 keeps the form open, either when Cancel is
        ' chosen or when Yes is chosen and SaveChanges fails; No closes and drops the edits.
        If Not Dsn = "" Then
            'If it is empty string then they selected cancel and should not be prompted
            If (HasChanges) And Not (_changesSaved) Then
                'Determine if the user wants to save the changes
                response = MsgBox6("You have made changes to this screen, but have not saved them.  " & "Would you like to save your changes?", vbExclamation Or vbYesNoCancel, "Unsaved Changes")

                'If chosen yes...
                If response = MsgBoxResult.Yes Then

                    'Poll function to save any changes..
                    'Only close if SaveChanges worked
                    If Not SaveChanges() Then
                        Cancel = 1
                    End If
                ElseIf response = MsgBoxResult.No Then
                    'Close without saving the changes

                ElseIf response = MsgBoxResult.Cancel Then
                    'Cancel termination of this form
                    Cancel = 1
                End If
            End If
        End If
        If Cancel = 0 Then OptionsOpen = False
    End Sub
    Private Sub Form_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub

    Private Sub optAmerican_Click() Handles optAmerican.Click
        DoChangesMade()
    End Sub

    Private Sub optEuropean_Click() Handles optEuropean.Click
        DoChangesMade()
    End Sub

    Private Sub optAMPM_Click() Handles optAMPM.Click
        DoChangesMade()
    End Sub

    Private Sub opt24Hr_Click() Handles opt24Hr.Click
        DoChangesMade()
    End Sub
    Private Sub cmdPWcorrect_Click() Handles cmdPWcorrect.Click
        Dim sNewPW As String
        ' The trimmed input is encoded with encodeString and stored against the prefixed name of
        ' the selected entry. Blank or whitespace-only input is refused, and this handler does not
        ' mark the dialog dirty.
        sNewPW = LockView.Helpers.FormHelper.ModalInput("Enter your corrected password for the database" & vbCrLf & "defined in DSN '" & cmbDSNs.Text & "'", "")
        sNewPW = Trim(sNewPW)
        If Not sNewPW = "" Then
            clsSysParamUtil.SetDatabasePassword("LockView5-" & cmbDSNs.Text, encodeString(sNewPW))
        Else
            ModalMsgInfo("Empty password not saved")
        End If
    End Sub
    Function SaveChanges() As Boolean

        ' Returns True only when every step completes. Any exception, including the empty Dsn
        ' check, is shown and returns False, and Finally always clears bKillAllTimers.
        Try
            'Determine if it is possible to exchange the DSN
            'If so, set the DSN
            If (_changedDsn) And (Not Mid(Dsn, 11) = cmbDSNs.Text) Then

                ' bKillAllTimers stays True through the switch. frmLogin gets the target as "DSN"
                ' plus the combo text in its Tag and runs modally before ApprovedDsn is checked.
                bKillAllTimers = True
                frmLogin.Tag = "DSN" & cmbDSNs.Text
                frmLogin.Show(1, Nothing)

                'If new db is approved...
                If ApprovedDsn Then
                    'Close all tables...
                    Unload6(eLock2_frmLockUser)
                    Unload6(eLock2_frmReadWrite)
                    Unload6(frmInterfaceUser)
                    i = 0
                    ' Polls every 100 ms for at most 30 rounds, about 3 seconds, for the three
                    ' screens to close before frmMain reconfigures. It carries on even if one is
                    ' still open.
                    Do While (IsReadWriteOpen Or IsLockUserOpen Or IsOperatorOpen) And i < 30
                        Threading.Thread.Sleep(100)
                        i += 1
                    Loop


                    'Reconfigure thread
                    frmMain.ConfigureMe()

                End If

                'Determine if db was changed.....
                If Dsn = "" Then
                    ' An empty Dsn raises here so the catch returns False, and the callers then
                    ' close the dialog.
                    Throw New Exception("Empty DSN.")
                End If

                'Set Combo Box Index
                For i = 0 To cmbDSNs.ListCount - 1
                    If cmbDSNs.Items.Item(i).ToString = Mid(Dsn, 11) Then
                        cmbDSNs.ListIndex = i
                    End If
                Next

                'Set the db change flag
                _changedDsn = False
                bKillAllTimers = False
            End If


            If optWizard.Value = True Then
                clsSysParamUtil.SetRegistry("Wizard Mode", "True")
            Else
                clsSysParamUtil.SetRegistry("Wizard Mode", "False")
            End If

            ' The costly work runs only on a real state change. Enabling stores the flag,
            ' reassesses red flags and lists violators; disabling stores the flag and clears
            ' violators. Button visibility follows the checkbox either way.
            If chkUniqueDual.Checked Then
                If Not IsUniqueDual Then
                    IsUniqueDual = True
                    SettingsHelper.DbSet("UniqueDual", "True")
                    modRedFlag.ReassessRedFlags("")
                    modRedFlag.DisplayUniqueDualViolators(True)
                End If
                cmdUniqueDual.Visible = True
            Else
                If IsUniqueDual Then
                    IsUniqueDual = False
                    SettingsHelper.DbSet("UniqueDual", "False")
                    modRedFlag.ClearUniqueDualViolators()
                End If
                cmdUniqueDual.Visible = False
            End If

            ' Same zero fallback as InitializeMe, so an empty box is saved as 5.
            If Val(txtMaxConn.Text) = 0 Then
                txtMaxConn.Text = "5"
            End If
            SettingsHelper.DbSet("MaxConn", Val(txtMaxConn.Text))

            SetDateDisplayFormat(optAmerican.Checked)
            SetTimeDisplayFormat(optAMPM.Checked)

            If chkNotifyUnsynced.Checked = True Then
                clsSysParamUtil.SetRegistry("NotifyUnsync", "True")
                bNotifyUnsync = True
            Else
                clsSysParamUtil.SetRegistry("NotifyUnsync", "False")
                bNotifyUnsync = False
            End If

            If chkAutoRefresh.Checked = True Then
                clsSysParamUtil.SetRegistry("AutoRefresh", "True")
                bAutoRefreshOn = True
            Else
                clsSysParamUtil.SetRegistry("AutoRefresh", "False")
                bAutoRefreshOn = False
            End If
            ' The read/write tab is refreshed and the dirty state cleared only after every setting
            ' has been written.
            RefreshFrmRwTab("2")
            HasChanges = False
            _changesSaved = True
            Me.cmdApply.Enabled = False
            Me.cmdCancel.Enabled = False
            SaveChanges = True
        Catch ex As Exception
            ModalMsgError(ex)
            SaveChanges = False
        Finally
            bKillAllTimers = False
        End Try

    End Function

    Private Sub optManual_Click() Handles optManual.Click
        DoChangesMade()
    End Sub

    Private Sub optWizard_Click() Handles optWizard.Click
        DoChangesMade()
    End Sub

    Private Sub txtMaxConn_KeyPress(ByRef KeyAscii As Short) Handles txtMaxConn.KeyPress

        ' AscIsNumeric rejects some keys, and those are swallowed by zeroing KeyAscii. An accepted
        ' key calls DoChangesMade only while Apply is disabled, that is, on the first edit since
        ' the last load or save.
        If AscIsNumeric(KeyAscii) Then
            If cmdApply.Enabled = False Then DoChangesMade()
        Else
            KeyAscii = 0
        End If
    End Sub
End Class
