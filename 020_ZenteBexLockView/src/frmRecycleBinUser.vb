' Lists the users marked Deleted = 1 in UserDef and lets the operator inspect, restore or
' permanently delete one, or empty the whole list. UsersRefresh rebuilds the list and clears the
' detail boxes; it runs at load and after each restore or delete. Clicking a list entry fills the
' detail boxes from that user's row, and a timer enables or disables the buttons from the current
' list text. Residual access is read from AccessRights, joined to UserDef or Locks.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Friend Class frmRecycleBinUser

  ''' <summary>
  ''' The shared constructor runs before the first instance is built, so the VB6 library is ready
  ''' before InitializeComponents runs.
  ''' </summary>
  Shared Sub New()
    VisualBasic6_Support.EnsureVB6LibraryInitialization()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponents()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub InitializeComponents()
    MyBase.ObjectIsInitializing = True
    InitializeComponent()
    MyBase.ObjectIsInitializing = False
  End Sub

  Private Sub cmdCloseRB_Click() Handles cmdCloseRB.Click

    Me.Close()

  End Sub

  Private Sub cmdDeleteRB_Click() Handles cmdDeleteRB.Click
    '
    ' **********************************************************************************
    ' Routine:      cmdDeleteRB_Click
    ' Description:  Physically deletes a user from the database
    ' **********************************************************************************

    If (Me.lstUserEditRB.SelectedItem Is Nothing) Then
      Exit Sub
    End If
    Dim sUsername As String
    sUsername = lstUserEditRB.SelectedItem.Value
    ' The list holds only names, so the user ID is looked up from the name before deleting.
    HardDeleteUser(Utility.GetUserIdFromName(sUsername), True, False)
    UsersRefresh()

  End Sub

  Private Sub cmdEmptyRB_Click() Handles cmdEmptyRB.Click

    ' A No answer in OkToProceed stops the bulk delete before any user is removed.
    If Not OkToProceed() Then
      Exit Sub
    End If

    HardDeleteAllUsers()

    UsersRefresh()

  End Sub

  Private Sub cmdRestoreRB_Click() Handles cmdRestoreRB.Click

    Dim rsTmp As New DorteTia.LightODBC.ADORecordset()

    Dim sUsername As String
    If (Me.lstUserEditRB.SelectedItem Is Nothing) Then
      Exit Sub
    End If
    sUsername = lstUserEditRB.SelectedItem.Value
    ' Single quotes are doubled so that a name such as O'Neil becomes O''Neil and stays inside the
    ' SQL literal.
    rsTmp.Open("SELECT Username, DualPin FROM UserDef WHERE UserName = '" & Replace(sUsername, "'", "''") & "'", db)
    ' When no row matches, nothing is restored and no prompt is shown.
    If rsTmp.EOF Then
      rsTmp.Close()
      Exit Sub
    End If

    ' Restore the user
    If (FormHelper.ModalYesNo("Are you sure you want to restore this user?") = DialogResult.Yes) Then

      ' Redisplay the user
      My.Forms.eLock2_frmLockUser.UsersNeedRefresh = True

      ExecuteSqlNonQuery(db, "UPDATE UserDef SET Deleted=0 WHERE Username='" & Replace(sUsername, "'", "''") & "'")

      ' Red-Flag reassessment
      If Not IsNull6(rsTmp.Fields("DualPIN").Value) Then
        ' The buffer is emptied first so only this user's DualPin is reassessed. ReassessRedFlags
        ' is skipped when nothing was added.
        modRedFlag.sDualsToReassess = "" ' ensures an empty buffer.
        AddToDualsToReassess(rsTmp.Fields("DualPIN").Value)
        If modRedFlag.sDualsToReassess <> "" Then
          ReassessRedFlags(modRedFlag.sDualsToReassess)
        End If
      End If

      UsersRefresh()

    End If

    ' The recordset is closed whether the user answered Yes or No.
    rsTmp.Close()

  End Sub

  Private Sub Form_Load() Handles MyBase.Load

    UsersRefresh()
    ' The timer can disable the Empty button later but never re-enables it.
    If Me.lstUserEditRB.ListCount = 0 Then
      Me.cmdEmptyRB.Enabled = False
    End If

    ' The barcode label and box stay visible only on a Dortatro system.
    If Not IsDortaTroSystem Then
      Me.Label20.Visible = False
      Me.txtBarcodeRB.Visible = False
    End If

  End Sub

  Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    Unload6(Me)

  End Sub

  Private Sub lstUserEditRB_Click() Handles lstUserEditRB.Click

    Dim sCodeTmp As String = ""
    Dim rsTmp As New DorteTia.LightODBC.ADORecordset()
    Dim crypt As New ZenteBex.lvCred.clsCrypt()

    ' The lookup uses the list's Text, not SelectedItem.Value as the Restore and Delete handlers
    ' do.
    rsTmp.Open("SELECT * FROM UserDef WHERE UserName = '" & Replace(lstUserEditRB.Text, "'", "''") & "'", db)

    If Not rsTmp.EOF Then
      ' The credential boxes are cleared first so that a code from the previously selected user
      ' does not linger when this user has a different PIN type.
      Me.txtPushbuttonRB.Text = ""
      Me.txtProxCardRB.Text = ""
      Me.txtBarcodeRB.Text = ""
      Me.txtMagstripeRB.Text = ""
      Me.txtCACRB.Text = ""
      With rsTmp
        Me.txtUserNameRB.Text = .Fields("UserName").Value

        If IsNull6(.Fields("Fullname").Value) Then
          Me.txtFullNameRB.Text = ""
        Else
          Me.txtFullNameRB.Text = .Fields("Fullname").Value
        End If

        If IsNull6(.Fields("Company").Value) Then
          Me.txtCompanyRB.Text = ""
        Else
          Me.txtCompanyRB.Text = .Fields("Company").Value
        End If

        ' When PINType or PIN is null, the names stay shown and every credential box stays blank.
        If IsNull6(.Fields("PINType").Value) Or IsNull6(.Fields("PIN").Value) Then
          rsTmp.Close()
          Exit Sub
        End If

        ' display asterisks and only last three digits of the passcode
        sCodeTmp = "*******" & crypt.GetPinLast3(.Fields("PIN").Value)
        ' The PIN type picks the box that gets the masked code. For example, "FD" fills the prox
        ' card box. "BA" shows YES instead of a code, and unlisted types fill no box.
        Select Case (.Fields("PINType").Value)
          Case "EA"
            Me.txtPushbuttonRB.Text = sCodeTmp
          Case "EB"
            Me.txtBarcodeRB.Text = sCodeTmp
          Case "AC", "FC", "FD"
            Me.txtProxCardRB.Text = sCodeTmp
          Case "AB"
            Me.txtMagstripeRB.Text = sCodeTmp
          Case "BA"
            Me.txtCACRB.Text = "YES"
        End Select
      End With
    End If
    rsTmp.Close()

  End Sub

  Private Sub Timer1RB_Timer() Handles Timer1RB.Timer

    ' Restore, Delete and Residual are usable only while the list text is non-empty, checked on
    ' each timer tick.
    If lstUserEditRB.Text = "" Then
      cmdRestoreRB.Enabled = False
      cmdDeleteRB.Enabled = False
      cmdResidual.Enabled = False
    Else
      cmdRestoreRB.Enabled = True
      cmdDeleteRB.Enabled = True
      cmdResidual.Enabled = True
    End If

    If lstUserEditRB.ListCount = 0 Then
      cmdEmptyRB.Enabled = False
    End If

  End Sub

  Private Function OkToProceed() As Boolean

    Dim rsTmp As New DorteTia.LightODBC.ADORecordset()
    Dim iNumResults As Integer = 0
    Dim sSql As String
    Dim sList As String

    ' The function returns True unless residual access exists and the user answers No.
    OkToProceed = True

    ' DISTINCT keeps a deleted user with rights on several locks from appearing more than once.
    sSql = "SELECT DISTINCT LU.Username " & _
           "FROM AccessRights AS AR, UserDef AS LU " & _
           "WHERE AR.UserID = LU.UserID AND LU.Deleted = 1"
    rsTmp = ExecuteQuery(db, sSql)
    iNumResults = rsTmp.RecordCount
    If iNumResults > 0 Then
      ' Past ten users only a count is shown. For example, 12 gives "12 users still have residual
      ' access…". Otherwise each name goes on its own line.
      If iNumResults > 10 Then
        sList = iNumResults.ToString() & " users still have residual access to locks and cannot be deleted until their locks have updated or are deleted."
      Else
        sList = "The following user(s) still have residual access to one or more locks:"
        Do While Not rsTmp.EOF
          sList = sList & Environment.NewLine & rsTmp.Fields("UserName").Value
          rsTmp.MoveNext()
        Loop
        ' {1} is a newline, written twice on each side, so the closing question follows a blank
        ' line.
        sList = String.Format("{0}{1}{1}These users cannot be deleted until their locks have updated or are deleted.{1}{1}", sList, Environment.NewLine)
      End If
      If (FormHelper.ModalYesNo(sList & "Do you wish to continue deleting the other users?") = DialogResult.No) Then
        OkToProceed = False
      End If
    End If
    rsTmp.Close()

  End Function

  Public Sub UsersRefresh()

    Dim rsTmp As New DorteTia.LightODBC.ADORecordset()

    ' The detail boxes are cleared along with the list, so no stale selection details remain.
    lstUserEditRB.Clear()
    txtUserNameRB.Text = ""
    txtFullNameRB.Text = ""
    txtCompanyRB.Text = ""
    txtPushbuttonRB.Text = ""
    txtBarcodeRB.Text = ""
    txtMagstripeRB.Text = ""
    txtProxCardRB.Text = ""
    txtCACRB.Text = ""
    rsTmp.Open("SELECT Username FROM UserDef WHERE Deleted = 1", db)
    Do While Not rsTmp.EOF
      lstUserEditRB.AddItem(rsTmp.Fields("UserName").Value)
      rsTmp.MoveNext()
    Loop
    rsTmp.Close()

  End Sub

  Private Sub cmdResidual_Click() Handles cmdResidual.Click

    ' The button does nothing until a user's details are shown.
    If txtUserNameRB.Text = "" Then
      Exit Sub
    End If

    Dim rsTmp As New DorteTia.LightODBC.ADORecordset()
    Dim sList As String = ""

    ' The user ID is inserted as a bare number, found from the displayed user name.
    rsTmp.Open(String.Format("SELECT DISTINCT L.Lockname FROM AccessRights AS AR, Locks AS L WHERE AR.LockSN = L.LockSN AND AR.UserID={0}", Utility.GetUserIdFromName(Me.txtUserNameRB.Text)), db)
    If rsTmp.EOF Then
      sList = Me.txtUserNameRB.Text & " does not possess residual access to any lock."
      FormHelper.ModalMsgInfo(sList)
    ElseIf rsTmp.RecordCount > 20 Then
      FormHelper.ModalMsgInfo(String.Format("{0} still has access to {1} locks.{2}You must update or delete these locks before {0} can be removed.", Me.txtUserNameRB.Text, rsTmp.RecordCount, vbCrLf))
    Else
      Do While Not rsTmp.EOF
        sList = sList & vbCrLf & rsTmp.Fields("lockname").Value
        rsTmp.MoveNext()
      Loop
      FormHelper.ModalMsgInfo(String.Format("{0} still has access to these lock(s):{1}{2}You must update or delete these locks before {0} can be removed.", Me.txtUserNameRB.Text, sList, vbCrLf))
    End If
    rsTmp.Close()

  End Sub

End Class
