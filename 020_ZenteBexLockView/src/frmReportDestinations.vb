' Maintains the Destination table, where each row is a name with a type of "E" for email or "F"
' for folder and an address. The form has two modes. In browse mode the combo selects a row and
' ShowDest shows it read-only. Add or Edit switches to edit mode through ShowSaveCancel(True) and
' sets _addNew. Save validates the fields, runs an INSERT or an UPDATE, and reloads the combo.
' Test queues a ReportDef row keyed by type letter plus address, and AlreadyTestingDest allows
' only one such test within 30 seconds.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.FileSystemConstants
Imports DorteTia.VB6Library.SelectionFunctions
Imports DorteTia.VB6Library.EnvironmentSupport
Imports DorteTia.VB6Library.Internals

Imports DorteTia.VB6Library.Events
Imports IxlaLix
Imports IxlaLix.Helper
Imports ZenteBex.LockView.Helpers
Imports IxlaLix.Utilities
Imports ZenteBex.LockView.Utility

Friend Class frmReportDestinations
    Inherits VB6Form
    ''' <summary>
    ''' True when edit mode was entered through Add and False through Edit; ValidateForm and
    ''' cmdSave_Click read it to choose the duplicate-name check and INSERT versus UPDATE.
    ''' </summary>
    Dim _addNew As Boolean

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        MyBase.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Doubles each apostrophe so the value can sit inside a single-quoted SQL literal, for example
    ''' O'Neil becomes O''Neil; Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Refills the combo from every Destination row and clears the fields. It then selects the
    ''' entry that matches name, falls back to the first entry, and leaves txtDestName empty when no
    ''' rows exist. Save passes the saved name so a new or renamed entry stays selected.
    ''' </summary>
    Private Sub LoadCmbDest(Optional name As String = "")
        Dim rs As New ADORecordset
        rs.Open("SELECT * FROM Destination",
                db,
                ADOCursorTypeEnum.adOpenStatic,
                ADOLockTypeEnum.adLockReadOnly)

        cmbDestName.Clear()

        ClearForm()

        Do While Not rs.EOF
            cmbDestName.AddItem(rs.Fields("DestName").Value)
            rs.MoveNext()
        Loop

        rs.Close()
        rs = Nothing

        If cmbDestName.ListCount > 0 Then
            If Not SetComboIndexFromStringMatch(cmbDestName, name) Then
                cmbDestName.ListIndex = 0
            End If
            txtDestName.Text = cmbDestName.Text
        Else
            txtDestName.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Loads the row whose DestName equals the combo text. DestType "E" selects the email option,
    ''' and any other value selects the folder option. If no row matches, the fields keep their
    ''' previous contents.
    ''' </summary>
    Private Sub ShowDest()
        Dim rs As New ADORecordset

        rs.Open("SELECT * FROM Destination WHERE DestName='" & SqlText(cmbDestName.Text) & "'",
                db,
                ADOCursorTypeEnum.adOpenStatic,
                ADOLockTypeEnum.adLockReadOnly)

        If Not rs.EOF Then
            If rs.Fields("DestType").Value = "E" Then
                optEmail.Value = True
                lblType.Caption = "eReport by email"
                lblDest.Caption = "Email address:"
            Else
                optFolder.Value = True
                lblType.Caption = "eReport to network folder"
                lblDest.Caption = "Network Path:"
            End If
            txtDest.Text = rs.Fields("DestAddress").Value
        End If

        rs.Close()
        rs = Nothing
    End Sub

    Private Sub cmbDestName_Click() Handles cmbDestName.Click
        txtDestName.Text = cmbDestName.Text
        ShowDest()
    End Sub

    ''' <summary>
    ''' show=True hides the combo, Add/Edit/Delete and Test, and shows the name textbox, the type
    ''' options and Save/Cancel. It also unlocks txtDest and shows Browse only for the folder type.
    ''' show=False reverses all of this. fraDest is disabled while the controls toggle.
    ''' </summary>
    Private Sub ShowSaveCancel(show As Boolean)
        EnableButtons(False)
        fraOpt.Visible = show
        fraType.Visible = Not show
        cmdTest.Visible = Not show
        cmbDestName.Visible = Not show
        txtDestName.Visible = show
        cmdAddDest.Visible = Not show
        cmdEditDest.Visible = Not show
        cmdDeleteDest.Visible = Not show
        cmdSave.Visible = show
        cmdCancel.Visible = show
        txtDest.Locked = Not show
        If optFolder.Value And show Then
            cmdBrowse.Visible = True
        Else
            cmdBrowse.Visible = False
        End If
        EnableButtons(True)

    End Sub

    Private Sub EnableButtons(Optional enable As Boolean = True)
        fraDest.Enabled = enable
    End Sub

    ''' <summary>
    ''' Clears both type options as well as the text, so no type is chosen until the user clicks
    ''' one.
    ''' </summary>
    Private Sub ClearForm()
        txtDestName.Text = ""
        txtDest.Text = ""
        lblDest.Caption = "Destination:"
        optEmail.Value = False
        optFolder.Value = False
        cmdBrowse.Visible = False
    End Sub

    ''' <summary>
    ''' Clearing after entering edit mode makes the new record start blank instead of copying the
    ''' one shown.
    ''' </summary>
    Private Sub cmdAddDest_Click() Handles cmdAddDest.Click
        ShowSaveCancel(True)
        _addNew = True
        ClearForm()
        txtDestName.SetFocus()
    End Sub

    ''' <summary>
    ''' Replaces the typed address with the network share picked in the dialog.
    ''' </summary>
    Private Sub cmdBrowse_Click() Handles cmdBrowse.Click

        Me.txtDest.Text = GetBrowseNetworkShare(Me.hWnd, True, False)
    End Sub

    ''' <summary>
    ''' Discards edits by restoring the name from the combo and reloading the stored row.
    ''' </summary>
    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        ShowSaveCancel(False)
        txtDestName.Text = cmbDestName.Text
        ShowDest()
    End Sub

    ''' <summary>
    ''' Looks up DestID by name and deletes the ReportDestination rows that reference it before the
    ''' Destination row itself. The combo is reloaded on success and on failure, so it matches what
    ''' the database now holds.
    ''' </summary>
    Private Sub cmdDeleteDest_Click() Handles cmdDeleteDest.Click
        If cmbDestName.Text = "" Then
            ModalMsgError("There is no destination to delete!")
            Return
        End If
        If MsgBox6("Click 'OK' to delete this report destination.", vbOKCancel, "OK to Delete " & cmbDestName.Text & "?") = vbOK Then
            Try
                Dim destID As String = GetSqlString("SELECT DestID FROM Destination WHERE DestName='" & SqlText(cmbDestName.Text) & "'")

                ExecuteSqlNonQuery(db, "DELETE FROM ReportDestination WHERE DestID=" & destID)
                ExecuteSqlNonQuery(db, "DELETE FROM Destination WHERE DestID=" & destID)
                LoadCmbDest()
            Catch ex As Exception
                LogThisIDE(ex)
                ModalMsgError(ex)
                LoadCmbDest()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps the shown values for editing; with _addNew False, Save updates the row whose old name
    ''' is still in the combo.
    ''' </summary>
    Private Sub cmdEditDest_Click() Handles cmdEditDest.Click
        If cmbDestName.Text = "" Then
            ModalMsgError("There is no destination to edit!")
            Return
        End If
        ShowSaveCancel(True)
        _addNew = False
        txtDestName.Text = cmbDestName.Text
    End Sub

    Private Sub cmdExit_Click() Handles cmdExit.Click
        Unload6(Me)
    End Sub

    ''' <summary>
    ''' Each failed check throws, and the catch shows the message and returns False. The name must
    ''' be non-empty. When adding or renaming, the name must not already exist; an unchanged name
    ''' skips this check so the row is not counted against itself. Email type needs IsValidEmail,
    ''' and otherwise txtDest must be an existing folder.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        Try
            Dim fso As New VB6FileSystemObject
            If txtDestName.Text = "" Then
                Throw New Exception("Please enter a name for this destination.")
            End If
            If _addNew OrElse txtDestName.Text <> cmbDestName.Text Then
                'if we are adding or changing the dest name, it cannot duplicate an existing
                If GetSqlScalar("SELECT COUNT(DestName) FROM Destination WHERE DestName='" & SqlText(txtDestName.Text) & "'") > 0 Then
                    Throw New Exception("Please change the destination name.")
                End If
            End If
            If optEmail.Value = True Then
                If Not ValidationHelper.IsValidEmail(txtDest.Text) Then
                    Throw New Exception("The destination email is invalid.")
                End If
            Else
                If Not fso.FolderExists(txtDest.Text) Then
                    Throw New Exception("The destination path is invalid.")
                End If
            End If
        Catch ex As Exception
            ModalMsgError(ex.Message)
            Return False
        End Try
        Return True
    End Function

    Private Sub cmdHelp_Click() Handles cmdHelp.Click
        ModalMsgInfo("Having difficulty with eReport delivery?" & vbCrLf & vbCrLf &
                     "Contact support at:" & vbCrLf &
                     "* Northwind Hardware *" & vbCrLf &
                     "phone: 555.010.0100 (Mon-Fri 8am to 5pm US Central)" & vbCrLf &
                     "email: techsupport@vendor.example" & vbCrLf &
                     "web:   www.vendor.example")
    End Sub

    ''' <summary>
    ''' Buttons are disabled during validation and re-enabled on failure, so the user stays in edit
    ''' mode to correct the input. The UPDATE finds the row by the old name in cmbDestName, because
    ''' txtDestName may hold a new one.
    ''' </summary>
    Private Sub cmdSave_Click() Handles cmdSave.Click
        Dim sql As String = ""
        Dim type As String = ""
        Try

            EnableButtons(False)
            If Not ValidateForm() Then
                EnableButtons(True)
                Return
            End If

            Dim dest As String = txtDest.Text

            ' Leaves edit mode before writing, while the option values are still read below.
            ShowSaveCancel(False)

            If optEmail.Value = True Then
                type = "E"
                dest = dest.Replace("'", "''")
            Else
                type = "F"
                dest = dest.Replace("'", "''")
            End If

            If _addNew Then
                sql = $"INSERT INTO Destination (DestName, DestType, DestAddress) VALUES('{SqlText(txtDestName.Text)}','{type}','{dest}')"
            Else
                sql = $"UPDATE Destination SET DestName = '{SqlText(txtDestName.Text)}', DestType='{type}', DestAddress='{dest}' WHERE DestName='{SqlText(cmbDestName.Text)}'"
            End If
            ExecuteSqlNonQuery(db, sql)
            LoadCmbDest(txtDestName.Text)
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a ReportDef row with Notes set to a type letter plus the address and RepTypesFormats
    ''' '99'. The letter is "N" for folder and "E" for email, so folder \\srv\out gives Notes
    ''' "N\\srv\out". Nothing is inserted while a test for the same Notes is pending.
    ''' </summary>
    Private Sub cmdTest_Click() Handles cmdTest.Click
        Try
            Dim direction As String = ""
            Dim notes As String = ""
            Dim reportType As String = ""
            Dim fname As String = ""
            If optFolder.Value Then
                direction = "saved to "
                reportType = "N"
                fname = "DestTest_[unique ID].csv"
            Else
                direction = "emailed to "
                reportType = "E"
                fname = "DestTest.csv"
            End If

            If Not AlreadyTestingDest(reportType & txtDest.Text) Then
                notes = "INSERT INTO ReportDef (Notes, RepTypesFormats) VALUES('" & reportType & SqlText(txtDest.Text) & "','99')"
                ExecuteSqlNonQuery(db, notes)

                ModalMsgInfo("File name '" & fname & "' will be " & direction & txtDest.Text & " within 30 seconds...")
            Else
                ModalMsgInfo("File name '" & fname & "' will be " & direction & txtDest.Text & vbCrLf & "This destination already has a test pending..." & vbCrLf &
                             "The test should complete within 30 seconds, at which time you may try again.")
            End If
        Catch ex As Exception
            ModalMsgError("There was an error trying to set up the test. Please try again." & vbCrLf &
                          ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Reads ReportDef rows whose Notes equals rt, with HowOld holding the seconds since RepDue,
    ''' and checks only the first row. With no row it returns False. With HowOld over 30, that row
    ''' is deleted and it returns False; for example, 45 seconds is deleted. With 0 to 30 seconds it
    ''' returns True.
    ''' </summary>
    Private Function AlreadyTestingDest(rt As String) As Boolean
        Dim rs As New ADORecordset
        rs.Open("SELECT RepID, DATEDIFF(s,RepDue,GETDATE()) as HowOld FROM ReportDef WHERE Notes='" & SqlText(rt) & "'",
                db,
                ADOCursorTypeEnum.adOpenStatic,
                ADOLockTypeEnum.adLockReadOnly)
        If rs.EOF Then
            rs.Close()
            Return False
        End If
        If rs.Fields("HowOld").Value > 30 Then
            ExecuteSqlNonQuery(db, "DELETE FROM ReportDef WHERE RepID=" & rs.Fields("RepID").Value)
            rs.Close()
            Return False
        End If
        rs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Fills the list first so ShowDest has a selected name to look up.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        LoadCmbDest()
        ShowDest()
    End Sub

    ''' <summary>
    ''' Changing the type clears the address. txtDest stays locked unless Save is visible, which
    ''' means edit mode.
    ''' </summary>
    Private Sub optEmail_Click() Handles optEmail.Click
        cmdBrowse.Visible = False
        lblType.Caption = "eReport by email"
        lblDest.Caption = "Email address:"
        txtDest.Text = ""
        txtDest.Locked = Not cmdSave.Visible
    End Sub

    Private Sub optFolder_Click() Handles optFolder.Click
        ' Browse appears only in edit mode.
        cmdBrowse.Visible = cmdSave.Visible
        lblType.Caption = "eReport to network folder"
        lblDest.Caption = "Network Path:"
        txtDest.Text = ""
        txtDest.Locked = Not cmdSave.Visible
    End Sub


    ''' <summary>
    ''' Discards keystrokes that AscIsSQLsafe rejects by setting KeyAscii to 0, but lets the
    ''' apostrophe through, since Save doubles apostrophes in the address.
    ''' </summary>
    Private Sub txtDest_KeyPress(ByRef KeyAscii As Short) Handles txtDest.KeyPress
        If Not AscIsSQLsafe(KeyAscii) AndAlso Chr(KeyAscii) <> "'" Then
            KeyAscii = 0
        End If
    End Sub

    ''' <summary>
    ''' Applies the same filter as txtDest but without the apostrophe exception, so names cannot
    ''' contain one typed from the keyboard.
    ''' </summary>
    Private Sub txtDestName_KeyPress(ByRef KeyAscii As Short) Handles txtDestName.KeyPress
        If Not AscIsSQLsafe(KeyAscii) Then
            KeyAscii = 0
        End If
    End Sub

End Class
