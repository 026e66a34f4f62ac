' Keeps a list of manufacturer admin users in the MfrAdminUsers table, through a single editor
' panel that switches between an idle state and an add or edit state. Update_ListBox rebuilds the
' list from the table on load and after every change. Add and Edit lock the list and buttons and
' open the text boxes, and OK or Cancel return the form to idle. The frame caption records which
' mode OK should save in. bChangedPassword tracks whether the password boxes were typed in since
' the record was loaded.
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.LightODBC

Partial Friend Class frmManufInterfaceUser
	Inherits DorteTia.VB6Library.VB6Form
	'Checks to see if user intends to change their password
	Dim bChangedPassword As Boolean

	Shared Sub New()
		' Runs once before any instance is built, so the support library is initialized before the
		' designer code uses its controls.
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
		Me.ObjectIsInitializing = False
	End Sub

#Region "Event Handlers"

	Private Sub cmdAddUser_Click() Handles cmdAddUser.Click
		' OK checks this caption to choose between INSERT and UPDATE.
		framChangeUser.Caption = "Add User"
		txtUserName.Text = ""
		txtPassword1.Text = ""
		txtPassword2.Text = ""
		lstUsers.Enabled = False
		cmdAddUser.Enabled = False
		cmdEditUser.Enabled = False
		cmdDelUser.Enabled = False
		cmdClose.Enabled = False
		txtUserName.Enabled = True
		txtPassword1.Enabled = True
		txtPassword2.Enabled = True
		cmdOK.Enabled = True
		cmdCancel.Enabled = True
		txtUserName.SetFocus()
	End Sub

	Private Sub cmdCancel_Click() Handles cmdCancel.Click
		' Refreshes the list before the list is re-enabled, so it reflects any rows changed while
		' the form was in edit state.
		Update_ListBox()
		cmdOK.Enabled = False
		cmdCancel.Enabled = False
		txtUserName.Enabled = False
		txtPassword1.Enabled = False
		txtPassword2.Enabled = False
		txtUserName.Text = ""
		txtPassword1.Text = ""
		txtPassword2.Text = ""
		lstUsers.Enabled = True
		cmdAddUser.Enabled = True
		cmdEditUser.Enabled = True
		cmdDelUser.Enabled = True
		cmdClose.Enabled = True
		txtUserName.Enabled = False
	End Sub

	Private Sub cmdClose_Click() Handles cmdClose.Click
		Unload6(Me)
	End Sub

	Private Sub cmdDelUser_Click() Handles cmdDelUser.Click
		If lstUsers.Text = "" Then
			MsgBox6("You must select a user to perform this action.", MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		' Compares the trimmed entry with the logged-in name, ignoring case, so "BOB   " matches
		' "bob".
		If UCase(Trim(lstUsers.Text)) = UCase(sMfrAdminName) Then
			MsgBox6("You are currently logged in as " & sMfrAdminName & "." & vbNewLine & "You can not delete yourself.", MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		If MsgBox6("Are you sure you want to delete this user?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Delete Confirmation") = MsgBoxResult.Yes Then
			' List entries are padded to 14 characters, so the first 14 characters are taken and
			' trimmed to get back the stored name. Single quotes are doubled for the SQL literal.
			db.ExecuteSqlNonQuery("DELETE FROM MfrAdminUsers WHERE UserName = '" & Replace(Trim(Strings.Left(lstUsers.Text, 14)), "'", "''") & "'")
			txtUserName.Text = ""
			txtPassword1.Text = ""
			txtPassword2.Text = ""
		End If
		Update_ListBox()
	End Sub

	Private Sub cmdEditUser_Click() Handles cmdEditUser.Click
		Dim m_Rs As ADORecordset = New ADORecordset
		Dim sqlSentence As String

		bChangedPassword = False
		If lstUsers.Text = "" Then
			MsgBox6("You must select a user to perform this action.", MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		' Any entry whose first five characters read "manuf" in any case can be edited only when
		' the logged-in name is exactly "manuf", ignoring case.
		If UCase(Strings.Left(lstUsers.Text, 5)) = "MANUF" _
				And UCase(sMfrAdminName) <> "MANUF" Then
			MsgBox6("You must be logged in as 'manuf' if you want to edit this account.", MsgBoxStyle.Exclamation)
			Exit Sub
		Else
			sqlSentence = "SELECT * FROM MfrAdminUsers WHERE UserName = '" & Replace(Trim(Strings.Left(lstUsers.Text, 14)), "'", "''") & "'"
			m_Rs.Open(sqlSentence, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
		End If
		' A user deleted elsewhere since the last refresh returns no row. In that case the list is
		' rebuilt and nothing is edited.
		If m_Rs.EOF Then
			m_Rs.Close()
			m_Rs = Nothing
			MsgBox6("The selected user no longer exists.", MsgBoxStyle.Exclamation)
			Update_ListBox()
			Exit Sub
		End If
		framChangeUser.Caption = "Edit User"
		lstUsers.Enabled = False
		cmdAddUser.Enabled = False
		cmdEditUser.Enabled = False
		cmdDelUser.Enabled = False
		cmdClose.Enabled = False
		txtUserName.Enabled = False
		txtPassword1.Enabled = True
		txtPassword2.Enabled = True
		cmdOK.Enabled = True
		cmdCancel.Enabled = True
		' The password boxes receive the stored value, which is the encrypted form written by OK.
		txtUserName.Text = m_Rs.Fields("UserName").Value
		txtPassword1.Text = m_Rs.Fields("Password").Value
		txtPassword2.Text = m_Rs.Fields("Password").Value
		' Loading the boxes above raises their Change events and sets the flag again. Clearing it
		' here means an unedited password is not encrypted a second time.
		bChangedPassword = False
		txtPassword1.SetFocus()
		m_Rs.Close()
		m_Rs = Nothing
	End Sub

	Private Sub cmdOK_Click() Handles cmdOK.Click
		Dim cmdSqlCmd As String
		cmdSqlCmd = ""

		If Len6(txtPassword1.Text) < 4 And Len6(txtPassword2.Text) < 4 Then
			MsgBox6("Password must be at least 4 characters.  Please enter a valid password and try again.", MsgBoxStyle.Exclamation)
			txtPassword1.Text = ""
			txtPassword2.Text = ""
			txtPassword1.SetFocus()
			Exit Sub
		End If
		If InStr(1, txtUserName.Text, "'") <> 0 _
				Or InStr(1, txtUserName.Text, """") <> 0 Then
			MsgBox6("The username may not contain quote marks.", MsgBoxStyle.Exclamation)
			txtUserName.SetFocus()
			Exit Sub
		End If
		If txtPassword1.Text <> txtPassword2.Text Then
			MsgBox6("Passwords do not match.  Please enter the passwords again.", MsgBoxStyle.Exclamation)
			txtPassword1.Text = ""
			txtPassword2.Text = ""
			txtPassword1.SetFocus()
			Exit Sub
		End If
		' The caption is "Add User" only when it was set by cmdAddUser. Edit and a list click both
		' set "Edit User".
		If framChangeUser.Caption = "Add User" Then
			' The duplicate check counts existing rows with this name before inserting.
			cmdSqlCmd = "SELECT COUNT(*) FROM MfrAdminUsers WHERE Username = '" & txtUserName.Text & "'"
			If Utility.GetSqlScalar(cmdSqlCmd) > 0 Then
				MsgBox6("That username is in use, Please enter a different Username.", MsgBoxStyle.Exclamation, "Duplicate")
			Else
				Dim colList, valList As String
				colList = "" : valList = ""
				SqlDb.AddColValForInsertUpdate("Username", txtUserName.Text, True, colList, valList)
				SqlDb.AddColValForInsertUpdate("Password", modCrypt.NewCrypt(txtPassword1.Text), True, colList, valList)
				' These two columns take the current time when the row is created.
				SqlDb.AddColValForInsertUpdate("CreateDateTime", Now, True, colList, valList, False)
				SqlDb.AddColValForInsertUpdate("ModifyDateTime", Now, True, colList, valList, False)
				SqlDb.AddColValForInsertUpdate("ModifyUser", sMfrAdminName, True, colList, valList)
				cmdSqlCmd = String.Format("INSERT INTO MfrAdminUsers ({0}) VALUES({1})", colList, valList)
				db.ExecuteSqlNonQuery(cmdSqlCmd)
			End If
		Else
			Dim set_ As String = ""
			If bChangedPassword Then
				' The trailing comma joins onto the ModifyDateTime clause that always follows.
				set_ = String.Format("Password ='{0}',", Replace(modCrypt.NewCrypt(txtPassword1.Text), "'", "''"))
			End If
			set_ += String.Format("ModifyDateTime='{0}', ModifyUser='{1}'", Now, Replace(sMfrAdminName, "'", "''"))
			cmdSqlCmd = String.Format("UPDATE MfrAdminUsers SET {0} WHERE UserName='{1}'", set_, Replace(txtUserName.Text, "'", "''"))
			db.ExecuteSqlNonQuery(cmdSqlCmd)
		End If
		' A duplicate name also reaches this point, so the entries are cleared and the form
		' returns to idle.
		bChangedPassword = False
		Update_ListBox()
		cmdOK.Enabled = False
		cmdCancel.Enabled = False
		txtUserName.Enabled = False
		txtPassword1.Enabled = False
		txtPassword2.Enabled = False
		txtUserName.Text = ""
		txtPassword1.Text = ""
		txtPassword2.Text = ""
		lstUsers.Enabled = True
		cmdAddUser.Enabled = True
		cmdEditUser.Enabled = True
		cmdDelUser.Enabled = True
		cmdClose.Enabled = True
		txtUserName.Enabled = False
	End Sub

	Private Sub cmdPrint_Click() Handles cmdPrint.Click
		PrintClient(Me)
	End Sub

	Private Sub Form_Load() Handles MyBase.Load
		Update_ListBox()
	End Sub

	Sub Update_ListBox()
		Dim prtString As String
		Dim m_Rs As ADORecordset = New ADORecordset
		Dim sqlSentence As String

		prtString = ""
		lstUsers.Clear()
		sqlSentence = "SELECT * FROM MfrAdminUsers"
		' Reads every row without ORDER BY, so entries appear in the order the database returns
		' them.
		m_Rs.Open(sqlSentence, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
		With m_Rs
			Do While Not m_Rs.EOF
				' Pads each name to a width of 14, which is the width the selection handlers cut
				' back to.
				prtString = PadString(m_Rs.Fields("Username").Value, 14, " ", 1)
				lstUsers.AddItem(prtString)
				m_Rs.MoveNext()
			Loop
		End With
		m_Rs.Close()
		m_Rs = Nothing
	End Sub

	''' <summary>
	''' Selecting a row fills the boxes for display only. They stay disabled until Edit is pressed.
	''' </summary>
	Private Sub lstUsers_Click() Handles lstUsers.Click
		Dim m_Rs As ADORecordset = New ADORecordset
		Dim sqlSentence As String

		sqlSentence = "SELECT * FROM MfrAdminUsers WHERE UserName = '" & Replace(Trim(Strings.Left(lstUsers.Text, 14)), "'", "''") & "'"
		m_Rs.Open(sqlSentence, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
		With m_Rs
			If m_Rs.RecordCount > 0 Then
				framChangeUser.Caption = "Edit User"
				txtUserName.Text = m_Rs.Fields("UserName").Value
				txtPassword1.Text = m_Rs.Fields("Password").Value
				txtPassword2.Text = m_Rs.Fields("Password").Value
			End If
		End With
		m_Rs.Close()
		m_Rs = Nothing
	End Sub

	Private Sub lstUsers_DblClick() Handles lstUsers.DblClick
		If lstUsers.Text <> "" Then
			' Double-clicking a non-empty entry goes through the same checks as the Edit button.
			cmdEditUser_Click()
		End If
	End Sub

	Private Sub Form_Resize() Handles MyBase.Resize
		' Errors are ignored here so that setting the size during minimize or maximize changes
		' does not stop the form.
		On Error Resume Next
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
			' In the normal window state the size is pinned to these values, so the user cannot
			' resize the form.
			Me.Width = 9690
			Me.Height = 4305
		End If
	End Sub

	Private Sub txtPassword1_Change() Handles txtPassword1.Change
		' Setting Text in code also raises Change, which is why cmdEditUser clears this flag after
		' loading a record.
		bChangedPassword = True
	End Sub

	Private Sub txtPassword2_Change() Handles txtPassword2.Change
		bChangedPassword = True
	End Sub

#End Region

End Class
