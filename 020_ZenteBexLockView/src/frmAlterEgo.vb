' Lets the user set two service logon accounts, index 0 (frame fraEgoLS, settings key "LSAcct")
' and index 1 (frame fraEgoN, key "NAcct"). Each account is either "Use Default" or a user name,
' domain and password. On first activation both frames are disabled and any saved accounts are
' loaded from settings. OK validates the fields, runs Privilege.exe to write them into the ini
' file in _svcAppPath, then reruns the service executable and saves the settings. _svcAppPath is
' set in Form_Load and read by both the ini edit and the service commands.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate.Helpers

Friend Class frmAlterEgo
	Inherits VB6Form

    ''' <summary>
    ''' Set on the first Activate so that frame setup and loading run only once, even though
    ''' Activate fires on every refocus.
    ''' </summary>
    Private _isActive As Boolean
    ''' <summary>
    ''' Ends with a backslash, so file names are appended directly.
    ''' </summary>
    Private _svcAppPath As String = ""

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        chkDefault = New VB6ControlArray(Of VB6CheckBox)(New VB6CheckBox() {chkDefault_001, chkDefault_000})
        txtPassword = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtPassword_000, txtPassword_001})
        txtUserName = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtUserName_000, txtUserName_001})
        txtDomain = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtDomain_000, txtDomain_001})
        lblLabels = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblLabels_001, lblLabels_000, lblLabels_002, lblLabels_005, lblLabels_004, lblLabels_003})
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Checked disables that index's frame and unchecked enables it; index 0 maps to fraEgoLS and
    ''' any other index to fraEgoN.
    ''' </summary>
    Private Sub chkDefault_Click(ByRef idx As Short)
        If chkDefault(idx).Checked Then
            If idx = 0 Then
                Call EnableMyFrame(Me, fraEgoLS, False, False)
            Else
                Call EnableMyFrame(Me, fraEgoN, False, False)
            End If
        Else
            If idx = 0 Then
                Call EnableMyFrame(Me, fraEgoLS, True, False)
            Else
                Call EnableMyFrame(Me, fraEgoN, True, False)
            End If
        End If
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Trims all six boxes in place, even when validation later fails. A default account has its
    ''' fields blanked, which makes SaveMyKeyVals delete its key. For other accounts, the password
    ''' is checked before the user name, and the domain may stay blank. Account 0 is checked before
    ''' account 1, and the first failure returns False. Example: account 0 is default, and account 1
    ''' has user "svc" with a blank password, so the password error is shown for box 1.
    ''' </summary>
    Private Function ValidateEgos() As Boolean
        Dim i As Short
        Dim rVal As Boolean = False

        For i = 0 To 1
            txtUserName(i).Text = Trim(txtUserName(i).Text)
            txtDomain(i).Text = Trim(txtDomain(i).Text)
            txtPassword(i).Text = Trim(txtPassword(i).Text)

            If chkDefault(i).Checked Then
                txtUserName(i).Text = ""
                txtDomain(i).Text = ""
                txtPassword(i).Text = ""
            Else
                If txtPassword(i).Text = "" Then
                    FormHelper.ModalMsgError("Password cannot be blank." & vbNewLine & vbNewLine & "Either enter a password or check 'Use Default' below.")
                    Call SelectText(txtPassword(i))
                    Exit Function
                ElseIf txtUserName(i).Text = "" Then
                    FormHelper.ModalMsgError("User name cannot be blank." & vbNewLine & vbNewLine & "Either enter a User Name or check 'Use Default' below.")
                    Call SelectText(txtUserName(i))
                    Exit Function
                End If
            End If
        Next i

        rVal = True
        Return rVal
    End Function

    Private Sub cmdHelp_Click() Handles cmdHelp.Click
        Call FormHelper.ModalMsgInfo("The UserName, Domain and Password properties are used to impersonate a user." & vbNewLine & "If UserName, Domain and Password are supplied, then the corresponding process " & vbNewLine & "will be started using the specified user account. The corresponding user account " & vbNewLine & "must have the 'logon as service' privilege. Please note that you won't be able " & vbNewLine & "to see the user interface of any impersonated process." & vbNewLine & vbNewLine & "If using WinNT authentication in your ODBC DSN, these accounts MUST have log in rights to the SQL Server database." & vbNewLine & "The Notifier Account must also have rights to LockView eReport destinations.")
    End Sub

    ''' <summary>
    ''' If validation fails the form stays open; once it passes the form closes whether or not the
    ''' ini edit worked. Settings are saved only after a successful edit.
    ''' </summary>
    Private Sub cmdOK_Click() Handles cmdOK.Click
        If ValidateEgos() Then
            ' Locks the inputs, because SaveMyKeyVals later reads the same Text values that were
            ' passed to the helper.
            Call DisableMe()
            If EditXyntINI() Then
                Call BounceLockService()
                Call SaveMyKeyVals()
            Else
                Call FormHelper.ModalMsgError("Unable to configure service users.")
            End If
            Me.Close()
        End If
    End Sub

    Private Sub DisableMe()
        Dim i As Short

        For i = 0 To 1
            chkDefault(i).Enabled = False
            If i = 0 Then
                Call EnableMyFrame(Me, fraEgoLS, False, False)
            Else
                Call EnableMyFrame(Me, fraEgoN, False, False)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' InitPBar(6) matches the six SetPBar calls below. The Shell calls are not awaited, so fixed
    ''' 1.5-second sleeps give each command time to act. Errors are only logged, and the progress
    ''' bar is always closed.
    ''' </summary>
    Private Sub BounceLockService()
        Try
            Call InitPBar(6, "Applying Changes...")
            Call SetPBar(-91)
            Shell(String.Format("{0}{1}XYNTService.exe{0} -b 0", Chr(34), _svcAppPath), AppWinStyle.MinimizedFocus)
            System.Threading.Thread.Sleep(1500)
            Call SetPBar(-91)

            System.Threading.Thread.Sleep(1500)
            Call SetPBar(-91)

            ' Log processing is halted between the "-b 0" and "-b 1" commands.
            Call New ZenteBex.lvupdate.clsUpdate().HaltLogProcessing()
            Call SetPBar(-91)

            Shell(String.Format("{0}{1}XYNTService.exe{0} -b 1", Chr(34), _svcAppPath), AppWinStyle.MinimizedFocus)
            System.Threading.Thread.Sleep(1500)
            Call SetPBar(-91)

            System.Threading.Thread.Sleep(1500)
            Call SetPBar(-91)
        Catch ex As Exception
            Call LogThisIDE(ex)
        Finally
            Call ClosePBar()
        End Try
    End Sub

    Private Function EditXyntINI() As Boolean
        Dim EDXYNT As Process = Nothing

        Try
            Dim appPath As String = GetAppPath()
            Dim psi As New ProcessStartInfo()

            psi.FileName = appPath & "\Privilege.exe"
            ' The command-line order is user, domain and password for account 0, then the same for
            ' account 1, then the ini path last, each wrapped in quotes. Default accounts pass
            ' empty quoted strings.
            psi.Arguments = String.Format("EditXyntIni {0}{2}{0} {0}{3}{0} {0}{4}{0} {0}{5}{0} {0}{6}{0} {0}{7}{0} {0}{1}{0}", Chr(34), _svcAppPath & "XYNTService.ini", _
                                          txtUserName(0).Text, txtDomain(0).Text, txtPassword(0).Text, txtUserName(1).Text, txtDomain(1).Text, txtPassword(1).Text)
            psi.CreateNoWindow = True
            EDXYNT = Process.Start(psi)

            ' Waits in five-second slices until the helper exits.
            Do
            Loop Until EDXYNT.WaitForExit(5000)

            ' A nonzero exit code is turned into an exception, so it is logged by the same Catch
            ' and the function returns False.
            If EDXYNT.ExitCode <> 0 Then
                Throw New Exception("EditXyntIni process returned: " & CStr(EDXYNT.ExitCode))
            End If

            Return True
        Catch ex As Exception
            Call LogThisIDE(ex)
            Return False
        Finally
            ' EDXYNT stays Nothing if Process.Start threw.
            If EDXYNT IsNot Nothing Then
                EDXYNT.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' A blank user name, which is what a default account has after validation, removes the key.
    ''' Otherwise it stores "user,domain,encoded password"; for example "svc", "CORP" and "pw"
    ''' become "svc,CORP," followed by encodeString("pw").
    ''' </summary>
    Private Sub SaveMyKeyVals()
        Dim i As Short, strKey As String = ""

        For i = 0 To 1
            If i = 0 Then
                strKey = "LSAcct"
            Else
                strKey = "NAcct"
            End If

            If txtUserName(i).Text = "" Then
                SettingsHelper.DbDel(strKey)
            Else
                SettingsHelper.DbSet(strKey, txtUserName(i).Text & "," & txtDomain(i).Text & "," & encodeString(txtPassword(i).Text))
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Reverses SaveMyKeyVals by splitting on commas into three parts. A missing key leaves that
    ''' checkbox and its boxes untouched.
    ''' </summary>
    Private Sub ShowMyKeyVals()
        Dim strVal As String = "", vVals() As String
        Dim strKey As String = ""
        Dim i As Short

        For i = 0 To 1
            If i = 0 Then
                strKey = "LSAcct"
            Else
                strKey = "NAcct"
            End If

            strVal = SettingsHelper.DbGet(strKey, "")
            If strVal <> "" Then
                chkDefault(i).Checked = False
                vVals = VB6Methods.Split6(strVal, ",")
                txtUserName(i).Text = vVals(0)
                txtDomain(i).Text = vVals(1)
                txtPassword(i).Text = decodeString(vVals(2))
            End If
        Next i
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate
        If _isActive = False Then
            Call EnableMyFrame(Me, fraEgoLS, False, False)
            Call EnableMyFrame(Me, fraEgoN, False, False)
            _isActive = True
            Call ShowMyKeyVals()
        End If
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        ' Runs before Activate, so the path is ready before any button can be used.
        _svcAppPath = GetAppPath() & "\LockService\"
        _isActive = False
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Call VB6Methods.Unload6(Me)
    End Sub

    ''' <summary>
    ''' Setting key to 0 discards the keystroke. A comma is refused because it is the field
    ''' separator in saved settings. Any accepted key unchecks "Use Default" for that index.
    ''' </summary>
    Private Sub HandleKeyPress(ByRef key As Short, ByVal idx As Short)
        If AscIsSQLsafe(key) And key <> Asc(",") Then
            chkDefault(idx).Checked = False
        Else
            key = 0
        End If
    End Sub

End Class
