' Maintains the InterfaceUsers table through a list of user names and an add/edit panel.
' Update_ListBox fills lstUsers with each Username padded to 14 characters, and the delete, edit
' and list-click handlers take the first 14 characters of the selected text back out before
' querying. The framChangeUser caption holds the form's mode: "Add User" or "Edit User" decides
' what EnableForm clears and enables and whether cmdOK inserts or updates. _changedPassword, set
' by the password boxes' Change events, decides whether cmdOK writes a newly encrypted password.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library.VB6Methods

Friend Class frmInterfaceUser
    Public Const Admin As String = "Admin"
    ''' <summary>
    ''' Cleared at the start of cmdEditUser, again after it loads the stored password into the
    ''' boxes, and after cmdOK, so loading a record alone never counts as a password change.
    ''' </summary>
    Private _changedPassword As Boolean

    Private Sub cmdAddUser_Click() Handles cmdAddUser.Click
        ' The caption must be set before EnableForm, which reads it to blank the three text boxes
        ' and enable the username box.
        LookUpEdit1.EditValue = 0
        framChangeUser.Caption = "Add User"
        EnableForm()
        txtUserName.SetFocus()
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        ' Returns to browse mode by reloading the list and disabling the panel; the caption is
        ' left unchanged.
        Call Update_ListBox()
        Call EnableForm(False)
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdDelUser_Click() Handles cmdDelUser.Click

        If lstUsers.Text = "" Then
            Helpers.FormHelper.ModalMsgError("You must select a user to perform this action.")
        ElseIf UCase$(Trim$(Strings.Left(lstUsers.Text, 14))) = Admin.ToUpper() And UCase$(OperatorName) <> Admin.ToUpper() Then
            Helpers.FormHelper.ModalMsgError("You must be logged in as Admin if you want to delete the Admin account.")
        ElseIf UCase$(Trim$(lstUsers.Text)) = UCase$(OperatorName) Then
            Helpers.FormHelper.ModalMsgError("You are currently logged in as " & OperatorName & "." & vbNewLine & "You can not delete yourself.")
        ElseIf MsgBox6("Are you sure you want to delete this user?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Delete Confirmation") = MsgBoxResult.Yes Then
            ' Single quotes in the name are doubled so the value stays inside the SQL string
            ' literal.
            db.ExecuteSqlNonQuery("DELETE FROM InterfaceUsers WHERE UserName = '" & Replace(Trim$(Strings.Left(lstUsers.Text, 14)), "'", "''") & "'")
            txtUserName.Text = ""
            txtPassword1.Text = ""
            txtPassword2.Text = ""
        End If

        ' Runs on every branch, including refusals and a No answer.
        Call Update_ListBox()

    End Sub

    Private Sub cmdEditUser_Click() Handles cmdEditUser.Click

        Dim rsInterfaceUsers As New DorteTia.LightODBC.ADORecordset


        _changedPassword = False

        With lstUsers

            If .Text = "" Then
                Helpers.FormHelper.ModalMsgError("You must select a user to perform this action.")
                Exit Sub
            End If

            ' Unlike cmdDelUser, this tests only the first five characters, so any name starting
            ' with "Admin" in any case, e.g. "Administrator", also needs the Admin operator.
            If UCase$(Strings.Left(.Text, 5)) = Admin.ToUpper() And UCase$(OperatorName) <> Admin.ToUpper() Then
                Helpers.FormHelper.ModalMsgError("You must be logged in as Admin if you want to edit the Admin account.")
                Exit Sub
            End If

            ' With zero rows the panel stays disabled and nothing is shown.
            rsInterfaceUsers.Open("SELECT * FROM InterfaceUsers WHERE UserName = '" & Replace(Trim$(Strings.Left(.Text, 14)), "'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)

            With rsInterfaceUsers
                If .RecordCount > 0 Then
                    framChangeUser.Caption = "Edit User"
                    ' For names not starting with Admin the lookup is reset before the stored Acl
                    ' is loaded below.
                    If UCase$(Strings.Left(lstUsers.Text, 5)) <> Admin.ToUpper() Then LookUpEdit1.EditValue = False

                    txtPassword1.SetFocus()
                    txtUserName.Text = .Fields("Username").Value
                    txtPassword1.Text = .Fields("Password").Value
                    txtPassword2.Text = .Fields("Password").Value
                    ' Filling the password boxes above raised their Change events and set the
                    ' flag; resetting it here keeps an unedited password from being encrypted
                    ' again on OK.
                    _changedPassword = False
                    ' The stored Acl matches the lookup's ValueMember "Id" set in Form_Load.
                    LookUpEdit1.EditValue = .Fields("Acl").Value

                    ' The caption is now "Edit User", so EnableForm keeps the loaded text and
                    ' locks the username box.
                    Call EnableForm()
                End If
            End With

            rsInterfaceUsers.Close()
            rsInterfaceUsers = Nothing

        End With

    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click

        Dim strPassword As String = ""
        Dim strSQL As String = ""
        Dim acl As Object

        ' Fails only when both boxes are shorter than 4; e.g. "abcd" and "ab" pass here and are
        ' then caught by the mismatch check below.
        If Len6(txtPassword1.Text) < 4 And Len6(txtPassword2.Text) < 4 Then
            Helpers.FormHelper.ModalMsgError("Password must be at least 4 characters.  Please enter a valid password and try again.")
            txtPassword1.Text = ""
            txtPassword2.Text = ""
            txtPassword1.SetFocus()
            Exit Sub
        End If

        ' Chr(34) is the double quote.
        If InStr(1, txtUserName.Text, "'") <> 0 Or InStr(1, txtUserName.Text, Chr(34)) <> 0 Then
            Helpers.FormHelper.ModalMsgError("The username may not contain quote marks.")
            txtUserName.SetFocus()
            Exit Sub
        End If

        If txtPassword1.Text <> txtPassword2.Text Then
            Helpers.FormHelper.ModalMsgError("Passwords do not match. Please enter the passwords again.")
            txtPassword1.Text = ""
            txtPassword2.Text = ""
            txtPassword1.SetFocus()
            Exit Sub
        End If

        If framChangeUser.Caption = "Add User" Then

            ' Checked only in Add mode; in Edit mode the username box is disabled, so the name is
            ' the stored one.
            If Utility.GetSqlScalar("SELECT COUNT(*) FROM InterfaceUsers WHERE Username ='" & Replace(txtUserName.Text, "'", "''") & "'") > 0 Then
                Helpers.FormHelper.ModalMsgError("That username is already in use. Please use a different username.")
                txtUserName.Text = ""
                txtUserName.SetFocus()
                Exit Sub
            End If
        End If

        ' Placed into the SQL without quotes as the Id chosen in the lookup.
        acl = LookUpEdit1.EditValue

        If framChangeUser.Caption = "Add User" Then

            ' {3} fills both ModifyDateTime and CreateDateTime with the same SqlDb.TIMEFUNCTION
            ' expression; the password is stored as the NewCrypt output with quotes doubled.
            strSQL = String.Format("INSERT INTO InterfaceUsers (Username, Password, Acl, ModifyDateTime, CreateDateTime, ModifyUser) VALUES('{0}','{1}',{2},{3},{3},'{4}')", Replace(txtUserName.Text, "'", "''"), Replace(ZenteBex.LockView.modCrypt.NewCrypt(txtPassword1.Text), "'", "''"), acl, SqlDb.TIMEFUNCTION, Replace(OperatorName, "'", "''"))

        Else

            If _changedPassword Then
                ' The trailing comma and space join this to the Acl assignment; when empty, SET
                ' starts directly with Acl.
                strPassword = String.Format("Password = '{0}', ", Replace(ZenteBex.LockView.modCrypt.NewCrypt(txtPassword1.Text), "'", "''"))
            Else
                strPassword = ""
            End If

            strSQL = String.Format("UPDATE InterfaceUsers SET {0} Acl = {1}, ModifyDateTime = {2}, ModifyUser = '{3}' WHERE Username = '{4}'", strPassword, acl, SqlDb.TIMEFUNCTION, Replace(OperatorName, "'", "''"), Replace(txtUserName.Text, "'", "''"))

        End If

        Try

            ' A failure is only reported, and the panel is still closed and the list reloaded
            ' below.
            db.ExecuteSqlNonQuery(strSQL)

        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex)
        End Try

        _changedPassword = False

        Call EnableForm(False)
        Call Update_ListBox()

    End Sub

    ''' <summary>
    ''' True puts the form in edit mode, disabling the list and browse buttons and enabling the
    ''' password boxes, lookup, OK and Cancel; False reverses each. Text boxes are blanked unless
    ''' the caption is "Edit User".
    ''' </summary>
    Private Sub EnableForm(Optional ByVal bEnable As Boolean = True)

        If framChangeUser.Caption <> "Edit User" Then
            txtUserName.Text = ""
            txtPassword1.Text = ""
            txtPassword2.Text = ""
        End If

        If framChangeUser.Caption = "Add User" Then
            txtUserName.Enabled = True
        Else
            txtUserName.Enabled = False
        End If

        lstUsers.Enabled = Not bEnable
        cmdAddUser.Enabled = Not bEnable
        cmdEditUser.Enabled = Not bEnable
        cmdDelUser.Enabled = Not bEnable
        cmdClose.Enabled = Not bEnable

        txtPassword1.Enabled = bEnable
        txtPassword2.Enabled = bEnable
        LookUpEdit1.Properties.Enabled = bEnable

        cmdOK.Enabled = bEnable
        cmdCancel.Enabled = bEnable

    End Sub
    Private Sub cmdPrint_Click() Handles cmdPrint.Click
        PrintClient(Me)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        ' AclItems supply the Id/Name pairs; the Id column is hidden so only names appear in the
        ' drop-down.
        LookUpEdit1.Properties.DataSource = View.Forms.OperatorEditorForm.AclItems
        LookUpEdit1.Properties.ValueMember = "Id"
        LookUpEdit1.Properties.DisplayMember = "Name"
        LookUpEdit1.Properties.NullText = "Select One"
        LookUpEdit1.Properties.PopulateColumns()
        LookUpEdit1.Properties.Columns(LookUpEdit1.Properties.ValueMember).Visible = False
        LookUpEdit1.Properties.Enabled = False

        ' Set here and cleared in Form_Unload while this form is open.
        IsOperatorOpen = True
        Call Update_ListBox()

        Me.Top = 215
        Me.Left = 215

    End Sub

    Public Sub Update_ListBox()

        Dim rsInterfaceUsers As New DorteTia.LightODBC.ADORecordset
        Dim i As Short
        Dim strBuffer As String = ""

        lstUsers.Clear()

        ' 3 and 1 are the ADO values of adOpenStatic and adLockReadOnly, the cursor and lock the
        ' other queries name explicitly.
        rsInterfaceUsers.Open("SELECT * FROM InterfaceUsers", db, 3, 1, -1)

        If Not rsInterfaceUsers.EOF Then
            With rsInterfaceUsers
                ' Walks the rows by count, moving forward after each add.
                For i = 1 To .RecordCount
                    ' The width 14 matches the 14 characters the other handlers cut back from the
                    ' selected text.
                    strBuffer = PadString(.Fields("Username").Value, 14, " ", 1)
                    lstUsers.AddItem(strBuffer)
                    .MoveNext()
                Next i
            End With
        End If

        rsInterfaceUsers.Close()
        rsInterfaceUsers = Nothing

    End Sub

    Private Sub Form_Unload(ByRef cancel As Short) Handles MyBase.Unload
        IsOperatorOpen = False
    End Sub

    Private Sub lstUsers_Click() Handles lstUsers.Click

        Dim rsInterfaceUsers As DorteTia.LightODBC.ADORecordset

        Try
            rsInterfaceUsers = New DorteTia.LightODBC.ADORecordset
            ' Shows the selected user's stored values without enabling the panel; the "Edit User"
            ' caption set below makes a later EnableForm keep them.
            rsInterfaceUsers.Open("SELECT * FROM InterfaceUsers WHERE UserName = '" & Replace(Trim$(Strings.Left(lstUsers.Text, 14)), "'", "''") & "'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)

            With rsInterfaceUsers

                If Not .EOF Then

                    framChangeUser.Caption = "Edit User"
                    txtUserName.Text = .Fields("Username").Value
                    txtPassword1.Text = .Fields("Password").Value
                    txtPassword2.Text = .Fields("Password").Value
                    LookUpEdit1.EditValue = .Fields("Acl").Value

                End If

            End With

            rsInterfaceUsers.Close()
            rsInterfaceUsers = Nothing

        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex)
        End Try

    End Sub

    Private Sub lstUsers_DblClick() Handles lstUsers.DblClick
        If lstUsers.Text <> "" Then
            ' Takes the same path as the Edit button, including its Admin check.
            Call cmdEditUser_Click()
        End If
    End Sub


    Private Sub txtPassword1_Change() Handles txtPassword1.Change
        ' Any change, typed or assigned in code, sets the flag.
        _changedPassword = True
    End Sub

    Private Sub txtPassword2_Change() Handles txtPassword2.Change
        _changedPassword = True
    End Sub


#Region " Upgrade Support "
    Shared Sub New()
        ' Runs once before the first instance is created.
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    'This procedure was added by the Upgrade Assistant to support the designer.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.InitializeComponents()
    End Sub

    'This procedure was added by the Upgrade Assistant to support the designer.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        Me.InitializeComponent()
        Me.ObjectIsInitializing = False
    End Sub
#End Region
End Class
