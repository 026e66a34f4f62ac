' Lists the locks from the database, marks which ones are connected and drives a tabbed form: tab
' 0 is the lock list, tab 1 the slot display, tab 2 the entry logs and tab 3 the settings.
' `lvLocks_Click` keeps `_lockname` and `_selectedLsn` in step with the highlighted row.
' `RefreshForm`, `SelectLogOfSelected` and the slot sync read those fields, so the selection must
' be synced before they run. Both audit lists write each line as a name padded to 16 characters
' followed by a date, and the click and selection code parse that layout back. `LoadSlotBoxes`
' must create the slot label elements before `ShowSlotBox` or `HideSlotBox` index them.
#Region "Imports"

Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library

Imports System.Text.RegularExpressions
Imports DorteTia.VBLibrary

Imports ZenteBex.DateNetCode

Imports DorteTia.LightOdbc
Imports lvupdate
Imports ZenteBex.VB6Winsock
Imports ZenteBex.LockView.Exceptions
Imports ZenteBex.LockView.Resources
Imports ZenteBex.LockView.Helpers
Imports IxlaLix.Product
Imports System.Linq
Imports IxlaLix.Helper

#End Region

Partial Friend Class eLock2_frmReadWrite
    Inherits DorteTia.VB6Library.VB6Form

#Region "Public Declares"

    ''' <summary>
    ''' Cleared on every audit list refresh and every log click, then set to the SessionID of the
    ''' first unarchived EntryLogHistory row whose LockName matches the clicked line's name.
    ''' </summary>
    Dim _currentSessionId As String = ""

#End Region

#Region "Private Declares"

    ''' <summary>
    ''' Name of the selected lock; set or cleared together with `_selectedLsn`, only in
    ''' `lvLocks_Click` and in `LoadLocks` when the table is empty.
    ''' </summary>
    Dim _lockname As String = ""

    ''' <summary>
    ''' Serial of the selected lock, read from column 1 of the list. When it is empty, `RefreshForm`
    ''' sends tabs 1 and 3 back to tab 0.
    ''' </summary>
    Private _selectedLsn As String = ""
    '----------------------------------------------------------------

#End Region

#Region "Controls"

#End Region

