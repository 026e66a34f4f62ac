' Edits the "FwFtp" setting, stored as a comma-joined path, username, encoded password and integer
' allow flag. ShowFtp fills the controls from _ftp via GetFwFtpVals; saving writes the setting and
' refreshes _ftp, which the close check compares against the controls.
Imports DorteTia.VB6Library
Imports ZenteBex.lvupdate.Helpers

Friend Class frmFwFtp

    ''' <summary>
    ''' Indexes 0 to 3 hold path, username, password and allow flag; the unload check reads it.
    ''' </summary>
    Private _ftp() As String

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub cmdResetTo_Click() Handles cmdResetTo.Click

        ' With the setting deleted, ShowFtp reloads whatever GetFwFtpVals returns in its absence.
        SettingsHelper.DbDel("FwFtp")
        Call ShowFtp()

    End Sub

    Private Sub cmdSave_Click() Handles cmdSave.Click

        txtUsername.Text = Trim(txtUsername.Text)
        If txtUsername.Text = "" Then txtPassword.Text = ""
        SettingsHelper.DbSet("FwFtp", txtFtpPath.Text & "," & txtUsername.Text & "," & encodeString(txtPassword.Text) & "," & CStr(CInt(chkAllowFirmware.Value)))
        ' Refreshing _ftp after saving lets the close check see the saved values as unchanged.
        Call GetFwFtpVals(_ftp)

    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        Call ShowFtp()

    End Sub

    Private Sub ShowFtp()

        Call GetFwFtpVals(_ftp)

        txtFtpPath.Text = _ftp(0)
        txtUsername.Text = _ftp(1)
        txtPassword.Text = _ftp(2)
        chkAllowFirmware.Value = CInt(_ftp(3))

    End Sub

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef unloadmode As Short) Handles MyBase.QueryUnload

        If _ftp(0) <> txtFtpPath.Text _
        Or _ftp(1) <> txtUsername.Text _
        Or _ftp(2) <> txtPassword.Text _
        Or CInt(_ftp(3)) <> chkAllowFirmware.Value Then
            If Helpers.FormHelper.ModalYesNo("Do you want to exit now and lose your changes?") <> System.Windows.Forms.DialogResult.Yes Then
                ' A nonzero Cancel keeps the form open.
                Cancel = 1
            End If
        End If

    End Sub

    Private Sub Form_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Unload6(Me)

    End Sub

End Class
