' Lists users or locks whose names begin with '$', one row per record, so the operator can type a
' replacement name for each; Me.Tag set to "User" selects users and any other value selects locks.
' FormActivate queries the records once, calls MoreBoxes to clone a row of text boxes per record,
' then sizes the form, while Form_Resize and VScroll_Change scroll pic1 using _sumOfHeights and
' _visibleHeight. cmdSave_Click disables the form and calls SaveNewUserName or SaveNewLockName,
' which reject duplicate or invalid names before writing UPDATE statements. Database locks taken
' with GetDbLock are released in Finally blocks, in EnableForm and in Form_Unload.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.lvupdate
Imports ZenteBex.Lvupdate.Controllers
Imports ZenteBex.LockView.Helpers
Friend Partial Class frmNewName
Inherits VB6Form
    ' This form handles User/Lock name change

    Const VBoxSpacing As Short = 400
    ''' <summary>
    ''' Content height (row area plus header and button frames), set in FormActivate; Form_Resize
    ''' compares it with ScaleHeight to decide whether the scroll bar is needed.
    ''' </summary>
    Dim _sumOfHeights As Integer
    ''' <summary>
    ''' Outer Height minus ScaleHeight, i.e. the border and title bar, added so the client area can
    ''' hold the content.
    ''' </summary>
    Dim _heightScale As Integer
    ''' <summary>
    ''' Client height left for rows between header and buttons; VScroll_Change uses it as the part
    ''' of pic1 that needs no scrolling.
    ''' </summary>
    Dim _visibleHeight As Integer
    ''' <summary>
    ''' Activate can fire repeatedly, so this guard makes FormActivate load rows once and not Load
    ''' existing control-array indices again.
    ''' </summary>
    Dim _rowsLoaded As Boolean

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        txtNewName = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtNewName_000})
        txtCurrentName = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtCurrentName_000})
        txtAddedBy = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtAddedBy_000})
        txtCredDescr = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtCredDescr_000})
        txtLast3 = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtLast3_000})
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Unload6(Me)

    End Sub

    ''' <summary>
    ''' Runs three passes: a duplicate check of the trimmed rows, validation of every row, then one
    ''' UPDATE per non-blank row. It is called only from cmdSave_Click while the global "" database
    ''' lock is held. The duplicate pass starts at row 1 because row 0 has no rows above it, which
    ''' is why row 0 is trimmed on its own first.
    ''' </summary>
    Private Sub SaveNewUserName()

        Dim d As New clsUpdate
        Dim i As Short
        Dim j As Short
        Try
            i = 1
            Dim saveOk As Boolean = True
            Dim newName As String = ""
            txtNewName(0).Text = Trim(txtNewName(0).Text)
            While i < txtNewName.Count And saveOk
                txtNewName(i).Text = Trim(txtNewName(i).Text)
                j = 0

                ' Blank rows skip the duplicate check, so several rows may be left blank.
                If txtNewName(i).Text <> "" Then

                    ' Each non-blank name is compared with the names in all rows above it.
                    While j < i And saveOk
                        If txtNewName(i).Text = txtNewName(j).Text Then
                            ModalMsgError("You have duplicate entries; please correct the situation.")
                            saveOk = False
                            Exit While
                        End If
                        j = j + 1
                    End While
                End If
                i = i + 1
            End While


            If saveOk Then
                i = 0
                While i < txtNewName.Count And saveOk

                    ' The first row that fails stops the loop with i still on it, so focus goes to
                    ' that row.
                    If ValidateUserName(txtNewName(i).Text, True, True) = False Then saveOk = False : Exit While
                    i = i + 1
                End While
            Else
                ' On a duplicate the inner loop exits before j advances, so j is the earlier row with
                ' the same name. For example, if rows 1 and 3 match, j is 1 and focus goes to row 1.
                i = j
            End If

            ' EnableForm(True) also releases the global database lock before the caret is placed
            ' in the failing row.
            If saveOk = False Then
                EnableForm(True)
                SelectText(txtNewName(i))
            Else
                i = 0
                While i < txtNewName.Count
                    newName = txtNewName(i).Text
                    If newName <> "" Then
                        'last Modify user and datetime
                        Dim tmp As Integer = UserController.GetUserIdByName(txtCurrentName(i).Text)
                        ' Single quotes are doubled for the SQL string literals; TIMEFUNCTION is
                        ' inserted unquoted, as an SQL expression, and the user id as a number.
                        Dim sql As String = String.Format("UPDATE UserDef SET UserName='{0}', ModifyDateTime = {1}, ModifyUser = '{2}' WHERE UserID = {3}",
                                                                      Replace(newName, "'", "''"), TIMEFUNCTION, Replace(OperatorName, "'", "''"), tmp)
                        db.ExecuteSqlNonQuery(sql)

                        'set update time of affected locks
                        SetUpdateTimeOfAffectedLockSNs(String.Format("SELECT DISTINCT LockSN FROM AccessRights WHERE UserID = {0}", tmp))
                    End If
                    i = i + 1
                    ' Runs on every iteration, blank rows included.
                    RefreshDbLock()
                End While
                RefreshFrmRwTab("1")
                RefreshFrmLuTab("")
                ModalMsgInfo("User name update(s) were successful.")
                Unload6(Me)
            End If
        Catch ex As Exception
            ModalMsgError(ex)
            Unload6(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Validates like SaveNewUserName, but takes a database lock per lock serial number instead of
    ''' the global one. A row whose lock cannot be obtained is skipped and flagged in lockErr while
    ''' the other rows are still saved.
    ''' </summary>
    Private Sub SaveNewLockName()
        Dim i As Short = 1
        Dim j As Short
        Dim saveOk As Boolean = True
        Dim didOne As Boolean = False
        Dim newName As String = ""
        Dim lockSN As String = ""
        Try
            txtNewName(0).Text = Trim(txtNewName(0).Text)
            While i < txtNewName.Count And saveOk
                txtNewName(i).Text = Trim(txtNewName(i).Text)
                If txtNewName(i).Text <> "" Then
                    j = 0
                    While j < i And saveOk
                        If txtNewName(i).Text = txtNewName(j).Text Then
                            ModalMsgError("You have duplicate entries; please correct the situation.")
                            saveOk = False
                            Exit While
                        End If
                        j = j + 1
                    End While
                End If
                i = i + 1
            End While

            If saveOk Then
                i = 0
                While i < txtNewName.Count And saveOk
                    If ValidateLockName(txtNewName(i).Text, True, True) = False Then saveOk = False : Exit While
                    i = i + 1
                End While
            Else
                ' On a duplicate, j is the earlier row with the same name, and that row gets focus.
                i = j

            End If
            If saveOk Then
                Dim lockErr As Boolean = False
                i = 0
                While i < txtNewName.Count
                    newName = txtNewName(i).Text
                    If newName <> "" Then
                        didOne = True
                        lockSN = GetLsnFromName(txtCurrentName(i).Text)
                        ' DropDbLock runs after each row whether or not the lock was obtained.
                        If GetDbLock(lockSN, False) Then
                            db.ExecuteSqlNonQuery($"UPDATE Locks SET LockName='{Replace(newName, "'", "''")}' WHERE LockSN='{Replace(lockSN, "'", "''")}'")
                            ' EntryLogHistory rows for the same serial number are renamed too, so
                            ' they show the new name.
                            db.ExecuteSqlNonQuery($"UPDATE EntryLogHistory SET LockName='{Replace(newName, "'", "''")}' WHERE LockSN='{Replace(lockSN, "'", "''")}'")
                        Else
                            lockErr = True
                        End If
                        DropDbLock(lockSN)
                    End If
                    i = i + 1

                End While


                ' didOne stays False when every row is blank, which gives the "No changes"
                ' message.
                If didOne Then
                    ' Inform others of new name(s)
                    RefreshFrmRwTab("")
                    RefreshFrmLuTab("12")
                    If lockErr Then
                        ModalMsgError("Not all Lock name changes were successful (May be due to temporary database lockout)")
                    Else
                        ModalMsgInfo("Lock name changes were successful.")
                    End If
                Else
                    ModalMsgInfo("No changes were detected.")
                End If
                ' The form closes after a partial failure as well as after full success.
                Unload6(Me)
            Else
                EnableForm(True)
                SelectText(txtNewName(i))
            End If

        Catch ex As Exception
            ' Unlike the user save, the form stays open on an exception; the Finally drops the
            ' lock for the last serial number handled, or "" if no row reached that step.
            LogThisIDE(ex)
            ModalMsgError(ex)
        Finally
            DropDbLock(lockSN)
        End Try
    End Sub

    ''' <summary>
    ''' Controls are disabled first so nothing can be edited or clicked again during the save. For
    ''' users, nothing is saved unless the global lock is obtained. Lock names take their own
    ''' per-row locks inside SaveNewLockName.
    ''' </summary>
    Private Sub cmdSave_Click() Handles cmdSave.Click
        EnableForm(False)

        If IsReadWriteOpen = True And Me.Tag = "Lock" Then
            With eLock2_frmReadWrite
                If .SSTab1.Tab <> 0 Then
                    .SSTab1.Tab = 0
                End If
            End With
        End If

        If Me.Tag = "User" Then
            Try
                If GetDbLock("", True) Then
                    SaveNewUserName()
                End If
            Finally
                DropDbLock("")
            End Try
        Else
            SaveNewLockName()
        End If
        ' Every path that returns here re-enables the controls and, through EnableForm, drops the
        ' global lock.
        EnableForm()
    End Sub

    ''' <summary>
    ''' Re-enabling always drops the global "" database lock. Text boxes are Locked rather than
    ''' disabled, so their contents stay readable during the save.
    ''' </summary>
    Private Sub EnableForm(Optional ByVal enable As Boolean = True)
        If enable Then
            Cursor = Cursors.Default
            DropDbLock("")
        Else
            Cursor = Cursors.WaitCursor
        End If

        cmdSave.Enabled = enable
        cmdCancel.Enabled = enable
        For i As Integer = 0 To txtNewName.UBound
            txtNewName(i).Locked = Not enable
        Next
    End Sub

    Private Sub FormActivate() Handles MyBase.Activate

        Dim sqlStr As String
        Dim i As Short

        Try
            If _rowsLoaded Then Exit Sub
            _rowsLoaded = True
            If Me.Tag = "User" Then
                ' Users must also be undeleted. Lock mode hides the added-by, credential and
                ' last-3 columns, which are filled only for users.
                sqlStr = "SELECT * FROM UserDef WHERE UserName LIKE '$%' AND DELETED=0"
            Else
                sqlStr = "SELECT * FROM Locks WHERE LockName LIKE '$%'"
                Me.Label2.Visible = False
                Me.txtAddedBy(0).Visible = False
                Me.lblLast3.Visible = False
                Me.txtLast3(0).Visible = False
                Me.lblCredDescr.Visible = False
                Me.txtCredDescr(0).Visible = False
            End If

            Using rs As ADORecordset = db.ExecuteQuery(sqlStr)
                ' An empty result unloads the form at once, with no rows to show.
                If Not rs.EOF Then
                    Dim crypt As New lvCred.clsCrypt
                    ' pic1 starts below the header and is sent back with ZOrder(1), so the header
                    ' and button frames stay drawn over it while it scrolls.
                    pic1.Top = fraHeader.Height
                    pic1.ZOrder(1)
                    Label0.Caption = "New " & Me.Tag & " Name"
                    Label1.Caption = "Current " & Me.Tag & " Name"
                    lblLeaveNew.Caption = "Leave 'New " & Me.Tag & " Name' blank if you do not wish to define it at this time"
                    While Not rs.EOF
                        ' Row 0 already exists, and MoreBoxes creates each later row before it is
                        ' filled.
                        MoreBoxes(i)
                        If Me.Tag = "User" Then
                            txtCurrentName(i).Text = CStr(rs.Fields("Username").Value)

                            txtAddedBy(i).Text = rs.Fields("CreateUser").Value & ""
                            txtCredDescr(i).Text = GetCredDescrFromCredType(CStr(rs.Fields("PINType").Value), False)
                            txtLast3(i).Text = crypt.GetPinLast3(CStr(rs.Fields("PIN").Value))
                        Else
                            txtCurrentName(i).Text = CStr(rs.Fields("lockname").Value)
                        End If
                        rs.MoveNext()
                        i = i + 1
                    End While
                    ' All boxes are now loaded, there is now a need to size the form to list the dose...add one for additional space for new name and
                    '  add room for the header and button frames...
                    _heightScale = (Height - ScaleHeight)
                    ' Each row takes 400 plus 500 spare. For example, 10 rows give 4500, and with
                    ' a 600 header and 700 buttons the sum is 5800, under the 6500 cap, so the
                    ' whole list shows. At 20 rows the sum of 9800 is capped and the scroll bar
                    ' appears.
                    Dim formHeight As Integer = CInt(i) * VBoxSpacing + 500
                    ' ScaleX converts the form's units into pic1's scale mode.
                    pic1.Height = ScaleX(formHeight, ScaleMode, pic1.ScaleMode)
                    _sumOfHeights = (formHeight + fraButtons.Height + fraHeader.Height)
                    Dim thisHeight As Integer
                    If _sumOfHeights > 6500 Then
                        thisHeight = 6500 + _heightScale
                    Else
                        thisHeight = _sumOfHeights + _heightScale
                    End If
                    Height = thisHeight

                    ' These were wrong fix to read that they're in TWIPS
                    MinimumSize = New Size(CInt(7700 / Screen6.TwipsPerPixelX), CInt(2130 / Screen6.TwipsPerPixelY))
                    ' Rows take tab indexes 1 to i, so Save and Cancel follow the last row.
                    cmdSave.TabIndex = i + 1
                    cmdCancel.TabIndex = i + 2
                    txtNewName(0).SetFocus()
                    crypt = Nothing
                Else
                    Unload6(Me)
                End If

            End Using

        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Index 0 is the designer's control, so only idx above 0 loads a new element. It copies Left
    ''' from the row above and sets Top 400 lower. That row must already exist, so rows have to be
    ''' added in order from 0.
    ''' </summary>
    Private Sub MoreBoxes(ByVal idx As Short)

        If idx > 0 Then
            Dim yOff As Integer = txtNewName(idx - 1).Top + VBoxSpacing
            txtNewName.Load(idx)
            txtNewName(idx).Visible = True
            txtNewName(idx).Left = txtNewName(idx - 1).Left
            txtNewName(idx).Top = yOff
            txtNewName(idx).Text = ""
            txtCurrentName.Load(idx)
            txtCurrentName(idx).Visible = True
            txtCurrentName(idx).Left = txtCurrentName(idx - 1).Left
            txtCurrentName(idx).Top = yOff
            If Me.Tag = "User" Then
                txtAddedBy.Load(idx)
                txtAddedBy(idx).Visible = True
                txtAddedBy(idx).Left = txtAddedBy(idx - 1).Left
                txtAddedBy(idx).Top = yOff
                txtCredDescr.Load(idx)
                txtCredDescr(idx).Visible = True
                txtCredDescr(idx).Left = txtCredDescr(idx - 1).Left
                txtCredDescr(idx).Top = yOff
                txtLast3.Load(idx)
                txtLast3(idx).Visible = True
                txtLast3(idx).Left = txtLast3(idx - 1).Left
                txtLast3(idx).Top = yOff
            End If
        End If
        ' Tab order runs down the new-name column row by row.
        txtNewName(idx).TabIndex = idx + 1

    End Sub
    Private Sub frmNewName_Load() Handles MyBase.Load
        IsNewNameOpen = True

    End Sub

    ''' <summary>
    ''' Errors are skipped by On Error Resume Next. SmallChange is one row as a percentage of pic1's
    ''' height: with pic1 at 4500, 400/4500*100 rounds to 9. LargeChange is the visible share,
    ''' capped at 99 and with a floor of 1 on SmallChange.
    ''' </summary>
    Private Sub Form_Resize() Handles MyBase.Resize

        On Error Resume Next
        Dim vsWidth As Integer
        If ScaleHeight + 50 < _sumOfHeights Then
            VScroll.Visible = True
            vsWidth = VScroll.Width
            VScroll.Left = ScaleWidth - VScroll.Width
            VScroll.Height = ScaleHeight - 50
            _visibleHeight = ScaleHeight - fraButtons.Height - fraHeader.Height - 50
            Dim tmp As Integer = (VBoxSpacing / pic1.Height) * 100
            If tmp < 1 Then tmp = 1
            VScroll.SmallChange = tmp
            tmp = (_visibleHeight / pic1.Height) * 100
            If tmp > 99 Then tmp = 99
            VScroll.LargeChange = tmp
        Else
            VScroll.Visible = False
            VScroll.Value = 0
            vsWidth = 0
        End If
        fraButtons.Top = ScaleHeight - fraButtons.Height
        fraHeader.Width = ScaleWidth - vsWidth
        pic1.Width = ScaleWidth - vsWidth
        fraButtons.Width = ScaleWidth - vsWidth

    End Sub

    ''' <summary>
    ''' Any way of closing clears the open flag and releases the global lock.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload

        IsNewNameOpen = False
        Cursor = Cursors.Default
        DropDbLock("")
    End Sub

    Private Sub txtNewName_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)

        ' Replaces each typed character with the result of FilterKeyPressForName.
        KeyAscii = FilterKeyPressForName(KeyAscii)
    End Sub

    Private Sub VScroll_Change() Handles VScroll.Change
        On Error GoTo L0

        ' With a header of 600, pic1 at 4500, visible 3000 and Value at Max, Top becomes 600-1500
        ' = -900, so pic1's bottom (3600) lines up with the bottom of the visible area; at Value 0
        ' it sits under the header.
        pic1.Top = CSng((fraHeader.Height - ((VScroll.Value / VScroll.Max) * (pic1.Height - _visibleHeight))))

        Exit Sub
L0:
        ' Errors are only logged at DEBUG level.
        XLog(CStr(Err.Number) + " " + Err.Description, "", "DEBUG")

    End Sub

End Class
