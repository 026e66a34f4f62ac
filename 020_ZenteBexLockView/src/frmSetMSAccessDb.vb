' A dialog that lets the user pick an existing .mdb file, or create one from a template, for the
' DSN type passed in through the form's Tag. Form_Activate derives the description, template name
' and default file name from that type. The Create New handler needs those values, so the Tag must
' be set before the form is shown. Browse and Create only fill txtDatabase. OK then registers the
' ODBC entry and stores the path, and the form closes only when that registration succeeds.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Friend Class frmSetMSAccessDb

    ''' <summary>
    ''' These four fields are filled only in Form_Activate, so they are empty until the form has
    ''' been activated once.
    ''' </summary>
    Private _description As String
    Private _mdbFilenameDefault As String
    Private _mdbTemplate As String
    Private _type As DsnType

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        'This call is required by the designer.
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdBrowse1_Click() Handles cmdBrowse1.Click
        On Error GoTo cmdBrowse1_Click_Error

        CommonDialog1.DialogTitle = "Open Database File..."
        CommonDialog1.Filter = "Database Files (*.mdb)|*.mdb|All Files (*.*)|*.*"
        CommonDialog1.ShowOpen()
        txtDatabase.Text = CommonDialog1.FileName

        Return

cmdBrowse1_Click_Error:
        ' Error 32755 ends the handler silently and leaves txtDatabase unchanged, and any other
        ' error is shown to the user.
        If Err.Number <> 32755 Then 'cancel was selected
            VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.Exclamation, "Error while opening file")
        End If
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click

        ' The DSN name comes from the type. On failure the form stays open so the path can be
        ' corrected, and nothing is stored.
        If CreateAccessODBC(GetDsnName(_type), txtDatabase.Text) Then
            StoreDsnPath(_type, txtDatabase.Text)
            Close()
        Else
            FormHelper.ModalMsgInfo("Double-check the file path and ensure you have proper rights to create ODBC entries.")
        End If

    End Sub

    Private Sub CreateNewDb_Click() Handles cmdCreateNew.Click
        On Error GoTo CreateNewDb_Click_Error

        Dim strName As String = ""
' This label is the retry point: declining to overwrite jumps back here and shows the dialog
' again.
CreateNewDb:
        CommonDialog1.DialogTitle = "Create New " & _description & " Database"
        CommonDialog1.Filter = "Database Files (*.mdb)|*.mdb|All Files (*.*)|*.*"
        CommonDialog1.FileName = _mdbFilenameDefault
        ' This replaces the filter set just above, so only *.mdb files are offered.
        CommonDialog1.Filter = "Database Files (*.mdb)|*.mdb"
        CommonDialog1.ShowOpen()
        strName = CommonDialog1.FileName

        If CType(VB6Methods.CreateObject6("Scripting.FileSystemObject", ""), VB6FileSystemObject).FileExists(strName) Then
            ' 48 Or 4 Or 256 asks for an exclamation icon and Yes/No buttons with No as the
            ' default, so only an explicit Yes goes on to overwrite.
            If VB6Methods.MsgBox6("The selected file already exists. Would you like to overwrite this file?", 48 Or 4 Or 256) <> MsgBoxResult.Yes Then
                GoTo CreateNewDb
            End If
            ' The existing file is deleted first, and then the template is copied from the
            ' application folder under the chosen name.
            Kill(strName)
            FileCopy(GetAppPath() & "\" & _mdbTemplate, strName)
            GoTo CreateNewDb_Continue
        End If

        FileCopy(GetAppPath() & "\" & _mdbTemplate, strName)

CreateNewDb_Continue:
        ' The overwrite and new-file paths both arrive here.
        txtDatabase.Text = strName
        VB6Methods.MsgBox6("New " & _description & " Database created successfully.", MsgBoxStyle.Information, "Success")

        Return

CreateNewDb_Click_Error:
        If Err.Number <> 32755 Then 'cancel was selected
            VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)
        End If
    End Sub

    ''' <summary>
    ''' Activate can run more than once, so these values are recomputed from the Tag each time the
    ''' form becomes active.
    ''' </summary>
    Private Sub Form_Activate() Handles MyBase.Activate
        'retrieve pre-selected DB type via code, and handle UI (labels, buttons, default filename, etc)
        _type = CType(Me.Tag, DsnType)

        _description = GetDsnDescription(_type)
        _mdbTemplate = GetMdbTemplateName(_type)

        'replace all slashes with dash, ignore time
        _mdbFilenameDefault = _description & StrHelper.Replace(ShowDate(Today, False, False), "/", "-") & ".mdb"

        'make UI adjustments based on selected DB type
        lblDBType.Text = _description & " DB:"
        ' An empty template name means there is nothing to copy, so creating a new database is
        ' hidden for that type.
        If _mdbTemplate = "" Then cmdCreateNew.Visible = False

    End Sub

    ''' <summary>
    ''' Both Cancel and a successful OK call Close, so every exit passes through this unload.
    ''' </summary>
    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        VB6Methods.Unload6(Me)
    End Sub


End Class
