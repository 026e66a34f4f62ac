Imports System.ComponentModel
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports EvveRex
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Helpers.FormHelper
Imports ZenteBex.LockView.Services

Partial Friend Class frmLogin
    Inherits VB6Form

#Region "Variables"
    Private _prevDsn As String = ""
    Private _dsnConnectAttempted As Boolean = False
    Public ReadOnly Lss As LockServService = LockServService.Instance
    Public lblLabels As VB6ControlArray(Of VB6Label)
#End Region

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        ObjectIsInitializing = True
        InitializeComponent()
        lblLabels = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblLabels_001, lblLabels_000})
        ObjectIsInitializing = False
    End Sub

    Private Sub cmbDSNs_Click() Handles cmbDSNs.Click
        lblLoginDB.Caption = "Log in to: " & cmbDSNs.Text
        ' Dropdown items hold names without the prefix, so the prefix is added back here.
        Dsn = "LockView5-" & cmbDSNs.SelectedItem.ToString()
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        TopMost = False
        Close()
    End Sub

    Private Sub EnableMe(Optional ByVal enable As Boolean = True)
        cmdOK.Enabled = enable
        cmdCancel.Enabled = enable
        cmbDSNs.Enabled = enable
        txtUserName.Enabled = enable
        txtPassword.Enabled = enable
    End Sub

    Private Function SafeToChange() As Boolean
        'are any of the locks connected?
        If IsMainOpen AndAlso LockIsConnected("", True) Then Return False
        Return True
    End Function

    Private Sub cmdOK_Click() Handles cmdOK.Click
        Dim IsValidUser As Boolean
        Dim strPassword As String = ""
        Dim strOper As String = ""
        Dim strSQL = ""
        Try
            TopMost = False

            If SafeToChange() Then
                EnableMe(False)
                Cursor = Cursors.WaitCursor

                ' The ini file is written before connecting. On failure, FormUnload writes the
                ' previous DSN back.
                _dsnConnectAttempted = True
                SetIni("DSN", Dsn)
                If ConnectToNewDsn(Dsn) Then

                    'is the DB current?
                    Dim DbVerified = DbVerifiedCurrent()

                    If txtPassword.Text <> "" And txtUserName.Text <> "" Then
                        ' Single quotes in the typed name are doubled so the name stays inside the
                        ' SQL string literal, e.g. O'Neil is sent as O''Neil.
                        strSQL = $"SELECT * FROM InterfaceUsers WHERE UserName = '{txtUserName.Text.Replace("'", "''")}'"
                        Using rs = db.ExecuteQuery(strSQL)
                            If Not rs.EOF Then
                                IsValidUser = True
                                ' If several rows share the name, only the first row's password
                                ' and Acl are used.
                                strPassword = rs.Fields("Password").Value
                                strOper = rs.Fields("Username").Value
                                lacl = rs.Fields("Acl").Value
                            End If
                        End Using
                        If IsValidUser Then
                            If CheckCrypt(txtPassword.Text, strPassword) Then
                                ' The BCP ini flag set to "True" lets the login proceed even when
                                ' the database was not verified current.
                                If GetIni("BCP", "False") = "True" OrElse DbVerified Then

                                    OperatorName = strOper
                                    ' ApprovedDsn must be True before Close, or FormUnload would
                                    ' reconnect to the previous DSN.
                                    ApprovedDsn = True

                                    'open the main log form
                                    If IsMainOpen = False Then
                                        If Constant.StartUpgrade = True Then Hide()
                                        frmMain.Show()
                                    Else
                                        RefreshSystemState()
                                    End If
                                    Close()

                                Else
                                    ModalMsgInfo("Database requires modification before we can continue. Lockview will terminate.")
                                    ' With ApprovedDsn False, FormUnload restores the previous
                                    ' DSN. If there is none and Tag is empty, it ends CryptKey
                                    ' instead.
                                    ApprovedDsn = False
                                    Close()
                                End If
                            Else
                                ModalMsgInfo("Invalid username or password, please try again!<br>Note, passwords are case-sensitive.")
                                txtPassword.SetFocus()
                                txtPassword.SelStart = 0
                                txtPassword.SelLength = Len(txtPassword.Text)
                            End If
                        Else

                            ' An unknown user gets the same message as a wrong password. Only the
                            ' field that receives focus differs.
                            ModalMsgInfo("Invalid username or password, please try again!<br>Note, passwords are case-sensitive.")
                            txtUserName.SetFocus()
                            txtUserName.SelStart = 0
                            txtUserName.SelLength = Len(txtUserName.Text)
                        End If
                    Else
                        If txtUserName.Text = "" Then
                            ModalMsgInfo("Username cannot be left blank!")
                            txtUserName.SetFocus()
                        Else
                            ModalMsgInfo("Password cannot be left blank!")
                            txtPassword.SetFocus()
                        End If
                    End If

                End If

            Else
                ModalMsgInfo("You must disconnect locks from the PC before changing database. Lock Is Connected.")
                ApprovedDsn = False
                Close()
            End If
        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            ' This runs on every path, including after Close.
            EnableMe()
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' This function connects to the datasource specified in <c>newDsn</c>. It sets the global <c>db</c> object.
    ''' If that DSN cannot be connected to and no previous DSN is set, it offers to modify or select another DSN.
    ''' </summary>
    Private Function ConnectToNewDsn(newDsn As String) As Boolean
        Try
            If Not SqlDb.SetConnObject(newDsn, db) Then
                'no connection. Cannot login.
                If _prevDsn <> "" Then
                    'do Not connect to the failed dsn.
                    Return False
                Else

                    Dim result = ModalYesNo($"Unable to connect to the database defined in DSN '{newDsn}'.{vbCrLf}{vbCrLf}" &
                                           $"Would you like to modify this DSN or select another DSN from a list?{vbCrLf}{vbCrLf}" &
                                           "Choose 'Yes' to modify or select another; 'No' will terminate LockView.")

                    If (result) = DialogResult.Yes Then
                        'Show parameters window
                        frmDBLocation.Show(1)
                        If bCancel = True Then
                            TerminateLockView()
                        Else
                            'retry
                            Return ConnectToNewDsn(Dsn)
                        End If
                    Else
                        TerminateLockView()
                    End If
                End If
            End If

            Dsn = newDsn
            SetIni("DSN", Dsn)

            UpdateSystemForNewDb()
            Return True
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' This function checks the script level of the current database and reports whether it is current.
    ''' </summary>
    Private Function DbVerifiedCurrent() As Boolean
        'check script level of current db and proceed accordingly.
        If Constant.StartUpgrade = False Then
            If IsAccessDb = False Then
                ' Only non-Access databases are checked. A missing ScriptLevel reads as "500",
                ' which is below 553, so that database is reported as needing an upgrade. A
                ' non-numeric value makes CShort throw, and cmdOK_Click's Catch reports it.
                If CShort(SettingsHelper.DbGet("ScriptLevel", "500")) < MinScriptLevel Then
                    ModalMsgError("The database defined in DSN '" & Dsn & "' requires an upgrade." & vbCrLf & vbCrLf &
                                  "Close Lockview immediately and run the Db Update script" & vbCrLf &
                                  "provided with the install/upgrade package.")
                    Return False
                End If
            End If
            If Not PatchDb.ApplyDbUpdates() Then Return False
            PatchDb.CleanDb()
            ' Only an exact "True" is changed; a missing setting reads as "x" and is left alone.
            If SettingsHelper.DbGet("EFI_Init", "x") = "True" Then _
                SettingsHelper.DbSet("EFI_Init", "Undone")
        End If
        Return True
    End Function

    ''' <summary>
    ''' This method prepares the login screen for displaying. Among other things, it populates the
    ''' dropdown for the DSN selector.
    ''' </summary>
    Private Function PrepLoginDsn() As Boolean
        Dim dsnLoc As String = "" 'Full Path to DSN .UDL

        'StartUpgrade is flagged by the upgrade component. If StartUpgrade has just run, then
        '    something has changed - perhaps the IP address on one of the locks
        '    - so stop the lock service. This will be fired up again when LockView opens.
        If Constant.StartUpgrade = True Then StopLockService()

        bForceExit = False ' The form is not closed by the cancel button
        ApprovedDsn = False ' DSN entry is not yet complete
        _dsnConnectAttempted = False

        Call GetDsnsIntoBox(cmbDSNs)
        ' The previous DSN is saved before Dsn is overwritten from the ini file or Tag. FormUnload
        ' reconnects to it, and ConnectToNewDsn uses it to decide whether to fail quietly or offer
        ' setup.
        _prevDsn = Dsn 'save Previous DSN for reset if needed.

        If Tag = "" Then
            'Retrieve from ini file
            Dsn = GetIni("DSN")

            'hide the DSN box if only one choice
            If cmbDSNs.ListCount > 1 Then
                cmbDSNs.Visible = True
                lblSelectAnother.Visible = True
            Else
                cmbDSNs.Visible = False
            End If
        Else
            cmbDSNs.Visible = False
            If Strings.Left(Tag, 3) = "DSN" Then
                ' The three-letter prefix is dropped and the DSN prefix added, e.g. Tag "DSNMain"
                ' gives "LockView5-Main".
                Dsn = "LockView5-" & Mid(Tag, 4)
            End If
        End If

        'check for a dsn provided in case the registry key is lost
        dsnLoc = UCase(GetDsns())

        ' The match is case-insensitive and by substring, so a name contained in a longer DSN name
        ' also passes.
        If Dsn = "" Or InStr(1, dsnLoc, UCase(Dsn)) = 0 Then
            'no DSN has been selected. Suggest the user set up a DSN
            If ModalYesNo("To continue, you must select or create a data source name (DSN)<br>which describes the database you will use.<br><br>" &
                                   "Would you like to select or create a DSN now?" & "<br><br>" &
                                   "Choose 'Yes' to continue, 'No' to terminate LockView.") = DialogResult.Yes Then
                Call frmDBLocation.Show(1)
                If bCancel = True Then
                    Return False
                End If
                'hide the DSN box if only one choice
                If cmbDSNs.ListCount > 1 Then
                    cmbDSNs.Visible = True
                    lblSelectAnother.Visible = True
                Else
                    cmbDSNs.Visible = False
                End If
            Else
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub FormActivate() Handles Me.Activate
        ' Activate fires each time the form regains focus. This flag makes setup run once per
        ' opening, and FormUnload clears it.
        If IsLoginOpen = True Then Exit Sub
        IsLoginOpen = True

        ' The launch check runs only when the main window is not already open.
        If IsMainOpen = False Then
            If AppLaunch.AppLaunchOk() = False Then
                TerminateLockView()
                Exit Sub
            End If
        End If

        Dim i As Short

        '=== setup dsn prompt if required
        If PrepLoginDsn() = False Then
            TerminateLockView()
            Exit Sub
        End If

        TopMost = True

        '=== select the current DSN in the DSN dropdown
        For i = 0 To cmbDSNs.ListCount - 1 Step 1
            ' Len("LockView5-") is 10, so Mid from 11 leaves the bare name the dropdown holds,
            ' e.g. "LockView5-Main" matches "Main". If nothing matches, ListIndex is left
            ' unchanged.
            If cmbDSNs.Items.Item(i).ToString() = Mid(Dsn, Len("LockView5-") + 1) Then cmbDSNs.ListIndex = i
        Next i
        lblLoginDB.Caption = "Log in to: " & Mid(Dsn, Len("LockView5-") + 1)

        If Debugger.IsAttached OrElse EnvHelper.IsPriralix() Then
            Dim dev = "admin"
            txtUserName.Text = dev
            txtPassword.Text = dev
        Else
            txtUserName.SetFocus()
        End If
    End Sub

    Private Sub FormUnload(ByRef cancel As Short) Handles Me.Unload
        If ApprovedDsn = False Then
            If _prevDsn <> "" Then
                ' This also runs when Cancel closes the form, because ApprovedDsn is still False
                ' then.
                If SqlDb.SetConnObject(_prevDsn, db) = False Then
                    ModalMsgError("We failed to connect to the DSN you selected AND " &
                                      "we failed to re-connect to the original DSN!")
                    Dsn = ""
                Else
                    Dsn = _prevDsn
                    SetIni("DSN", Dsn)
                    If _dsnConnectAttempted Then
                        ModalMsgError("Failed to connect to the DSN you selected;" & vbCrLf &
                                          "Connection to the original DSN was reestablished.")
                    End If
                End If
            Else
                If Tag = "" Then
                    'Stop the CryptKey System
                    Call EndCrypkey()
                End If
            End If
        End If
        IsLoginOpen = False
    End Sub


End Class
