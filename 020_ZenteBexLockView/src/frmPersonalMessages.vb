' Manages the reminder messages attached to either one user or one lock, depending on which tab of
' the parent lock/user form is active. Form_Load fixes the mode by filling glbUserID or _lsn, adds
' up the characters of unexpired reminders, and loads the list. Add and Edit switch the form into
' edit mode through PrepEdit, and the calendar frame feeds the Begin or Expires date. cmdSave
' writes a Reminders row and, for new messages, a LockUserReminders link, then flags the affected
' locks through UpdateChangedMessages. The running totals in lblCurrCharCnt and lblCurrMsgCnt are
' adjusted in place after the first load rather than re-queried.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Partial Friend Class frmPersonalMessages
    Inherits DorteTia.VB6Library.VB6Form
    ''' <summary>
    ''' True while the calendar frame is choosing the Begin date, False while it is choosing the
    ''' Expires date; cmdOK_Click reads it to decide where the picked date goes.
    ''' </summary>
    Private bDateBegins As Boolean
    Private datBegins As Date
    Private datExpires As Date
    ''' <summary>
    ''' Set in cmdSave before EncodeTime is called; EncodeTime reads it to decide whether to append
    ''' an expiry clause, so the order matters.
    ''' </summary>
    Private bDatExpiresValid As Boolean
    ''' <summary>
    ''' True for Edit and False for Add; it decides whether PrepEdit resets the repeat choice and
    ''' whether cmdSave builds an UPDATE or an INSERT.
    ''' </summary>
    Private _isEditing As Boolean
    Private bUserMsg As Boolean
    Private sItemName As String = ""
    ''' <summary>
    ''' In user mode this holds the UserID and _lsn stays ""; in lock mode _lsn holds the LockSN and
    ''' this stays 0. FillMsgList and the link insert use both values as they are.
    ''' </summary>
    Private glbUserID As Integer
    Private _lsn As String
    Private iRemID As Integer
    ''' <summary>
    ''' Holds the first column of whichever lookup ran in Form_Load, so it is a UserID in user mode
    ''' and a LockSN in lock mode; UpdateMsgCnt quotes it only in lock mode.
    ''' </summary>
    Private sMyID As String
    ''' <summary>
    ''' Captured when editing starts so cmdSave knows whether the old text was counted in
    ''' lblCurrCharCnt and must be subtracted.
    ''' </summary>
    Private bMsgWasExpired As Boolean

    Const MaxUserMessages As Short = 16
    Const MaxChars As Short = 100
    Const MAX_TOTAL_MSG_CHARS As Integer = 200000 'this is more of a rough estimate, since reminders can have an infinite future expiration date
    Const VALID_DISPLAY_CHARS As String = "0123456789 ABCDEFGHIJKLMNOPQRSTUVWXYZ.=:-_,"

    ''' <summary>
    ''' Runs once before any instance is created, so the VB6 support library is ready before the
    ''' form initializes.
    ''' </summary>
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

    ''' <summary>
    ''' A single click only moves focus to OK, so Enter then confirms the date.
    ''' </summary>
    Private Sub calendar_DateClick(DateClicked As DateTime) Handles calendar.DateClick
        If Me.cmdOK.Visible Then Me.cmdOK.SetFocus()
    End Sub

    ''' <summary>
    ''' A double click accepts the date at once, as if OK had been pressed.
    ''' </summary>
    Private Sub calendar_DateDblClick(DateDblClicked As DateTime) Handles calendar.DateDblClick
        Me.cmdOK_Click()
    End Sub

    ''' <summary>
    ''' Compares the running total in lblCurrCharCnt with the system limit. The check is strict, so
    ''' a total of exactly 200000 still allows more, while 200001 blocks. It also resets the
    ''' per-message MaxLength on every call.
    ''' </summary>
    Private Function RoomForMoreChars() As Boolean
        Me.txtFullMsg.MaxLength = MaxChars
        If CInt(MAX_TOTAL_MSG_CHARS - Val(lblCurrCharCnt.Caption)) < 0 Then
            ModalMsgInfo("You have hit the storage limit for Reminders." & vbNewLine & _
                         "Delete or shorten messages which are currently active if you wish to continue.")
            RoomForMoreChars = False
        Else
            RoomForMoreChars = True
        End If
    End Function
    ''' <summary>
    ''' The flag and the text are cleared before the room check, so a refused Add still leaves an
    ''' empty message box.
    ''' </summary>
    Private Sub cmdAdd_Click() Handles cmdAdd.Click
        Me._isEditing = False
        Me.txtFullMsg.Text = ""
        If RoomForMoreChars() Then
            Me.iRemID = 0
            Me.lblBegins.Caption = ""
            Me.lblRepeats.Caption = ""
            Me.txtExpires.Text = ""
            Call PrepEdit()
        End If
    End Sub

    Private Sub cmdCalendarBegins_Click() Handles cmdCalendarBegins.Click
        Me.bDateBegins = True
        Call PrepCalendar()
    End Sub

    Private Sub cmdCalendarExpires_Click() Handles cmdCalendarExpires.Click
        Me.bDateBegins = False
        Call PrepCalendar()
    End Sub

    ''' <summary>
    ''' Disables the bottom frame while the calendar is open so the message cannot be changed
    ''' mid-pick, and always starts the calendar at today rather than at the last picked date.
    ''' </summary>
    Private Sub PrepCalendar()
        Me.fraBottom.Enabled = False
        Me.fraCalendar.ZOrder(0)
        Me.fraCalendar.Visible = True
        cmdOK.SetFocus()
        Me.calendar.Value = Now
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdNever_Click() Handles cmdNever.Click
        Me.txtExpires.Text = "Never"
    End Sub

    ''' <summary>
    ''' Formats the date with the day name in parentheses, for example "&lt;date&gt; (Tuesday)".
    ''' MsgExpired and cmdSave use StripDOW to remove that suffix before parsing the text back into
    ''' a date.
    ''' </summary>
    Private Sub cmdOK_Click() Handles cmdOK.Click
        Dim d As Date
        Dim str As String
        d = Me.calendar.Value
        str = ""
        str = ShowDate(d, False, False) & " (" & d.ToString("dddd") & ")"
        If Me.bDateBegins Then
            Me.datBegins = d
            Me.lblBegins.Caption = str
        Else
            Me.datExpires = d
            Me.txtExpires.Text = str
        End If
        Me.fraCalendar.Visible = False
        Me.fraBottom.Enabled = True
    End Sub

    Private Sub cmdCancelCalendar_Click() Handles cmdCancelCalendar.Click
        Me.fraCalendar.Visible = False
        Me.fraBottom.Enabled = True
    End Sub

    ''' <summary>
    ''' Re-clicking the selected item reloads its stored values into the fields that the edit may
    ''' have changed.
    ''' </summary>
    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Me.txtFullMsg.Text = ""
        Call UnPrepEdit()
        If Me.lstMsgs.ListCount > 0 Then lstMsgs_Click()
    End Sub

    ''' <summary>
    ''' Unlocks the editor and shows the date buttons. For a new message it picks today as the Begin
    ''' date by going through cmdOK_Click with bDateBegins set, which fills both datBegins and
    ''' lblBegins.
    ''' </summary>
    Private Sub PrepEdit()
        Me.cmdSave.Visible = True
        Me.cmdCancel.Visible = True
        Me.cmdClose.Visible = False
        Me.cmdCalendarBegins.Visible = True
        Me.cmdCalendarExpires.Visible = True
        Me.fraTop.Visible = False
        Me.cmbRepeats.Visible = True
        If Not _isEditing Then
            Me.cmbRepeats.ListIndex = 0
        End If
        Me.cmbRepeats.ZOrder(0)
        Me.txtFullMsg.Locked = False
        Me.lblType0.Visible = True
        Me.cmdNever.Visible = True
        If _isEditing Then
            bMsgWasExpired = MsgExpired()
        Else
            Me.calendar.Value = Now
            Me.bDateBegins = True
            Me.cmdOK_Click()
        End If
        Me.txtFullMsg.SetFocus()
    End Sub

    ''' <summary>
    ''' Any text that is not a date, such as "Never", "Not Applicable" or "", counts as not expired.
    ''' A date counts as expired only if it lies more than one day before now.
    ''' </summary>
    Private Function MsgExpired() As Boolean
        Dim str As String
        str = StripDOW(Me.txtExpires.Text)
        If Not IsDate6(str) Then
            MsgExpired = False
        ElseIf CDate6(str) < DateTime.Now.AddDays(-1) Then
            MsgExpired = True
        Else
            MsgExpired = False
        End If
    End Function

    ''' <summary>
    ''' Reverses PrepEdit and also hides the calendar frame, in case a save or cancel happens while
    ''' it is open.
    ''' </summary>
    Private Sub UnPrepEdit()
        Me.cmdSave.Visible = False
        Me.cmdCancel.Visible = False
        Me.cmdClose.Visible = True
        Me.cmdCalendarBegins.Visible = False
        Me.cmdCalendarExpires.Visible = False
        Me.fraTop.Visible = True
        Me.lblRepeats.Caption = ""
        Me.cmbRepeats.Visible = False
        Me.txtFullMsg.Locked = True
        Me.txtExpires.Locked = True
        Me.lblType0.Visible = False
        Me.cmdNever.Visible = False
        Me.fraCalendar.Visible = False
    End Sub


    ''' <summary>
    ''' Both the reminder and its link row are removed. The character total drops only when the
    ''' message was unexpired, since Form_Load counted only unexpired text. The list is then
    ''' reloaded and selects its first entry.
    ''' </summary>
    Private Sub cmdDelete_Click() Handles cmdDelete.Click
        Try
            ' GetListID needs a selected item, so nothing is done without a selection.
            If Me.lstMsgs.ListIndex < 0 Then Exit Sub
            Me.lstMsgs.Enabled = False
            If ModalYesNo("Are you sure you want to delete this message?") = System.Windows.Forms.DialogResult.Yes Then
                If Not MsgExpired() Then lblCurrCharCnt.Caption = Val(Me.lblCurrCharCnt.Caption) - Len6(Me.txtFullMsg.Text)
                ExecuteSqlNonQuery(db, "DELETE FROM Reminders WHERE ReminderID=" & GetListID())
                ExecuteSqlNonQuery(db, "DELETE FROM LockUserReminders WHERE ReminderID=" & GetListID())
                Call UpdateChangedMessages()
                Call UpdateMsgCnt(-1)
            End If
            lstMsgs.Enabled = True
            Call FillMsgList()
        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            lstMsgs.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' The flag is set before the checks, so it stays True even when no item is selected or there
    ''' is no room.
    ''' </summary>
    Private Sub cmdEdit_Click() Handles cmdEdit.Click
        Me._isEditing = True

        If Me.lstMsgs.ListIndex < 0 OrElse Not RoomForMoreChars() Then
            Return
        End If
        Call PrepEdit()
    End Sub

    ''' <summary>
    ''' The buttons stay disabled until the Finally block, which also runs after the early Exit Sub
    ''' validations.
    ''' </summary>
    Private Sub cmdSave_Click() Handles cmdSave.Click
        Dim oldRemTxt As String
        Dim cols As String = ""
        Dim vals As String = ""
        Dim sql As String = ""

        Try
            cmdSave.Enabled = False
            cmdCancel.Enabled = False
            cmdCalendarBegins.Enabled = False
            cmdCalendarExpires.Enabled = False
            txtFullMsg.Text = Trim(txtFullMsg.Text)
            If txtFullMsg.Text = "" Then
                ModalMsgInfo("You cannot save an empty message.")
                Exit Sub
            End If
            If Not IsDate6(StripDOW(lblBegins.Caption)) Then
                ModalMsgInfo("You must choose a 'Begin' date.")
                Exit Sub
            End If

            ' A non-repeating reminder never stores an expiry; otherwise the expiry is kept only
            ' when the text parses as a date, so "Never" gives no expiry.
            If cmbRepeats.Text = "Does Not Repeat" Then
                bDatExpiresValid = False
            ElseIf IsDate6(StripDOW(txtExpires.Text)) Then
                bDatExpiresValid = True
            Else
                bDatExpiresValid = False
            End If

            Dim isInsert As Boolean
            If _isEditing Then
                isInsert = False
                iRemID = GetListID()
                Try
                    sql = "SELECT RemText FROM Reminders WHERE ReminderID= " & iRemID
                    oldRemTxt = GetSqlString(sql)
                Catch ex As Exception
                    oldRemTxt = ""
                End Try
                ' Character accounting on edit removes the old length and then adds the new one.
                ' For example, a total of 500 with an old 40-character text and a new 60-character
                ' text gives 500 - 40 + 60 = 520.
                If Not bMsgWasExpired Then lblCurrCharCnt.Caption = Val(lblCurrCharCnt.Caption) - Len6(oldRemTxt)
            Else
                isInsert = True
                ' RemSegs is written empty only on insert; updates leave the stored value alone.
                AddColValForInsertUpdate("RemSegs", "", isInsert, cols, vals)
            End If
            If Not MsgExpired() Then lblCurrCharCnt.Caption = Val(lblCurrCharCnt.Caption) + Len6(txtFullMsg.Text)
            AddColValForInsertUpdate("RemText", txtFullMsg.Text, isInsert, cols, vals)
            ' EncodeTime reads bDatExpiresValid, datBegins and the repeat index, all set above, so
            ' this call must follow that block.
            AddColValForInsertUpdate("EncodedTime", EncodeTime(), isInsert, cols, vals)
            AddColValForInsertUpdate("Begins", datBegins, isInsert, cols, vals, False)
            If bDatExpiresValid Then
                AddColValForInsertUpdate("Expires", datExpires, isInsert, cols, vals, False)
            ElseIf Not isInsert Then
                'remove any currently-stored expiration date, since this client indicated it has been canceled
                AddColValForInsertUpdate("Expires", DateAdd(Microsoft.VisualBasic.DateInterval.Year, 100, Now), isInsert, cols, vals, False)
            End If
            ' The combo index itself is stored, and lstMsgs_Click later sets it back as the
            ' combo's ListIndex.
            AddColValForInsertUpdate("Repeats", CLng(cmbRepeats.ListIndex), isInsert, cols, vals)
            AddColValForInsertUpdate("CreatedBy", OperatorName, isInsert, cols, vals)

            If isInsert Then
                Try
                    sql = String.Format("INSERT INTO Reminders ({0}) VALUES({1})", cols, vals)
                    ExecuteSqlNonQuery(db, sql)
                    ' The new row's ID is taken as the largest ReminderID, and the link row is
                    ' then written with whichever of LockSN or UserID this mode uses.
                    sql = "SELECT MAX(ReminderID) FROM Reminders"
                    iRemID = GetSqlScalar(sql)
                    ExecuteSqlNonQuery(db, String.Format("INSERT INTO LockUserReminders (LockSN, ReminderID, UserID) VALUES('{0}',{1},{2})", Replace(_lsn, "'", "''"), iRemID, glbUserID))
                    ' The count rises only after both inserts succeed. A failure here is logged,
                    ' taken back out of the character count, and shown, and the save stops.
                    UpdateMsgCnt(1)
                Catch ex As Exception
                    LogThisIDE("Saving Reminder: " & ex.ToString, "", True, "ERROR")
                    If Not MsgExpired() Then lblCurrCharCnt.Caption = Val(lblCurrCharCnt.Caption) - Len6(txtFullMsg.Text)
                    Throw
                End Try
            Else
                ' An edit only updates Reminders; the existing LockUserReminders link and the
                ' message count are left as they are.
                sql = String.Format("UPDATE Reminders SET {0} WHERE ReminderID = {1}", cols, iRemID)
                ExecuteSqlNonQuery(db, sql)
            End If

            Call UpdateChangedMessages()
            Me.UnPrepEdit()
            ' Reloading with iRemID keeps the saved message selected.
            Me.FillMsgList(iRemID)


        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            Me.cmdCalendarBegins.Enabled = True
            Me.cmdCalendarExpires.Enabled = True
            Me.cmdCancel.Enabled = True
            Me.cmdSave.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' User mode flags every lock where the user holds a non-deleted access right; lock mode flags
    ''' that one lock and refreshes the parent form's tab "1". Errors are shown here rather than
    ''' passed to the caller.
    ''' </summary>
    Private Sub UpdateChangedMessages()
        Try
            If glbUserID <> 0 Then
                SetUpdateTimeOfAffectedLockSNs(String.Format("SELECT DISTINCT LockSN FROM AccessRights WHERE UserID= {0} AND Deleted = 0", glbUserID))
            ElseIf _lsn <> "" Then
                SetUpdateTime(_lsn)
                RefreshFrmLuTab("1")
            End If
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trimmed text before the first "(". For example, "&lt;date&gt; (Friday)" becomes
    ''' "&lt;date&gt;", and text without a parenthesis is only trimmed.
    ''' </summary>
    Private Function StripDOW(ByVal str As String) As String
        Dim k As Short
        k = InStr(1, str, "(")
        If k > 0 Then
            StripDOW = Trim(Strings.Left(str, k - 1))
        Else
            StripDOW = Trim(str)
        End If
    End Function

    ''' <summary>
    ''' Builds a frequency token from the Begin date's yyMMdd digits. Index 0 gives "y&gt;=yyMMdd",
    ''' 1 gives "w" with the Weekday6 result minus one, 2 gives "d=" with the day digits, and 3
    ''' gives "m=" with the month and day digits. Any other index gives an exact "y=yyMMdd". For
    ''' example, digits ending in 0305 give "d=05" for monthly and "m=0305" for annual. With a valid
    ''' expiry, " y&lt;=yyMMdd and" is appended.
    ''' </summary>
    Private Function EncodeTime() As String
        'EncodeTime is the field which is checked each time system time changes
        Dim sBegins As String
        Dim sExpires As String
        Dim sFreq As String
        Dim sDOW As String
        sBegins = Me.datBegins.ToString("yyMMdd")
        sExpires = ""
        sDOW = CStr(Weekday6(Me.datBegins) - 1)
        If bDatExpiresValid Then
            sExpires = Me.datExpires.ToString("yyMMdd")
        Else
            sExpires = ""
        End If
        Select Case Me.cmbRepeats.ListIndex
            Case 0 : sFreq = "y>=" & sBegins 'daily ="y>=yymmdd" -- date ranges must start on datBegins'
            Case 1 : sFreq = "w" & sDOW     'weekly ="w_" with _ being one-character DOW (0 thu 6)
            Case 2 : sFreq = "d=" & Strings.Right(sBegins, 2)       'monthly ="d=dd" -- match day of month
            Case 3 : sFreq = "m=" & Strings.Right(sBegins, 4)       'annual ="m=mmdd" -- match month and day of month
            Case Else : sFreq = "y=" & sBegins
        End Select
        If sExpires = "" Then
            EncodeTime = sFreq
        Else
            'has expiration date
            EncodeTime = sFreq & " y<=" & sExpires & " and"
        End If

    End Function

    ''' <summary>
    ''' Errors anywhere below jump to FormLoadError, including an empty lookup result where rs(0)
    ''' has no row, and the form stays open.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        Dim rs As ADORecordset = New ADORecordset, iLen As Integer
        glbUserID = 0
        _lsn = ""
        iLen = 0
        Me.lblCurrCharCnt.Caption = "0"
        On Error GoTo FormLoadError
        Me.fraCalendar.Top = 1860
        Me.fraCalendar.Left = 1380
        ' The character total covers reminders of all users and locks that have no expiry or
        ' expire after the database's current time minus one.
        rs.Open("SELECT RemText FROM Reminders WHERE (Expires IS NULL) OR (Expires > (" & TIMEFUNCTION & "-1))", _
               activeConnection:=db, LockType:=ADOLockTypeEnum.adLockReadOnly)
        Do Until rs.EOF
            iLen = iLen + Len6((rs("RemText").Value))
            rs.MoveNext()
        Loop
        rs.Close()

        ' Tab 0 of the parent form means user messages; any other tab means lock messages.
        If My.Forms.eLock2_frmLockUser.SSTab1.Tab = 0 Then          'messages for users
            bUserMsg = True
            sItemName = My.Forms.eLock2_frmLockUser.lstUserEdit.Text
            rs.Open("SELECT UserID from UserDef WHERE UserName= '" & Replace(sItemName, "'", "''") & "'", _
                    activeConnection:=db, LockType:=ADOLockTypeEnum.adLockReadOnly)
            glbUserID = rs(0).Value

        Else
            bUserMsg = False
            sItemName = My.Forms.eLock2_frmLockUser.lstLocks.Text
            rs.Open("SELECT LockSN from Locks WHERE LockName= '" & Replace(sItemName, "'", "''") & "'", _
                    activeConnection:=db, LockType:=ADOLockTypeEnum.adLockReadOnly)
            _lsn = rs(0).Value

        End If
        ' The recordset from the branch above is still open here, so this reads the same ID that
        ' was just stored.
        sMyID = rs(0).Value
        rs.Close()

        Me.lblLimits.Caption = "Limits:" & vbCrLf & _
                " - " & MaxUserMessages & " messages per lock or user maximum" & vbNewLine & _
                " - " & MaxChars & " characters per message maximum" & vbNewLine & _
                " - " & MAX_TOTAL_MSG_CHARS & " total characters system limit"

        Me.lblCurrCharCnt.Caption = iLen
        Me.lblBegins.Caption = ""
        Me.lblRepeats.Caption = ""
        Me.txtExpires.Text = ""
        Me.txtFullMsg.Text = ""
        Me.lblLimits.ZOrder(1)
        ' A zero increment forces a real count from the database and sets the Add button state.
        Call UpdateMsgCnt(0)
        Call FillMsgList()
        rs = Nothing
        Exit Sub

FormLoadError:
        MsgBox6("frmPersonalMessages_Load: " & Err.Number & " " & Err.Description)
        rs = Nothing
    End Sub

    ''' <summary>
    ''' A non-zero inc adjusts the displayed count without a query. Once the count reaches 16, Add
    ''' is disabled; for example 15 + 1 disables it and 16 - 1 enables it again.
    ''' </summary>
    Private Sub UpdateMsgCnt(ByVal inc As Short)
        'simply adds inc to current count to save time. Done enough checking on the initial call inc=0
        Try
            If inc = 0 Then
                If bUserMsg Then
                    Me.lblCurrMsgCnt.Text = GetSqlScalar("SELECT COUNT(*) as MsgCnt FROM LockUserReminders WHERE UserID=" & sMyID).ToString
                Else
                    Me.lblCurrMsgCnt.Text = GetSqlScalar("SELECT COUNT(*) as MsgCnt FROM LockUserReminders WHERE LockSN = '" & Replace(sMyID, "'", "''") & "'").ToString
                End If
            Else
                Me.lblCurrMsgCnt.Text = CShort(Me.lblCurrMsgCnt.Text) + inc    'you can always just read it again later (but that hits the db again)
            End If
            If Val(Me.lblCurrMsgCnt.Text) >= MaxUserMessages Then
                Me.cmdAdd.Enabled = False
            Else
                Me.cmdAdd.Enabled = True
            End If
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The join matches both UserID and LockSN, relying on the unused one being 0 or "" in the link
    ''' rows. ItemData keeps each ReminderID beside its text for GetListID.
    ''' </summary>
    Private Sub FillMsgList(Optional ByVal rId As Integer = 0)
        Dim i As Short
        Dim rs As ADORecordset = New ADORecordset
        Try
            rs.Open(String.Format("SELECT R.* FROM Reminders as R, LockUserReminders as LUR WHERE R.ReminderID = LUR.ReminderID AND LUR.UserID={0} AND LUR.LockSN = '{1}' ORDER BY R.ReminderID", glbUserID, Replace(_lsn, "'", "''")), _
                                  activeConnection:=db, LockType:=ADOLockTypeEnum.adLockReadOnly)
            Me.lstMsgs.Clear()
            Me.lblBegins.Caption = ""
            Me.lblRepeats.Caption = ""
            Me.txtExpires.Text = ""
            Me.txtFullMsg.Text = ""
            Do Until rs.EOF
                Me.lstMsgs.AddItem(rs("RemText").Value, i)
                Me.lstMsgs.ItemData(i) = rs("ReminderID").Value
                i = i + 1
                rs.MoveNext()
            Loop
            rs.Close()
            Me.lstMsgs.Refresh()
            If Me.lstMsgs.ListCount > 0 Then
                If rId > 0 Then
                    ' When rId is no longer in the list, GetListIndex returns 0, so the first item
                    ' is selected.
                    Me.lstMsgs.ListIndex = GetListIndex(rId)
                Else
                    Me.lstMsgs.ListIndex = 0
                End If
            End If
            rs = Nothing
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Linear search that stops at the first match and returns 0 when the ID is not found.
    ''' </summary>
    Private Function GetListIndex(ByVal iId As Integer) As Integer
        Dim i As Short, iCnt As Short, bNotDone As Boolean

        iCnt = Me.lstMsgs.ListCount
        i = 0 : bNotDone = True : GetListIndex = 0
        While i < iCnt And bNotDone
            If Me.lstMsgs.ItemData(i) = iId Then
                bNotDone = False
                GetListIndex = i
            End If
            i = i + 1
        End While
    End Function

    ''' <summary>
    ''' Requires a selection; a ListIndex of -1 is not guarded here, so callers check it first.
    ''' </summary>
    Private Function GetListID() As Integer
        GetListID = Me.lstMsgs.ItemData(Me.lstMsgs.ListIndex)
    End Function

    ''' <summary>
    ''' Only lock mode refreshes the parent's sync label, because changes here may have marked the
    ''' lock as updated.
    ''' </summary>
    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
        If My.Forms.eLock2_frmLockUser.SSTab1.Tab = 1 Then
            If LockIsCurrent(GetLsnFromName(My.Forms.eLock2_frmLockUser.lstLocks.Text)) Then
                My.Forms.eLock2_frmLockUser.lblSyncYN.Caption = "Yes"
            Else : My.Forms.eLock2_frmLockUser.lblSyncYN.Caption = "No"
            End If

        End If

    End Sub

    ''' <summary>
    ''' A null or empty expiry shows as "Never", and a non-repeating reminder shows "Not Applicable"
    ''' whatever is stored. An edit that cleared the expiry stores a date 100 years ahead, which
    ''' shows as that date.
    ''' </summary>
    Private Sub lstMsgs_Click() Handles lstMsgs.Click
        Dim rs As ADORecordset = New ADORecordset
        Dim sql As String = ""
        Try
            iRemID = GetListID()
            sql = "SELECT * FROM Reminders WHERE ReminderID=" & iRemID
            rs.Open(sql, activeConnection:=db, LockType:=ADOLockTypeEnum.adLockReadOnly)
            If Not rs.EOF Then
                Me.datBegins = rs("Begins").Value
                Me.lblBegins.Caption = ShowDate(datBegins, False, False) & " (" & datBegins.ToString("dddd") & ")"
                Me.txtFullMsg.Text = rs("RemText").Value
                Me.cmbRepeats.ListIndex = rs("Repeats").Value
                Me.lblRepeats.Caption = Me.cmbRepeats.Text
                If Me.lblRepeats.Caption = "Does Not Repeat" Then
                    Me.txtExpires.Text = "Not Applicable"
                Else
                    If IsNull6(rs("Expires").Value) Then
                        Me.txtExpires.Text = "Never"
                    ElseIf rs("Expires").Value.ToString = "" Then
                        Me.txtExpires.Text = "Never"
                    Else
                        Me.datExpires = rs("Expires").Value
                        Me.txtExpires.Text = ShowDate(Me.datExpires, False, False) & " (" & Me.datExpires.ToString("dddd") & ")"
                    End If
                End If
            End If
            rs.Close()
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Backspace (8) and Delete (127) pass untouched. For example, 'a' (97) becomes 'A' (65), and
    ''' any character not in VALID_DISPLAY_CHARS is set to 0 so it is dropped.
    ''' </summary>
    Private Sub txtFullMsg_KeyPress(ByRef key As Short) Handles txtFullMsg.KeyPress
        ' This code changes all lowercase letters to uppercase letters and
        '   then returns the ASCII value of the converted character to the
        '   KeyAscii argument.
        If Not (key = 8 Or key = 127) Then
            If key > 96 And key < 123 Then key = key - 32
            If BadMsgKey(key) Then key = 0
        End If
    End Sub

    ''' <summary>
    ''' A key is accepted only when its character appears in VALID_DISPLAY_CHARS, which holds
    ''' digits, space, capitals and a few punctuation marks, so lowercase must already be converted
    ''' by the caller.
    ''' </summary>
    Private Function BadMsgKey(ByVal iKA As Short) As Boolean
        'Returns TRUE if user attempts to input invalid character otherwise returns FALSE if valid character

        BadMsgKey = True
        If InStr(1, VALID_DISPLAY_CHARS, Chr(iKA)) Then BadMsgKey = False

    End Function


End Class
