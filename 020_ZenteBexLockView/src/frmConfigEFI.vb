' Lets the user choose, check and store an import folder and a log folder in the settings
' database. On load, the stored values fill the two text boxes and are copied into the
' _importWas/_logWas snapshot. Saving validates the paths, writes both settings, then refreshes
' that snapshot. On unload, the text boxes are compared with the snapshot, and any difference
' prompts Yes/No/Cancel before the unload goes ahead or is cancelled.
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods
Imports ZenteBex.LockView.Helpers.FormHelper
Imports ZenteBex.lvupdate.Helpers

Friend Class frmConfigEFI

    ''' <summary>
    ''' Paths as last loaded or saved; OkToClose compares the text boxes against these to detect
    ''' unsaved edits.
    ''' </summary>
    Private _importWas As String = ""
    Private _logWas As String = ""


#Region " Event Handlers --- Click "
    Private Sub cmdBrowseImport_Click() Handles cmdBrowseImport.Click
        txtImportFolder.Text = GetBrowseNetworkShare(Me.hWnd, True, False)

    End Sub

    Private Sub cmdBrowseLog_Click() Handles cmdBrowseLog.Click
        txtLogFolder.Text = GetBrowseNetworkShare(Me.hWnd, True, False)

    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Unload6(Me)
    End Sub

    Private Sub cmdSave_Click() Handles cmdSave.Click
        If DoSave() Then
            ModalMsg("Success!", Nothing)
        Else
            ModalMsgError("Paths were not saved!")
        End If
    End Sub

#End Region

#Region " Save methods "
    ''' <summary>
    ''' Returns True only when validation passes and both settings are written; any exception is
    ''' logged and turned into False, so the Save button and the close prompt both just see failure.
    ''' </summary>
    Private Function DoSave() As Boolean
        Try
            If Validates() Then
                SavePaths()
                Return True
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
        Return False

    End Function

    Private Sub SavePaths()

        ' save paths in the settings db
        SettingsHelper.DbSet("EFI_ImportFolder", txtImportFolder.Text)
        SettingsHelper.DbSet("EFI_LogFolder", txtLogFolder.Text)

        ' set the textswas fields
        SetTxtWas()
    End Sub

    ''' <summary>
    ''' Each failed check shows its own message and exits with the default False, so only the first
    ''' problem is reported; both folders must exist and must differ as strings.
    ''' </summary>
    Private Function Validates() As Boolean
        Dim fso As New VB6FileSystemObject
        If Not fso.FolderExists(txtImportFolder.Text) Then
            ModalMsgError("The Import Folder path is invalid.")
            txtImportFolder.SetFocus()
            Exit Function
        End If
        If Not fso.FolderExists(txtLogFolder.Text) Then
            ModalMsgError("The Log Folder path is invalid.")
            txtLogFolder.SetFocus()
            Exit Function
        End If
        If txtImportFolder.Text = txtLogFolder.Text Then
            ModalMsgError("The Log Folder cannot be the same as the Import Folder.")
            Exit Function
        End If
        Return True

    End Function
#End Region
#Region " Form Load,  Show and populate paths  "
    Private Sub Form_Load() Handles MyBase.Load
        ShowPaths()
    End Sub

    Private Sub ShowPaths()
        txtImportFolder.Text = SettingsHelper.DbGet("EFI_ImportFolder", "")
        txtLogFolder.Text = SettingsHelper.DbGet("EFI_LogFolder", "")
        SetTxtWas()
    End Sub

    Private Sub SetTxtWas()

        _importWas = txtImportFolder.Text
        _logWas = txtLogFolder.Text
    End Sub
#End Region
#Region " Close time: save before unload? "
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        If Not OkToClose() Then Cancel = 1
    End Sub
    ''' <summary>
    ''' No closes without saving, Cancel keeps the form open, and Yes closes only if DoSave
    ''' succeeds; for example, Yes with a nonexistent log folder shows the error and leaves the form
    ''' open.
    ''' </summary>
    Private Function OkToClose() As Boolean
        Dim rc As Boolean = True
        If (_logWas <> txtLogFolder.Text) Or (_importWas <> txtImportFolder.Text) Then
            Dim resp As DialogResult = ModalYesNoCancel("You have made changes which have not been saved;" & vbCrLf &
                                                        "Do you want to save the changes before you exit?")
            If resp = DialogResult.No Then
                rc = True
            ElseIf resp = DialogResult.Cancel Then
                rc = False
            ElseIf DoSave() Then
                rc = True
            Else
                rc = False
            End If
        End If
        Return rc
    End Function

#End Region
    Private Sub txtImportFolder_KeyPress(ByRef key As Short) Handles txtImportFolder.KeyPress
        ' Keys that AscIsSQLsafe rejects are dropped by setting the key code to 0.
        If Not AscIsSQLsafe(key) Then key = 0

    End Sub

    Private Sub txtLogFolder_KeyPress(ByRef key As Short) Handles txtLogFolder.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0

    End Sub
End Class
