' Drives the lock-management form's access-rights view and lock editors. A node selected in the
' left tree is classified by the first character of its key (L lock, U user, X latch, G group),
' and the access and no-access trees and their labels are rebuilt for it. The lock and group lists
' are refilled from the Locks and GroupDef tables while keeping the previous selection where
' possible, and the day/time restriction summary is composed from the pending restriction record.
' Key-press handlers filter input by rewriting the ByRef key code, where 0 drops the keystroke.
' Adding a lock passes through Validating and then Validated on the serial-number box, and a timer
' polls the connected lock until exclusive mode is obtained.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.JColDLL
Imports ZenteBex.LockView.View.Forms
Imports IxlaLix.Product

Imports ZenteBex.lvupdate.Controllers

Partial Friend Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form
#Region "-- Form Specific Code --"
    ''' <summary>
    ''' Builds the display name and substitutes it for the $Xx placeholder in both template
    ''' captions. Latch nodes (key starting with X) get either "-Main" or "-" plus the latch number
    ''' appended, so a name Door with latch number 2 shows as Door-2.
    ''' </summary>
    Private Sub ShowNodeInAccessLabels(ByVal node As VB6Node)
        Dim name As String
        name = modAccessRights.GetNameFromNode(node, False)
        Dim nodeString As String = Strings.Left(node.Key, 1)
        If (nodeString = "X") Then
            If (NodeIsMain(node)) Then
                name = name & "-Main"
            Else
                name = name & "-" & modAccessRights.GetLatchNumFromNode(node)
            End If
        End If
        lblAccess.Caption = StrHelper.Replace(_txtAccess, "$Xx", name)
        lblNoAccess.Caption = StrHelper.Replace(_txtNoAccess, "$Xx", name)
    End Sub

    ''' <summary>
    ''' Sets the description caption from the node kind letter. Locks and latches are described by
    ''' their lock's mode, users by whether UserDef marks them Pinbased, and groups get an empty
    ''' caption. Any other letter leaves the caption unchanged.
    ''' </summary>
    Private Sub FillLblAccessDescr(ByVal node As String, ByVal name As String)
        Select Case node
            Case "L", "X"
                Dim lsn As String
                lsn = modGlobal.GetLsnFromName(name)
                ' Main Cart + takes precedence. Only otherwise is GetOpenMode consulted: 0 maps to
                ' Open All, 1 to Single Select, and any other value to an empty caption.
                If modGlobal.IsMainCartPlus(lsn) Then
                    lblAccessDescr.Caption = "Main Cart + : A user's primary credential will open the Main Cart; a secondary credential allows a user to select from other latches to which they have access."
                Else
                    Select Case modGlobal.GetOpenMode(lsn)
                        Case 0
                            lblAccessDescr.Caption = "Open All"
                        Case 1
                            lblAccessDescr.Caption = "Single Select"
                        Case Else
                            lblAccessDescr.Caption = ""
                    End Select
                End If
            Case "U"
                ' Single quotes in the name are doubled so the string literal stays intact. A
                ' Nothing name concatenates as an empty string.
                If GetSqlScalar("SELECT COUNT(Username) FROM UserDef WHERE Username = '" & name?.Replace("'", "''") & "' AND Pinbased = 1") > 0 Then
                    lblAccessDescr.Caption = "Dual Credential User"
                Else
                    lblAccessDescr.Caption = "Single Credential User"
                End If
            Case "G"
                lblAccessDescr.Caption = ""
        End Select
    End Sub

    ''' <summary>
    ''' Controls are disabled for the whole refresh and re-enabled by the outer Finally. Both trees
    ''' are wrapped in BeginUpdate/EndUpdate so they redraw once. The inner Finally ensures
    ''' EndUpdate runs even if a ShowAccessTo call throws, and the outer Catch then logs the
    ''' exception.
    ''' </summary>
    Private Sub ShowAccessToSelectedNode()
        Dim node As VB6Node
        Dim name As String = ""
        Dim lstr As String = ""
        Try
            node = tvLeft.SelectedItem
            If node Is Nothing Then
                ' With no selection, only a log entry is written; focus still returns to tvLeft
                ' and controls are re-enabled.
                LogThisIDE("NOTHING: node Is Nothing in ShowAccessToSelectedNode", "", True, "ERROR")
            Else
                EnableAccessControls(False)
                ShowNodeInAccessLabels(node)
                tvNoAccess.BeginUpdate()
                tvAccess.BeginUpdate()
                Try
                ' Trees are cleared before the kind-specific fill so entries from the previously
                ' selected node do not remain.
                ClearArTrees()
                name = modAccessRights.GetNameFromNode(node, False)
                FillLblAccessDescr(Strings.Left(node.Key, 1), name)
                lstr = Strings.Left(node.Key, 1)
                Select Case lstr
                    Case "L" '-LOCKS
                        ' A lock node that has children is not filled, so it shows empty trees;
                        ' only leaf lock nodes list access.
                        If node.Children = 0 Then
                            ShowAccessToLock(name, tvAccess, tvNoAccess)
                        End If
                    Case "U" '-USER
                        ShowAccessToUser(name, tvAccess, tvNoAccess)
                    Case "X" '-LATCH
                        ShowAccessToLatch(name, modAccessRights.GetLatchIdFromNode(node), tvAccess, tvNoAccess)
                    Case "G"
                        ShowAccessToGroup(name, tvAccess, tvNoAccess)
                End Select
                Finally
                tvNoAccess.EndUpdate()
                tvAccess.EndUpdate()
                End Try
            End If
            tvLeft.SetFocus()
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            EnableAccessControls(True)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads lstLocks from the Locks table and tries to reselect the previous entry. That entry
    ''' is the name argument if given, otherwise the current list text. Lock fields stay disabled
    ''' during the reload.
    ''' </summary>
    Public Sub RefreshLstLocks(Optional name As String = "")
        Dim s As String = ""
        Dim exists As Boolean = False
        EnableLockFields(False, False)
        If name = "" Then
            s = lstLocks.Text
        Else
            s = name
        End If
        lstLocks.Clear()
        Using rs = db.ExecuteQuery("SELECT LockName FROM Locks")
            InitPBar(rs.RecordCount, "Fill Lock List...")
            lstLocks.BeginUpdate()
            Do While Not rs.EOF
                ' The match is exact. A renamed or deleted lock leaves exists False, so the first
                ' item is selected instead.
                If rs.Fields!LockName.Value = s Then exists = True
                lstLocks.AddItem(rs.Fields!LockName.Value, -1)
                rs.MoveNext()
                ' Called once per record, in step with InitPBar being sized to RecordCount.
                SetPBar(-91)
            Loop
            ClosePBar()
            lstLocks.EndUpdate()
        End Using
        If exists Then
            lstLocks.Text = s
        Else
            ' With an empty table there is nothing to select, so the editor is reset and the tab
            ' refreshed explicitly. Otherwise, setting ListIndex to 0 selects the first lock.
            If lstLocks.ListCount > 0 Then
                lstLocks.ListIndex = 0
            Else
                ResetLockEditor()
                RefreshLockTab()
            End If
        End If
        EnableLockFields(False, True)
    End Sub
#End Region

    ''' <summary>
    ''' Paired Is/ToBe collections. The Is ones are private to the form, while the ToBe ones are
    ''' Friend and so reachable from elsewhere in the assembly.
    ''' </summary>
    Dim jcLanIs As New jCollection

    Friend jcLanToBe As New jCollection

    Dim jcBadCredIs As New jCollection

    Friend jcBadCredToBe As New jCollection

    Dim _dayTime As String = ""
    Dim _origLockName As String = ""

    ''' <summary>
    ''' Both states start at 1. chkTempLock shows cmdTemp only when _stateTemp is 2.
    ''' </summary>
    Private _stateNet As Integer = 1

    Private _stateTemp As Integer = 1

    Private _txtAccess As String = ""

    Private _txtNoAccess As String = ""

    Private _tooltip As New cTooltip
    Private _lvu As New lvupdate.clsUpdate
    Public WithEvents PriralixTooltip As New clsToolTip(cmdPRIRALIXToolTip)

    ''' <summary>
    ''' These flags keep GotFocus and MouseUp from both acting on the same entry into the time
    ''' boxes.
    ''' </summary>
    Private txtFromTimeSelectedDone As Boolean = False

    Private txtToTimeSelectedDone As Boolean = False

    Public WithEvents tmrGetExclusive As DorteTia.VB6Library.VB6Timer

    ''' <summary>
    ''' Runs once before the first instance is built, so the VB6 support library is initialised
    ''' before any controls are created.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    ''' <summary>
    ''' The constructor defers to InitializeComponents. It builds the designer controls and then
    ''' groups them into control arrays while ObjectIsInitializing is True. Note that lbl10 lists
    ''' its elements out of index order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        lbl10 = New VB6ControlArray(Of VB6Label)(New VB6Label() {lbl10_002, lbl10_001, lbl10_000, lbl10_004})
        txtToTime = New VB6ControlArray(Of VB6MaskEdBox)(New VB6MaskEdBox() {txtToTime_000})
        txtFromTime = New VB6ControlArray(Of VB6MaskEdBox)(New VB6MaskEdBox() {txtFromTime_000})
        cmbFromTime = New VB6ControlArray(Of VB6ComboBox)(New VB6ComboBox() {cmbFromTime_000})
        chkSetTime = New VB6ControlArray(Of VB6CheckBox)(New VB6CheckBox() {chkSetTime_000})
        cmbToTime = New VB6ControlArray(Of VB6ComboBox)(New VB6ComboBox() {cmbToTime_000})
        chkAllDay = New VB6ControlArray(Of VB6CheckBox)(New VB6CheckBox() {chkAllDay_000})
        lblDayAfter = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblDayAfter_000})
        LinePRIRALIX = New VB6ControlArray(Of DorteTia.VBPowerPack.VB6LinePP)(New DorteTia.VBPowerPack.VB6LinePP() {LinePRIRALIX_000})
        lblNotAvail = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblNotAvail_000})
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' The component container is disposed only on explicit disposal. The base form is disposed in
    ''' Finally even if that throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick forces the interval to 3100 ms. GetExclusiveMode is tried only when one connected
    ''' lock is found whose Locks row has at least one READER_ flag set. On success the timer stops,
    ''' and its interval is set to 10 so that a later re-enable fires almost at once.
    ''' </summary>
    Private Sub tmrGetExclusive_Timer() Handles tmrGetExclusive.Timer
        tmrGetExclusive.Interval = 3100
        ' An empty serial makes the tick do nothing, and the timer keeps running.
        Dim lsn = GetConnectedLsn("Multiple locks are connected.", True)
        If lsn <> "" Then
            If GetSqlScalar($"SELECT COUNT(*) FROM Locks WHERE LockSN = '{lsn.Replace("'", "''")}' AND (READER_PRX = 1 OR READER_MAG = 1 OR READER_BAR = 1 OR READER_XBA = 1)") > 0 Then
                If GetExclusiveMode("", 3, False) Then
                    tmrGetExclusive.Enabled = False
                    tmrGetExclusive.Interval = 10
                End If
            End If
        End If
    End Sub

    Private Sub txtCompany_KeyPress(ByRef KeyAscii As Short) Handles txtCompany.KeyPress
        KeyAscii = FilterKeyPressForName(KeyAscii)
    End Sub

    Private Sub txtFullName_KeyPress(ByRef KeyAscii As Short) Handles txtFullName.KeyPress
        KeyAscii = FilterKeyPressForName(KeyAscii)
    End Sub

    Private Sub txtGroupname_KeyPress(ByRef KeyAscii As Short) Handles txtGroupname.KeyPress
        KeyAscii = FilterKeyPressForName(KeyAscii)
    End Sub

    ''' <summary>
    ''' Enter (13) moves to the setup-code box and enables it first, since failed serial validation
    ''' disables it.
    ''' </summary>
    Private Sub txtLockSN_KeyPress(ByRef key As Short) Handles txtLockSN.KeyPress
        If key = 13 Then
            txtLockFRC.Enabled = True
            txtLockFRC.SetFocus()
        End If
    End Sub

    Private Sub txtLockFRC_KeyPress(ByRef key As Short) Handles txtLockFRC.KeyPress
        If key = 13 Then
            txtLockLocation.SetFocus()
        ElseIf key < 48 Or key > 57 Then
            If key <> 8 Then key = 0
        End If
    End Sub
    Private Sub txtLockLocation_KeyPress(ByRef key As Short) Handles txtLockLocation.KeyPress
        key = FilterKeyPressForName(key)
    End Sub
    Private Sub txtLockName_KeyPress(ByRef key As Short) Handles txtLockName.KeyPress
        key = FilterKeyPressForName(key)
    End Sub
    Private Sub txtDual_KeyPress(ByRef key As Short) Handles txtDual.KeyPress
        ' Each accepted digit in either dual box clears txtDual.Tag rather than the box's own Tag;
        ' rejected keys leave the Tag alone.
        If Not AscIsNumeric(key) Then key = 0
        If key <> 0 Then
            txtDual.Tag = ""
        End If
    End Sub
    Private Sub txtDualRetype_KeyPress(ByRef key As Short) Handles txtDualRetype.KeyPress
        If Not AscIsNumeric(key) Then key = 0
        If key <> 0 Then
            txtDual.Tag = ""
        End If
    End Sub
    ''' <summary>
    ''' The retype box clears the Tag of txtPIN, not its own.
    ''' </summary>
    Private Sub txtPINRetype_KeyPress(ByRef key As Short) Handles txtPINRetype.KeyPress
        If Not AscIsNumeric(key) Then key = 0
        If key <> 0 Then
            txtPIN.Tag = ""
        End If
    End Sub

    ''' <summary>
    ''' Refills lstGroupEdit from GroupDef and keeps the previous text selected if that group still
    ''' exists, otherwise selects the first entry. An empty table hides cmdAssign and leaves the
    ''' list empty; the Exit Sub inside Using still disposes the recordset.
    ''' </summary>
    Public Sub GroupsRefresh()
        Dim s As String = ""
        Dim exists As Boolean = False
        lblUsers.Caption = ""
        s = lstGroupEdit.Text
        lstGroupEdit.Clear()
        ResetFraAvail(Me)
        Dim Sql As String = "SELECT Groupname FROM GroupDef"
        Using rs As ADORecordset = db.ExecuteQuery(Sql)
            If rs.EOF Then
                cmdAssign.Visible = False
                Exit Sub
            End If
            cmdAssign.Visible = True
            Do While Not rs.EOF
                If s = rs.Fields!Groupname.Value Then
                    exists = True
                End If
                lstGroupEdit.AddItem(rs.Fields!Groupname.Value, -1)
                rs.MoveNext()
            Loop
            ' The s <> "" check keeps an empty previous selection from counting as found.
            If s <> "" And exists Then
                lstGroupEdit.Text = s
            Else
                lstGroupEdit.Text = lstGroupEdit.List(0)
            End If
        End Using
    End Sub

    Private Sub cmdChkAllDay_Click() Handles cmdChkAllDay.Click
        cmdChkAllDay_Clicked(Me)
    End Sub
    Private Sub cmdChkAllTimes_Click() Handles cmdChkAllTimes.Click
        cmdChkAllTimes_Clicked(Me)
    End Sub
    Private Sub chkSetTime_Click(ByRef Index As Short)
        chkSetTime_Clicked(Index, Me)
    End Sub
    Private Sub chkAllDay_Click(ByRef Index As Short)
        chkAllDay_Clicked(Index, Me)
    End Sub
    Private Sub cmbFromTime_Click(ByRef Index As Short)
        cmbFromTime_Clicked(Index, Me)
    End Sub
    Private Sub cmbToTime_Click(ByRef Index As Short)
        cmbToTime_Clicked(Index, Me)
    End Sub
    ''' <summary>
    ''' Any lookup failure returns an empty string, which DayTime_Refresh then places after "Group:
    ''' ".
    ''' </summary>
    Private Function GetGroupNameFromID(ByVal GID As Integer) As String
        Try
            Return GetSqlString("SELECT Groupname FROM GroupDef WHERE GroupDef.GroupID = " & GID)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Builds _dayTime from the pending restriction record, with one line per weekday from
    ''' GetDOW(0..6). Each line reads the day's F and T columns as the NoAccess marker, the
    ''' NoRestrictions marker, or a from-to time pair. A missing record yields NoRestrictions.
    ''' </summary>
    Public Sub DayTime_Refresh()
        Dim i As Short
        Dim str As String = ""
        Try
            Dim sql As String = $"SELECT DTR.* FROM DayTimeRestrictions AS DTR WHERE DTR.DTRID = {PendingDTRID}"
            Using rs As ADORecordset = db.ExecuteQuery(sql)
                With rs
                    If .EOF Then
                        _dayTime = NoRestrictions
                    Else
                        Dim norestrict As Boolean = True
                        Dim noaccessFlag As Boolean = True
                        _dayTime = ""
                        Try
                            For i = 0 To 6
                                str = GetDOW(i)
                                If .Fields(str & "F").Value = NoAccess Then
                                    _dayTime = _dayTime & str & "-No Access" & vbCrLf
                                    noaccessFlag = False
                                ElseIf .Fields(str & "F").Value = NoRestrictions Then
                                    _dayTime = _dayTime & str & "-No Restrictions" & vbCrLf
                                    norestrict = False
                                Else
                                    _dayTime = $"{_dayTime}{str}-{ .Fields(str & "F").Value} to { .Fields(str & "T").Value}{vbCrLf}"
                                    norestrict = False
                                    noaccessFlag = False
                                End If
                            Next
                        Catch ex As Exception
                            LogThisIDE(ex)
                        End Try
                        ' The flags collapse uniform weeks. norestrict survives only if every day
                        ' was NoAccess, and noaccessFlag survives only if every day was
                        ' NoRestrictions. For example, seven NoRestrictions days clear norestrict
                        ' but keep noaccessFlag, so the text becomes NoRestrictions.
                        If norestrict = True Then
                            _dayTime = NoAccess
                        ElseIf noaccessFlag = True Then
                            _dayTime = NoRestrictions
                        End If
                        ' A positive PendingGroupID prefixes the group name and a bare CR.
                        If PendingGroupID > 0 Then
                            _dayTime = String.Format("Group: {0}{1}{2}", GetGroupNameFromID(PendingGroupID), vbCr, _dayTime)
                        End If
                    End If
                End With
            End Using
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Every typed key is discarded; each text change recomputes the day-after label via
    ''' SetDayAfter.
    ''' </summary>
    Private Sub txtFromTime_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        KeyAscii = 0
    End Sub
    Private Sub txtFromTime_Change(ByRef Index As Short)
        SetDayAfter(Index, Me)
    End Sub
    ''' <summary>
    ''' Keyboard entry selects all the text once. A mouse entry clears the flag instead, and MouseUp
    ''' then selects all only if the click made no selection. LostFocus resets the flag so the next
    ''' entry repeats the cycle.
    ''' </summary>
    Private Sub txtFromTime_GotFocus(ByRef Index As Short)
        If Not txtFromTimeSelectedDone AndAlso Control.MouseButtons = MouseButtons.None Then
            txtFromTime(Index).SelectAll()
            txtFromTimeSelectedDone = True
        Else
            txtFromTimeSelectedDone = False
        End If
    End Sub
    Private Sub txtFromTime_LostFocus(ByRef Index As Short)
        txtFromTimeSelectedDone = False
    End Sub
    Private Sub txtFromTime_MouseUp(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single) ' set if #mouse select
        If Not txtFromTimeSelectedDone AndAlso txtFromTime(Index).SelectionLength = 0 Then
            txtFromTime(Index).SelectAll()
            txtFromTimeSelectedDone = True
        End If
    End Sub
    Private Sub txtToTime_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        KeyAscii = 0
    End Sub
    Private Sub txtToTime_Change(ByRef Index As Short)
        SetDayAfter(Index, Me)
    End Sub
    ''' <summary>
    ''' Same select-on-entry logic as txtFromTime, with its own flag.
    ''' </summary>
    Private Sub txtToTime_GotFocus(ByRef Index As Short)
        If Not txtToTimeSelectedDone AndAlso Control.MouseButtons = MouseButtons.None Then
            txtToTime(Index).SelectAll()
            txtToTimeSelectedDone = True
        Else
            txtToTimeSelectedDone = False
        End If
    End Sub
    Private Sub txtToTime_LostFocus(ByRef Index As Short)
        txtToTimeSelectedDone = False
    End Sub
    Private Sub txtToTime_MouseUp(ByRef Index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        If Not txtToTimeSelectedDone AndAlso txtToTime(Index).SelectionLength = 0 Then
            txtToTime(Index).SelectAll()
            txtToTimeSelectedDone = True
        End If
    End Sub

    ''' <summary>
    ''' Accepts only 1-9 and Backspace; 0 (48) is refused, so a typed value never contains a zero
    ''' digit.
    ''' </summary>
    Private Sub txtSuper_KeyPress(ByRef KeyAscii As Short) Handles txtSuper.KeyPress
        If (KeyAscii < 49 Or KeyAscii > 57) And KeyAscii <> 8 Then
            KeyAscii = 0
        End If
    End Sub

    ''' <summary>
    ''' Unlike txtSuper, this box accepts 0-9.
    ''' </summary>
    Private Sub txtTiltAlarmTime_KeyPress(ByRef KeyAscii As Short) Handles txtTiltAlarmTime.KeyPress
        If (KeyAscii < 48 Or KeyAscii > 57) And KeyAscii <> 8 Then
            KeyAscii = 0
        End If
    End Sub

    Private Sub txtTSALmins_KeyPress(ByRef KeyAscii As Short) Handles txtTSALmins.KeyPress
        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
        End If
    End Sub

    Private Sub txtTSALhrs_KeyPress(ByRef KeyAscii As Short) Handles txtTSALhrs.KeyPress
        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
        End If
    End Sub

    Private Sub txtUserName_KeyPress(ByRef KeyAscii As Short) Handles txtUserName.KeyPress
        KeyAscii = FilterKeyPressForName(KeyAscii)
    End Sub
    ''' <summary>
    ''' Reads the two characters at zero-based positions 6-7, so 0000001200000000 gives 12. A string
    ''' shorter than 8 characters throws.
    ''' </summary>
    Private Function GetHwStateByteFromSSN(ssn As String) As Byte
        Return CShort(ssn.Substring(6, 2))
    End Function

    Private Sub txtLockSN_Validated(sender As Object, e As EventArgs) Handles txtLockSN.Validated
        AcceptLockSerialNumberEntry()
    End Sub

    ''' <summary>
    ''' Acts only while adding a lock and only with non-blank text, after Validating has passed. The
    ''' serial is padded to 16 characters with "0" before the type checks.
    ''' </summary>
    Private Sub AcceptLockSerialNumberEntry()

        If _isAddingLock AndAlso Not String.IsNullOrWhiteSpace(txtLockSN.Text) Then
            txtLockSN.Text = PadString(txtLockSN.Text, 16, "0", 0)

            If _lvu.IsSsn(txtLockSN.Text) Then
                SetHardwareStateVariables(txtLockSN.Text)

                ' Hub locks take default LFML parameters for LockType, and multi-servo locks take
                ' multi-servo defaults. In both cases LatchToBe is ZAPped and replaced by a clone
                ' of LatchIs, so the pending values start equal to the defaults. Other lock types
                ' keep their current latch objects.
                If lvupdate.modUpdate.IsHubLock(txtLockSN.Text) Then
                    LatchIs = _lvu.GetDefaultLFMLParams(LockType)
                    LatchToBe.ZAP()
                    LatchToBe = LatchIs.clone()
                ElseIf IsMultiServo(txtLockSN.Text) Then
                    LatchIs = _lvu.GetDefaultMultiServoLFParams()
                    LatchToBe.ZAP()
                    LatchToBe = LatchIs.clone()
                End If
            End If

            EnableLockFields(True, True)
            XLog("Robin State - AcceptLockSerialNumberEntry: EnableLockFields()", "", "DEBUG")
            ' Once accepted, the serial box is disabled and focus moves to the setup code.
            txtLockSN.Enabled = False
            txtLockFRC.SetFocus()
        End If
    End Sub

    ''' <summary>
    ''' Cancels leaving the box unless the text is 8-16 digits; blank text passes. The setup-code
    ''' box is disabled until Enter re-enables it.
    ''' </summary>
    Private Sub txtLockSN_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txtLockSN.Validating
        If _isAddingLock AndAlso Not String.IsNullOrWhiteSpace(txtLockSN.Text) AndAlso Not (New Regex("^[0-9]{8,16}$").IsMatch(txtLockSN.Text)) Then
            e.Cancel = True
            FormHelper.ModalMsgError("The serial number must be an 8- to 16-digit numeric.")
            txtLockFRC.Enabled = False
            txtLockSN.Select(0, txtLockSN.Text.Length)
        End If
    End Sub

    ''' <summary>
    ''' Non-blank codes whose Len6 is below 4 are refused; blank passes.
    ''' </summary>
    Private Sub txtLockFRC_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txtLockFRC.Validating
        If _isAddingLock AndAlso Not String.IsNullOrWhiteSpace(txtLockFRC.Text) AndAlso Len6(txtLockFRC.Text) < 4 Then
            e.Cancel = True
            FormHelper.ModalMsgError("The Setup Code must be at least 4 digits long or be left blank.")
            SelectText(txtLockFRC)
        End If
    End Sub

    ''' <summary>
    ''' With no connected lock, the update time is recorded for the displayed serial so the lock
    ''' syncs on its next connection. Otherwise the connected lock is updated now. Click events stay
    ''' disabled until Finally, and the read/write form is refreshed if it is open.
    ''' </summary>
    Private Sub cmdReSync_Click() Handles cmdReSync.Click
        Try
            EnableFormClickEvents(False)
            If GetConnectedSnFirst() = "" Then
                SetUpdateTime(txtLockSN.Text)
                FormHelper.ModalMsgInfo("Lock will update upon next connection.")
            Else
                UpdateConnectedLock(True, 12)
            End If
            RefreshCurrentTab()
            If IsReadWriteOpen Then
                My.Forms.eLock2_frmReadWrite.RefreshForm()
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            EnableFormClickEvents(True)
        End Try
    End Sub

    ''' <summary>
    ''' Checking hides the super and dual options, sets super to 1, unchecks both, and removes the
    ''' user named in txtUserName from groups. Unchecking only shows the options again.
    ''' </summary>
    Private Sub chkFCUser_CheckedChanged(sender As Object, e As EventArgs) Handles chkFCUser.CheckedChanged
        chkSuper.Visible = Not chkFCUser.Checked
        chkDual.Visible = Not chkFCUser.Checked
        If chkFCUser.Checked Then
            txtSuper.Text = "1"
            chkSuper.Checked = False
            chkDual.Checked = False
            Dim id As Integer = GetUserIdFromName(txtUserName.Text)
            modAccessRights.RemoveUsersFromGroup(New Integer() {id})
        End If
    End Sub

    ''' <summary>
    ''' cmdTemp appears only when checked and _stateTemp is 2; unchecking always hides it. Voltage
    ''' options are reconfigured in both cases.
    ''' </summary>
    Private Sub chkTempLock_CheckedChanged(sender As Object, e As EventArgs) Handles chkTempLock.CheckedChanged
        If chkTempLock.Checked Then
            If _stateTemp = 2 Then
                cmdTemp.Visible = True
            End If
        Else
            cmdTemp.Visible = False
        End If
        ConfigMyVoltageOptionsFrame()
    End Sub

    ''' <summary>
    ''' Selecting text in the completed box sends focus back to tvLeft.
    ''' </summary>
    Private Sub rtbARCompleted_SelectionChanged(sender As Object, e As EventArgs) Handles rtbARCompleted.SelectionChanged
        tvLeft.Focus()
    End Sub

    ''' <summary>
    ''' Shows LockOptionsForm modally for the displayed serial, with _subFormOpen True while the
    ''' dialog is shown. OK runs save cleanup and then updates the connected lock; Using disposes
    ''' the dialog.
    ''' </summary>
    Private Sub btnAdv_Click() Handles btnAdv.Click
        Dim jc As jCollection = LocksController.GetJcObject(txtLockSN.Text)
        Using frm As New LockOptionsForm(_product, jc, txtLockSN.Text)

        _subFormOpen = True
        Dim result = frm.ShowDialog(Me)
        _subFormOpen = False
        If result = DialogResult.OK Then
            DoSaveLockCleanup()
            UpdateConnectedLock(False, 12)
        End If
        End Using
    End Sub

End Class