#Region "Lock Stuff"

    ''' <summary>
    ''' Rebuilds the lock list from the Locks table. Connected locks get icon 2, bold and red; the
    ''' others get icon 1. The selection goes to the last connected row, else to the previously
    ''' selected name, else to the first row. Example: A (not connected), B (connected), C
    ''' (connected) gives j = 3, so C is selected whatever was selected before. It ends by calling
    ''' `lvLocks_Click` so the selection fields match the new list.
    ''' </summary>
    Private Sub LoadLocks()
        Try
            Dim rs As New ADORecordset
            Dim n As Integer
            Dim j As Short = 0
            Dim curLock As String = ""
            '----------------------------------------------
            If lvLocks.ListItems.Count > 0 Then
                ' The old selection is read only when there are rows, so it can be restored by
                ' name after Clear.
                If lvLocks.SelectedItem.Index > 0 Then curLock = lvLocks.ListItems(lvLocks.SelectedItem.Index).Text
            End If
            lvLocks.ListItems.Clear()
            rs.Open("SELECT LockSN, LockName FROM Locks order by LockName", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
            ' With an empty table, the selection state is cleared and the lock type reset, and the
            ' method returns without calling `lvLocks_Click`.
            If rs.RecordCount = 0 Then
                _selectedLsn = ""
                _lockname = ""
                SetMyLockTypeByte(DefaultLocktype)
                AlterMyLooks()
                rs.Close()
                Exit Sub
            End If
            '------------------
            ClearUnitsArrays()
            Dim msg As String = "L"
            Dim additionalInfo As String = "L:"
            Dim myWinsock As Winsock = Nothing
            ' Sent after `ClearUnitsArrays` and before the loop calls `LockIsConnected` for each
            ' row; keep this order if either call moves.
            SendTCPmsg(msg, additionalInfo, myWinsock, 15)
            n = VB6ArrayMethods.UBound6(LocksSn, 1)
            '----------
            Cursor = Cursors.WaitCursor
            '----------
            Do Until rs.EOF
                If LockIsConnected(rs.Fields("LockSN").Value, False) Then
                    lvLocks.ListItems.Add(-1, Nothing, rs.Fields("LockName").Value, 0, 2)
                    j = CShort(lvLocks.ListItems.Count)
                    lvLocks.ListItems(lvLocks.ListItems.Count).Bold = True
                    lvLocks.ListItems(lvLocks.ListItems.Count).ForeColor = System.Drawing.Color.Red
                Else
                    lvLocks.ListItems.Add(-1, Nothing, rs.Fields("LockName").Value, 0, 1)
                End If
                ' Column 1 holds the serial; `lvLocks_Click` reads it back from SubItems(1), so
                ' both indexes must match.
                lvLocks.ListItems(lvLocks.ListItems.Count).SubItems(1) = rs.Fields("LockSN").Value
                rs.MoveNext()
            Loop
            rs.Close()
            '-----------------------
            n = lvLocks.ListItems.Count
            '-----------------------
            If n > 0 Then
                If j > 0 Then
                    lvLocks.SelectedItem = lvLocks.ListItems(j)
                ElseIf curLock = "" Then
                    lvLocks.SelectedItem = lvLocks.ListItems(1)
                Else
                    Dim idx As Integer = 1
                    Dim found As Boolean = False
                    ' Linear search that stops at the first row with the remembered text, so with
                    ' duplicate names the first one wins.
                    Do Until idx > n Or found
                        If lvLocks.ListItems(idx).Text = curLock Then
                            found = True
                            lvLocks.SelectedItem = lvLocks.ListItems(idx)
                        End If
                        idx = idx + 1
                    Loop
                    ' The remembered lock no longer exists, so the first row is used instead.
                    If found = False Then lvLocks.SelectedItem = lvLocks.ListItems(1)
                End If
                lvLocks.ListItems(lvLocks.SelectedItem.Index).EnsureVisible()
            End If
            If lvLocks.Enabled Then lvLocks.SetFocus()
            '--------
            lvLocks_Click()
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while tab 0 is showing. The row whose text equals conn is marked connected and
    ''' selected; the row equal to disconn is marked disconnected. Each argument is blanked once it
    ''' matches, so only its first matching row changes, and the loop stops as soon as both are
    ''' handled. Example: conn = "Door1" and disconn = "" stops right after Door1 is updated.
    ''' </summary>
    Public Sub UpdateFrmRWConnStatus(ByVal conn As String, ByVal disconn As String)
        If SSTab1.Tab = 0 Then
            '----------------
            Dim n, i As Integer
            i = 1
            Dim processed As Boolean = False
            n = lvLocks.ListItems.Count
            Do Until i > n Or processed
                '-------------------
                If lvLocks.ListItems(i).Text = conn Then
                    lvLocks.ListItems(i).SmallIcon = 2
                    lvLocks.ListItems(i).Bold = True
                    lvLocks.ListItems(i).ForeColor = System.Drawing.Color.Red
                    lvLocks.SelectedItem = lvLocks.ListItems(i)
                    lvLocks.ListItems(i).EnsureVisible()
                    conn = ""
                    If disconn = "" Then
                        processed = True
                    End If
                End If
                '-------------------
                If lvLocks.ListItems(i).Text = disconn Then
                    lvLocks.ListItems(i).SmallIcon = 1
                    lvLocks.ListItems(i).Bold = False
                    lvLocks.ListItems(i).ForeColor = System.Drawing.Color.Black
                    disconn = ""
                    If conn = "" Then
                        processed = True
                    End If
                End If
                '-------------------
                i = i + 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' List lines start with a name padded to 16 characters, so the trimmed left 16 characters give
    ''' the name back. Single quotes are doubled to keep the SQL literal intact. The Finally block
    ''' closes the recordset even after Exit Sub.
    ''' </summary>
    Private Sub lstEntryLog_Click() Handles lstEntryLog.Click
        Dim rs As New ADORecordset
        Try
            Dim userInfo As String = ""
            '
            _currentSessionId = ""
            userInfo = Trim(Strings.Left(lstEntryLog.Text, 16))
            rs.Open("SELECT SessionID FROM EntryLogHistory WHERE LockName='" + Replace(userInfo, "'", "''") + "' AND Archived=0", db, ADOCursorTypeEnum.adOpenStatic,
                    ADOLockTypeEnum.adLockReadOnly, -1)
            If Not rs.EOF Then
                _currentSessionId = rs.Fields("SessionID").Value
            End If
            Exit Sub
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            rs.Close()
            rs = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A double-click opens the audit trail for the session found by the preceding click.
    ''' </summary>
    Private Sub lstEntryLog_DblClick() Handles lstEntryLog.DblClick
        Call DoViewAuditTrail()
    End Sub

    ''' <summary>
    ''' Copies the highlighted row's name and serial into the fields. The lock type byte comes from
    ''' the serial through `Utility.GetByteLockTypeFromSN`, or the default type when the list is
    ''' empty, and `AlterMyLooks` then applies it.
    ''' </summary>
    Public Sub lvLocks_Click() Handles lvLocks.Click
        If lvLocks.ListItems.Count = 0 Then
            _selectedLsn = ""
            _lockname = ""
            SetMyLockTypeByte(DefaultLocktype)
        Else
            _lockname = lvLocks.ListItems(lvLocks.SelectedItem.Index).Text
            _selectedLsn = lvLocks.ListItems(lvLocks.SelectedItem.Index).SubItems(1)
            SetMyLockTypeByte(Utility.GetByteLockTypeFromSN(_selectedLsn))
        End If
        AlterMyLooks()
    End Sub

    ''' <summary>
    ''' prev is the tab being left; leaving tab 2 saves the auto-archive interval. The tab control
    ''' stays hidden while DoEvents runs and the form refreshes, and the refresh happens only while
    ''' cmdClose is enabled.
    ''' </summary>
    Private Sub SSTab1_Click(ByRef prev As Short) Handles SSTab1.Click
        SSTab1.Visible = False
        If prev = 2 Then
            '-----------------------------------------
            SaveAutoArchiveInterval()
        End If
        VB6Methods.DoEvents6()
        If cmdClose.Enabled = True Then
            RefreshForm()
        End If
        SSTab1.Visible = True
    End Sub

    ''' <summary>
    ''' Disables the clickable controls, loads `_product` for the selected serial, then loads
    ''' whatever the current tab needs. Tabs 1 and 3 need a selected lock; without one the form
    ''' switches to tab 0 and exits. The Finally block re-enables the controls even on that early
    ''' exit. Errors go to `LogThisIDE` rather than a message box.
    ''' </summary>
    Public Sub RefreshForm()
        EnableClickableControls(False, True)
        _product = ProductHelper.GetByLsn(_selectedLsn)
        Try
            '------------------
            If SSTab1.Tab = 1 Or SSTab1.Tab = 3 Then
                If _selectedLsn <> "" Then
                    If SSTab1.Tab = 3 Then
                        ClearTab3()
                    End If
                Else
                    SSTab1.Tab = 0
                    Exit Sub
                End If
            End If
            '----------------
            Select Case SSTab1.Tab
                Case 0
                    Call LoadLocks()
                Case 1
                    Dim locksLibrary As New ZenteBex.lvupdate.clsUpdate
                    ' The slots are synced for this serial before the slot arrays are refreshed,
                    ' so the display reads the synced data.
                    Call locksLibrary.SyncLockSlots(_selectedLsn)
                    Call RefreshSlotArrays()
                Case 2
                    Call ShowAutoArchive()
                    ' The lock view also highlights the selected lock's entry; the user view has
                    ' no lock to match.
                    If optLock.Value Then
                        Call RefreshLockAuditList()
                        Call SelectLogOfSelected()
                    Else
                        Call RefreshUserAuditList()
                    End If
                Case 3
                    Call GetSettings()
            End Select
            '----------------
            If SSTab1.Tab <> 0 Then Call lvLocks_Click()
            Exit Sub
        Catch ex As Exception
            Call LogThisIDE(ex)
        Finally
            Call EnableClickableControls(True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first log line whose trimmed first 16 characters equal `_lockname`; with no
    ''' match or an empty list, the selection is left alone.
    ''' </summary>
    Private Sub SelectLogOfSelected()
        '--------------------------------
        Dim itmCnt As Integer = lstEntryLog.ListCount
        If itmCnt = 0 Then Return
        Dim cnt As Integer
        cnt = 0
        Dim done As Boolean = False
        Do Until done Or cnt >= itmCnt
            If Trim(Strings.Left(lstEntryLog.List(CShort(cnt)), 16)) = _lockname Then
                done = True
                lstEntryLog.ListIndex = cnt
                lstEntryLog.Selected(cnt) = True
            End If
            cnt = cnt + 1
        Loop
    End Sub

    ''' <summary>
    ''' Delete, archive and temp-log buttons apply only to lock logs, so they are enabled here and
    ''' disabled in the user view.
    ''' </summary>
    Private Sub optLock_Click() Handles optLock.Click
        Call RefreshLockAuditList()
        cmdDeleteLockLog.Enabled = True
        cmdViewArchive.Enabled = True
        cmdViewTempLogs.Enabled = True
        lblListHeader.Caption = "Lock Name"
    End Sub

    Private Sub optUser_Click() Handles optUser.Click
        Call RefreshUserAuditList()
        cmdDeleteLockLog.Enabled = False
        cmdViewArchive.Enabled = False
        cmdViewTempLogs.Enabled = False
        lblListHeader.Caption = "User Name"
    End Sub

    ''' <summary>
    ''' Unions current and archived entry logs (UNION also drops duplicate rows) and shows each
    ''' user's latest entry date, skipping 'N/A' and empty names. BeginUpdate is paired with
    ''' EndUpdate in Finally, so redrawing resumes even after an error.
    ''' </summary>
    Public Sub RefreshUserAuditList()
        Try
            _currentSessionId = ""
            lstEntryLog.BeginUpdate()
            lstEntryLog.Clear()
            Me.fraLogList.Caption = "Entry Log for all Users"

            Dim sqlCommand As String =
                    "SELECT Username, MAX(DateofEntry) AS DOE FROM (Select Username, DateofEntry FROM EntryLog UNION Select Username, DateofEntry " &
                    "FROM EntryLogarchive) as ELU " &
                    "WHERE Username <>'N/A' AND Username <>'' " &
                    "GROUP BY Username ORDER BY Username"
            Using rs = GetWaitForRS(sqlCommand, 60)
                Do Until rs.EOF
                    With lstEntryLog
                        .AddItem(PadString(rs.Fields("UserName").Value, 16, " ", Align.LEFT_JUSTIFY) + "  " + ShowDate(CDate(rs.Fields("DOE").Value), True, True), -1)
                    End With
                    rs.MoveNext()
                Loop
            End Using
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            lstEntryLog.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' One line per unarchived EntryLogHistory row, ordered by lock name, in the same padded layout
    ''' that `lstEntryLog_Click` and `SelectLogOfSelected` parse.
    ''' </summary>
    Public Sub RefreshLockAuditList()
        Try
            _currentSessionId = ""
            lstEntryLog.BeginUpdate()
            lstEntryLog.Clear()
            Me.fraLogList.Caption = "Historical Log for all Locks"

            Dim sqlCommand As String =
                    "SELECT DateTimeRead, Lockname FROM EntryLogHistory " &
                    "WHERE Archived = 0 " &
                    "ORDER BY Lockname"
            Using rs = db.ExecuteQuery(sqlCommand)
                Do Until rs.EOF
                    With lstEntryLog
                        .AddItem(PadString(rs.Fields("lockname").Value, 16, " ", Align.LEFT_JUSTIFY) + "  " + ShowDate(CDate(rs.Fields("DateTimeRead").Value), True, True), -1)
                    End With
                    rs.MoveNext()
                Loop
            End Using
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            lstEntryLog.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Indexes at or above `_maxRowsDisplayable` are ignored. The seven value labels get their fore
    ''' colour reset to FromArgb(0) before the row is made visible.
    ''' </summary>
    Private Sub ShowSlotBox(ByVal idx As Short)
        Try
            If idx >= _maxRowsDisplayable Then Exit Sub

            lblU(idx).ForeColor = System.Drawing.Color.FromArgb(CInt(&H0S))                   'black
            lblRU(idx).ForeColor = System.Drawing.Color.FromArgb(CInt(&H0S))                   'black
            lblAT(idx).ForeColor = System.Drawing.Color.FromArgb(CInt(&H0S))                   'black
            lblRAT(idx).ForeColor = System.Drawing.Color.FromArgb(CInt(&H0S))                  'black
            lblSuper(idx).ForeColor = System.Drawing.Color.FromArgb(CInt(&H0S))                'black
            lblRSuper(idx).ForeColor = System.Drawing.Color.FromArgb(CInt(&H0S))               'black
            lblGp(idx).ForeColor = System.Drawing.Color.FromArgb(CInt(&H0S))                   'black

            lblLockSlot(idx).Visible = True
            lblDBslot(idx).Visible = True
            lblU(idx).Visible = True
            lblRU(idx).Visible = True
            lblAT(idx).Visible = True
            lblRAT(idx).Visible = True
            lblSuper(idx).Visible = True
            lblRSuper(idx).Visible = True
            lblGp(idx).Visible = True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' No bounds check, so idx must be an element already created by `LoadSlotBoxes`.
    ''' </summary>
    Private Sub HideSlotBox(ByVal idx As Short)
        lblLockSlot(idx).Visible = False
        lblDBslot(idx).Visible = False
        lblU(idx).Visible = False
        lblRU(idx).Visible = False
        lblAT(idx).Visible = False
        lblRAT(idx).Visible = False
        lblSuper(idx).Visible = False
        lblRSuper(idx).Visible = False
        lblGp(idx).Visible = False
    End Sub

    ''' <summary>
    ''' Creates elements 1 to 24 of each label array from element 0 and places them in rows. Each
    ''' row has two lines LB_TALL apart, and rows are LB_GAP apart. Example: lblU(0).Top = 1000
    ''' gives row 1 tops of 1600 and 1870, with lblGp at 1735; row 2 starts at 2200. Every row
    ''' starts hidden, and any exception is swallowed.
    ''' </summary>
    Public Sub LoadSlotBoxes()
        Const LB_GAP As Integer = 600
        Const LB_TALL As Integer = 270
        '-----------------------------------------------------------
        Try
            Dim rowsToDisplay As Short = 24
            For i As Short = 1 To rowsToDisplay
                lblLockSlot.Load(i)
                lblDBslot.Load(i)
                lblU.Load(i)
                lblRU.Load(i)
                lblAT.Load(i)
                lblRAT.Load(i)
                lblSuper.Load(i)
                lblRSuper.Load(i)
                lblGp.Load(i)
            Next i
            '---------------
            Dim dotOffset As Integer = CInt(lblU(0).Top)
            For idx As Short = 1 To rowsToDisplay
                dotOffset = dotOffset + LB_GAP
                Dim groupLeftOffset As Integer = dotOffset + LB_TALL
                '-------------------------------------------------
                lblLockSlot(idx).Left = lblLockSlot(0).Left
                lblLockSlot(idx).Top = dotOffset
                lblDBslot(idx).Left = lblDBslot(0).Left
                lblDBslot(idx).Top = groupLeftOffset
                '---------------------------------
                lblU(idx).Left = lblU(0).Left
                lblU(idx).Top = dotOffset
                lblRU(idx).Left = lblRU(0).Left
                lblRU(idx).Top = groupLeftOffset
                lblAT(idx).Left = lblAT(0).Left
                lblAT(idx).Top = dotOffset
                lblRAT(idx).Left = lblRAT(0).Left
                lblRAT(idx).Top = groupLeftOffset
                lblSuper(idx).Left = lblSuper(0).Left
                lblSuper(idx).Top = dotOffset
                lblRSuper(idx).Left = lblRSuper(0).Left
                lblRSuper(idx).Top = groupLeftOffset
                lblGp(idx).Left = lblGp(0).Left
                ' Integer division places the group label midway between the row's two lines.
                lblGp(idx).Top = (dotOffset + groupLeftOffset) \ 2
                Call HideSlotBox(idx)
            Next idx
            Exit Sub
        Catch ex2 As System.Exception
        End Try
    End Sub

#End Region


#Region "Event Handlers"

    Private Sub tmrDelayRebuildSlots_Timer() Handles tmrDelayRebuildSlots.Timer
        ' Disabled first so each start of the timer gives one rebuild; the rebuild runs only while
        ' the slot tab is showing.
        tmrDelayRebuildSlots.Enabled = False
        If SSTab1.Tab = 1 Then
            Call RebuildSlotDisplay()
        End If
    End Sub


    Private Sub txtAutoArchive_Change() Handles txtAutoArchive.Change
        Call SetArchiveNowToolTip()
    End Sub

    ''' <summary>
    ''' Scrolling restarts a 200 delay on the timer instead of rebuilding at once, and only while
    ''' `IsReadWriteOpen` is true.
    ''' </summary>
    Private Sub vsbSlots_ValueChanged(sender As Object, e As EventArgs) Handles vsbSlots.ValueChanged
        If IsReadWriteOpen Then
            Call StartRebuildTimer(200)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The scroll bar appears only when there are more slots than visible rows, and one page step
    ''' equals the visible rows. Example: 12 rows and 30 slots show the bar with LargeChange 12.
    ''' </summary>
    Private Sub ShowVsbSlots()
        Try
            If _maxRowsDisplayable < _slots.Count Then
                vsbSlots.LargeChange = _maxRowsDisplayable
                vsbSlots.Visible = True
            Else
                vsbSlots.Visible = False
            End If
        Catch ex As System.Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

#Region "Constructors"

    ''' <summary>
    ''' Runs once before any instance, so the VB6 support library is initialized before the controls
    ''' are built.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

#End Region

End Class
