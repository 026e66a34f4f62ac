Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Partial Friend Class eLock2_frmLockUser
    Inherits DorteTia.VB6Library.VB6Form

#Region "          DESCRIPTION OF ERROR NUMBERS USED IN THIS FORM"
    '-----------------------------------------------------------------------------------
    '=========================== LockUser Form Error Numbers ===========================
    '-----------------------------------------------------------------------------------
    'ALIN90, AALL2LL, ALIN105,
    'ALOUT52, ALOUT90, ALOUT105
#End Region

#Region "Public Constants/Strings"

#End Region

#Region "Controls"
    Public WithEvents cmdRefresh As VB6CommandButton
    Public WithEvents cmdReport As VB6CommandButton
#End Region

#Region "Public Class Level Variables"

#End Region

#Region "Private Class Level Variables"
    'Delcare this as a dynamic variable to resolve issues with trying to edit 
    'new or deleted users, as well as just deleted users

    'Declare tooltip variable
    Private Sub PRIRALIXToolTip_Popup(sender As Object, e As PopupEventArgs) Handles PriralixTooltip.Popup
        e.ToolTipSize = New System.Drawing.Size(189, 129)
    End Sub

    'Declare tvTreeviewName_Click(node) to highlight previous or next node and ShowAccessToSelectedNode()

    'Declare this as a dynamic variable to help highlight latches and slave locks in left tree

    'Track whether or not the group name field is enabled for edit
#End Region

#Region "priralixToolTip MouseHover and MouseLeave Subs"

    Private Sub cmdPRIRALIXToolTip_MouseHover(ByVal sender As System.Object,
                                           ByVal e As System.EventArgs) Handles cmdPRIRALIXToolTip.MouseHover
        PriralixTooltip.Active = True
        ' The offsets are in twips and are converted to pixels for Show. At 15 twips per pixel,
        ' 600 twips is 40 pixels. The tooltip text is _dayTime.
        PriralixTooltip.Show(_dayTime, Me,
                        New System.Drawing.Point(CInt((cmdPRIRALIXToolTip.Left - 600) / Screen6.TwipsPerPixelX),
                                                 CInt((cmdPRIRALIXToolTip.Top - 1710) / Screen6.TwipsPerPixelY)))
    End Sub

    Private Sub cmdPRIRALIXToolTip_MouseLeave(ByVal sender As System.Object,
                                           ByVal e As System.EventArgs) Handles cmdPRIRALIXToolTip.MouseLeave
        PriralixTooltip.Active = False
    End Sub
#End Region

#Region "Toggle Form Clicks Enabled Property"

    Public Sub EnableFormClickEvents(Optional enable As Boolean = True)
        Me.cmdRefresh.Enabled = enable
        Me.cmdClose.Enabled = enable
        Me.cmdReport.Enabled = enable
        EnableFrmMain(enable)

        ' Only the controls on the visible tab are toggled.
        Select Case Me.SSTab1.Tab
            Case eTabNums.TabUser
                EnableUserTabClickEvents(enable)
            Case eTabNums.TabGroup
                EnableGroupControls(enable)
        End Select
    End Sub
#End Region

#Region "Refresh Button Click Event"

    Private Sub cmdRefresh_Click() Handles cmdRefresh.Click
        Try
            ' The buttons are disabled while the refresh runs. The Finally block enables them
            ' again even when the refresh fails.
            EnableFormClickEvents(False)

            'Refresh the LockAccess table input
            UpdateConnectedLock(True, 22)

            'Refresh the current tab and the ReadWrite Form, if needed
            RefreshCurrentTab()
            If IsReadWriteOpen Then
                eLock2_frmReadWrite.RefreshForm()
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            EnableFormClickEvents(True)
        End Try
    End Sub

#End Region

#Region "Report Button Click Event"

    Private Sub cmdReport_Click() Handles cmdReport.Click
        If Me.optUsersLeft.Value = True Then
            ' Tag tells frmARReport which list is on the left: U for users, L for locks.
            frmARReport.Tag = "U"
        Else
            frmARReport.Tag = "L"
        End If
        frmARReport.Show(vbModal)
    End Sub
#End Region

#Region "tvAccess and tvNoAccess Subs"

    '-----------------------------------------------------------------------------------
    '================================== Treeview Events ================================
    '-----------------------------------------------------------------------------------

    'Outline and access the "Locks Left" or "Users Left" treeview whenever a node is collapsed
    Private Sub tvLeft_Collapse(ByVal node As VB6Node) Handles tvLeft.Collapse
        ' Collapsing a node selects it, so the access trees follow the collapsed node.
        node.Selected = True
        ShowAccessToSelectedNode()
    End Sub

    Private Sub tvAccess_Click() Handles tvAccess.Click
        PreventFalseHighlight(tvAccess, _selAccess)
    End Sub

    'Add Undo to click event when an item has not been selected 6/26/07
    'Moved from tvLeft_Click().  Since hidden Nodes cannot receive Click events,
    '   this was the only way to trap the event and do something with it.
    Private Sub tvLeft_NodeClick(ByVal node As VB6Node) Handles tvLeft.NodeClick
        Try
            'Outline and access the "Locks Left" or "Users Left" treeview whenever a node is collapsed
            Me.Cursor = Cursors.WaitCursor

            'Enable the proper command buttons if anything is selected
            ShowAccessToSelectedNode()

            'Highlight Previous Node
            If _highlightIdx > 0 Then _
                    Me.tvLeft.Nodes(_highlightIdx).BackColor = SystemColors.Window

            _highlightIdx = 0

            ' Only a lock or latch node with latch number above 1 on a MainCartPlus lock gets a
            ' highlight, and the highlight goes on its latch 1 node. Every other click leaves
            ' _highlightIdx at 0, meaning no highlight.
            If GetLatchNumFromNode(node) > 1 Then
                If NodeIsLock(node) OrElse NodeIsLatch(node) Then
                    If IsMainCartPlus(GetLsnFromName(GetNameFromNode(node, False))) Then
                        _highlightIdx = Me.GetL1NodeIdxFromNode(node)
                    End If
                End If
            End If

            If _highlightIdx > 0 Then Me.tvLeft.Nodes(_highlightIdx).BackColor = System.Drawing.SystemColors.Highlight
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Walks back through earlier sibling nodes until one has latch number 1 and returns its index.
    ''' If no such node exists it returns -1, which the caller's "&gt; 0" test treats as nothing to
    ''' highlight.
    ''' </summary>
    Private Function GetL1NodeIdxFromNode(ByVal node As VB6Node) As Short
        Dim prevNode As VB6Node = node.Previous
        Dim iRetIndex As Short = -1
        Do While Not prevNode Is Nothing And iRetIndex < 0
            If GetLatchNumFromNode(prevNode) = 1 Then
                iRetIndex = prevNode.Index
            End If
            prevNode = prevNode.Previous
        Loop

        Return iRetIndex
    End Function

    '----------------------------------------------------------------------------
    'Description:   Prevent treeview from highlighting selected items when its
    '               opposite treeview is clicked
    '----------------------------------------------------------------------------
    Private Sub tvNoAccess_Click() Handles tvNoAccess.Click
        PreventFalseHighlight(tvNoAccess, _selNoAccess)
    End Sub

    Private Sub tvAccess_NodeClick(ByVal node As VB6Node) Handles tvAccess.NodeClick
        ' Selection is kept by _selAccess, which is what SelCount and SelectAllRootNodes read
        ' later.
        _selAccess.NodeClick(node)
    End Sub

    Private Sub tvNoAccess_NodeClick(ByVal node As VB6Node) Handles tvNoAccess.NodeClick
        _selNoAccess.NodeClick(node)
    End Sub

    Private Sub tvAccess_DblClick() Handles tvAccess.DblClick
        ' Only a single selected node acts on double-click, so a multi-selection is never moved by
        ' a stray double-click.
        If _selAccess.SelCount = 1 Then RemoveAccess()
    End Sub

    Private Sub tvNoAccess_DblClick() Handles tvNoAccess.DblClick
        If _selNoAccess.SelCount = 1 Then AddAccess()
    End Sub

#End Region

#Region "FillCmbTz Sub"
    '------------------------------------------------------------------------
    ' Populate the Time Zone combobox from the TimeZone table.
    '------------------------------------------------------------------------
    Private Sub FillCmbTz()
        ' Retrieve the time zone names from the db
        Dim tzList As String() = GetTzNameArray()

        ' Populate the combobox
        For idx As Short = 0 To tzList.Length - 1
            Me.cmbTZ.AddItem(tzList(idx))
        Next

        ' Set the combobox index to match
        SetCmbTZIndexFromStringMatch(cmbTZ, GetDefaultTzName())

    End Sub
#End Region

#Region "chkDual_Click() Sub"
    '------------------------------------------------------------------------
    ' Description:  Enable or disable the Dual code controls.
    '------------------------------------------------------------------------
    Private Sub chkDual_Click() Handles chkDual.Click
        If Me.chkDual.Checked = True Then
            Me.fraDual.Visible = True
            ' Focus moves to the dual code box only if it can take input.
            If Me.txtDual.Enabled Then Me.txtDual.SetFocus()
        Else
            Me.fraDual.Visible = False
            ' Unchecking hides the dual frame and clears its text box.
            Me.ClearTxtDual(False)
        End If
    End Sub
#End Region

    Private Sub ConfigMyVoltageOptionsFrame()
        ' Bit 32 of LockType is passed as a flag, together with the type tests on the serial
        ' number in txtLockSN.
        ConfigOptions(Me, chkTempLock.Checked, bfrmLUAddEdit, (LockType And 32) <> 0, IsMetro(txtLockSN.Text), IsPelnoren(txtLockSN.Text), IsNarc(txtLockSN.Text))
    End Sub

#Region "Groups: Print, Add/Edit/Remove and SaveGroup subroutines"

    Private Sub PrintGroupPageHeader(ByVal name As String)
        Dim sHeader As String = ""

        Printer6.FontItalic = True
        Printer6.FontBold = True
        sHeader = "    " & "Group Report" & "    -    " & "Group Name: " & name & "    -    " & "Print Date: " _
                      & ShowDate(Now, True, False) & "    -    " & "By: " & OperatorName
        Printer6.PrintLine(vbCr & vbCr & sHeader & vbCrLf)
        ' Fonts return to plain so the body text after the header is not printed bold or italic.
        Printer6.FontItalic = False
        Printer6.FontBold = False
    End Sub
#End Region

#Region "cmdLatchConfig_Click and cmdPrintGroupUsers_Click Subs"
    Private Sub cmdAssign_Click() Handles cmdAssign.Click
        frmGroupAssign.Show(vbModal)
        ' Runs after the modal dialog closes, so the group list shows any assignments made there.
        GroupsRefresh()
    End Sub

    Private Sub cmdLatchConfig_Click() Handles cmdLatchConfig.Click
        If bfrmLUAddEdit Then
            ' Tag passes the mode to frmLatch32Config: "+" when bfrmLUAddEdit is set, "-"
            ' otherwise.
            frmLatch32Config.Tag = "+"
        Else
            frmLatch32Config.Tag = "-"
        End If
        ' As for the other windows of the lock: while it is open, the editor's Deactivate does not
        ' take the focus back.
        _subFormOpen = True
        frmLatch32Config.Show(vbModal)
        _subFormOpen = False
        ' Runs after the modal dialog closes so the options frame reflects any latch changes made
        ' there.
        ConfigMyVoltageOptionsFrame()
    End Sub

#Region "cmdPrintGroupUsers_Click(), PrintPageNum(), PrintGroupLockHeader() and PrintGroupLockColumnHeader Subs"
    Private Sub cmdPrintGroupUsers_Click() Handles cmdPrintGroupUsers.Click
        Dim iPage As Short
        Dim iLineNum As Short
        Dim sName As String

        Try
            ' The group name also feeds the continued headers, which read lstGroupEdit.Text again
            ' on later pages.
            sName = Me.lstGroupEdit.Text
            ' Exit Sub inside the Try still runs the Finally block, so EndDoc and
            ' EnableGroupControls(True) also run on these early exits.
            If sName = "" Then
                FormHelper.ModalMsgError("You must first select a group!")
                Exit Sub
            End If

            'Invoke the print wizard:
            If Not SetPrinter("") Then Exit Sub

            EnableGroupControls(False)

            Printer6.FontItalic = False
            Printer6.FontBold = False
            Printer6.Orientation = vbPRORLandscape
            ' Courier New is fixed-width, so the padded column text stays aligned.
            Printer6.FontName = "Courier New"
            Printer6.FontSize = 8

            'Print Page Header
            PrintGroupPageHeader(sName)

            'Group Account Info
            iLineNum = 4
            iPage = 1

            'This algorithm sorts the usernames in alphabetical order.
            Using rs As DorteTia.LightODBC.ADORecordset = db.ExecuteQuery("SELECT Username, FullName " &
                                                                 "FROM UserDef AS UD, UserGroup as UG, GroupDef as GD " &
                                                                 "WHERE Groupname = '" & sName.Replace("'", "''") & "' " &
                                                                 "AND GD.GroupID = UG.GroupID " &
                                                                 "AND UG.UserID = UD.UserID " &
                                                                 "ORDER BY Username")
                PrintUserNames(rs, iLineNum, iPage)
            End Using

            ' Users are printed first and locks after them, sharing one line count and page number
            ' across the whole report.
            PrintLockNames(iLineNum, iPage, sName)

            PrintPageNum(iPage, iLineNum)
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            Printer6.EndDoc()
            EnableGroupControls(True)
        End Try
    End Sub

    Private Sub PrintPageNum(ByVal page As Short, ByVal line As Short)
        Dim i As Short

        For i = line To 63 'Added 4 to the old LineCount=59 bc of new header 5/24/94
            Printer6.PrintLine()
        Next i

        Printer6.PrintLine(Space(55) & "Page " & page)
    End Sub

    ' To be used with Print[Name]Info functions: check the curent track of the
    ' print output with respect to the page bottom.  If the end of the page has
    ' been reached, create a new page, reprint column headers, adjust the line
    ' count, and increment the page number.
    '
    ' Add [x] to the line count.  If the linecount exceeds the bottom margin of
    ' the page, a new page is started, reprinting the headers.

    Private Function AddToLineCnt(ByVal x As Short, ByRef line As Short, ByRef page As Short) As Boolean
        line = line + x

        ' If the linecount exceeds 60(the lines to print before starting a new page.
        ' NOTE: These numbers do not take into account the first three lines.
        ' Adding 4 to the current line count is correct
        If line > 60 Then
            ' Print the current page number
            PrintPageNum(page, line)
            page = page + 1
            Printer6.NewPage()
            PrintGroupPageHeader(Me.lstGroupEdit.Text)
            line = 4
            ' True tells the caller that a new page began, so it must reprint its own section and
            ' column headers.
            AddToLineCnt = True
        Else
            AddToLineCnt = False
        End If
    End Function

    Private Sub PrintGroupLockHeader(Optional ByVal bContinued As Boolean = False)
        Printer6.PrintLine()
        If bContinued Then
            Printer6.PrintLine("        " &
                              "Locks to which group " & Me.lstGroupEdit.Text & " has access: (continued)" & vbCrLf)
        Else
            Printer6.PrintLine("        " &
                            "Locks to which group " & Me.lstGroupEdit.Text & " has access:" & vbCrLf)
        End If
    End Sub

    Private Sub PrintGroupLockColumnHeader(Optional ByVal bMultiColumn As Boolean = False)
        Dim strPrintString As New Text.StringBuilder("", 120)
        Dim index As Short
        Printer6.FontBold = True

        ' Wide Group report 6/12/07
        ' Removed long lock name, group name and lock lock-type 5/23/94
        If bMultiColumn Then
            For index = 1 To 7
                strPrintString.Append(PadString("| " & "Lock Name", 17, " ", 1))
            Next index
            strPrintString.Append("|")
            Printer6.PrintLine(strPrintString.ToString())

            strPrintString.Clear()
            For index = 1 To 7
                strPrintString.Append(PadString("|",
                                                17, "-", 1))
            Next index
            strPrintString.Append("|")
            Printer6.PrintLine(strPrintString.ToString())
        Else
            strPrintString.Append(PadString("| " & "Lock Name",
                                            17, " ", 1))
            strPrintString.Append("|")
            Printer6.PrintLine(strPrintString.ToString())

            strPrintString.Clear()
            strPrintString.Append(PadString("|", 17,
                                            "-", 1))
            strPrintString.Append("|")
            Printer6.PrintLine(strPrintString.ToString())
        End If
        Printer6.FontBold = False
    End Sub
#End Region

    Private Sub PrintLockNames(ByRef lineNum As Short, ByRef page As Short, ByVal name As String)
        Dim arrLock() As String
        Dim count As Integer
        Dim bMultiColumn As Boolean

        Dim i As Integer
        Dim lastLockIdx As Integer
        Dim j As Integer
        Dim jj As Integer
        Dim col As Integer
        Dim strPrintString As New Text.StringBuilder("", 120)

        PrintGroupLockHeader()
        lineNum = lineNum + 3

        Using rs As DorteTia.LightODBC.ADORecordset = db.ExecuteQuery("SELECT DISTINCT Lockname " &
                             "FROM Locks AS L, " &
                             "AccessRightsGroup AS ARG " &
                             "WHERE L.LockSN = ARG.LockSN " &
                             "AND GroupID = " & GetGroupIDFromName(FixIfGroupName(name)) & " " &
                             "ORDER BY Lockname")
            ' With no locks, the message and its extra blank line add 2 to the count. Exit Sub
            ' still leaves the Using block, so the recordset is disposed.
            If rs.EOF Then
                Printer6.PrintLine("    No locks have been assigned to this group" & vbCrLf)
                lineNum = lineNum + 2
                Exit Sub
            Else
                count = rs.RecordCount
                ' ReDim gives count + 1 slots. count is then reused as the fill index, so after
                ' the loop it again holds the number of names read.
                ReDim arrLock(count)
                count = 0
                Do While Not rs.EOF
                    arrLock(count) = rs.Fields("lockname").Value
                    count = count + 1
                    rs.MoveNext()
                Loop
            End If
        End Using
        lastLockIdx = count - 1

        ' Multi-column layout is used when a single column would not fit in the remaining lines of
        ' the page. With 60 usable lines and lineNum at 12, 49 or more locks switch to seven
        ' columns.
        If count + lineNum > 60 Then
            bMultiColumn = True
        Else
            bMultiColumn = False
        End If

        PrintGroupLockColumnHeader(bMultiColumn)

        lineNum = lineNum + 2

        ' Multicolumn printing
        If bMultiColumn Then
            ' One printed row per seven locks. For example, 15 locks gives rows 0 to 2, and the
            ' last row holds a single name.
            Dim printBoundary As Integer = (count - 1) \ 7

            For jj = 0 To printBoundary
                ' print row
                j = jj * 7
                ' FOR-LOOP FOR PRINT THE REST OF LOCK NAME FROM 1 THOU 7 COLUMN
                ' 07/2007 bug: changed to 6 from 7 increased the single column lock name
                For col = 0 To 6
                    ' Each cell is "| " plus the name padded to 15, which lines up with the
                    ' 17-wide header cells. Seven cells plus the closing bar fill the
                    ' 120-character buffer.
                    strPrintString.Append("| " & PadString(arrLock(j + col), 15, " ", 1))
                    ' Stops a short last row at the final lock, so no empty cells are printed
                    ' after it.
                    If (j + col) = lastLockIdx Then Exit For
                Next col
                strPrintString.Append("|")

                Printer6.PrintLine(strPrintString.ToString())

                ' Wide Group report 6/12/07
                If AddToLineCnt(1, lineNum, page) Then
                    PrintGroupLockHeader(True)
                    PrintGroupLockColumnHeader(bMultiColumn)
                    lineNum = lineNum + 4
                End If
                strPrintString.Clear()
            Next jj
        Else
            'Wide Group Report 6/13/07
            For i = 0 To lastLockIdx
                Printer6.PrintLine("| " & PadString(arrLock(i), 15, " ", 1) & "|")
                ' Wide Group report 6/12/07
                If AddToLineCnt(1, lineNum, page) Then
                    PrintGroupLockHeader(True)
                    PrintGroupLockColumnHeader(bMultiColumn)
                    lineNum = lineNum + 4
                End If
            Next i
        End If
    End Sub

    'to be used with PrintGroupLockHeader procedure and group editor
    Private Sub PrintGroupUserHeader(Optional bContinued As Boolean = False)
        Printer6.PrintLine()
        If bContinued Then
            Printer6.PrintLine("        " &
                              "Users in group " & Me.lstGroupEdit.Text & ": (continued)" & vbCrLf)
        Else
            Printer6.PrintLine("        " &
                            "Users in group " & Me.lstGroupEdit.Text & ":" & vbCrLf)
        End If
    End Sub

    Private Sub PrintGroupUserColumnHeader(Optional bMultiColumn As Boolean = False)
        Dim strPrintString As New Text.StringBuilder("", 120)
        Dim index As Short
        Printer6.FontBold = True

        ' Adjust the Fullname space to allow for Full Name at least 20 characters long
        If bMultiColumn Then
            For index = 1 To 3
                strPrintString.Append(PadString("| " & "User Name", 17, " ", 1) &
                                      PadString("| " & "Full Name", 22, " ", 1))
            Next index
            strPrintString.Append("|")
            Printer6.PrintLine(strPrintString.ToString())

            strPrintString.Clear()
            For index = 1 To 3
                strPrintString.Append(PadString("|", 17, "-", 1) &
                                      PadString("|", 22, "-", 1))
            Next index
            strPrintString.Append("|")
            Printer6.PrintLine(strPrintString.ToString())
        Else
            Printer6.PrintLine(PadString("| " & "User Name", 17, " ", 1) &
                              PadString("| " & "Full Name", 22, " ", 1) & "|")
            Printer6.PrintLine(PadString("|", 17, "-", 1) & PadString("|", 22, "-", 1) & "|")
        End If
        Printer6.FontBold = False
    End Sub

    Private Sub PrintUserNames(ByVal rs As DorteTia.LightODBC.ADORecordset, ByRef iLineNum As Short, ByRef iPage As Short)
        Dim arrUsername() As String
        Dim arrFullName() As String
        Dim iCount As Integer
        Dim bMultiColumn As Boolean
        Dim index As Integer
        Dim lastUserIdx As Integer
        Dim i As Integer
        Dim j As Integer
        Dim strPrintString As New Text.StringBuilder("", 120)

        Try

            PrintGroupUserHeader()
            ' The section header takes 3 lines: a blank line, the title, and the blank line from
            ' its trailing vbCrLf.
            iLineNum = iLineNum + 3

            iCount = rs.RecordCount

            ' With no users, the message and its blank line add 2 lines and nothing else is
            ' printed.
            If iCount = 0 Then
                Printer6.PrintLine("    No users have been assigned to this group" & vbCrLf)
                iLineNum = iLineNum + 2
                Exit Sub
            End If

            'If the users fit on one page, use single column else multi-column

            If iCount > 25 Then
                bMultiColumn = True
            Else
                bMultiColumn = False
            End If

            PrintGroupUserColumnHeader(bMultiColumn)

            iLineNum = iLineNum + 2

            ReDim arrUsername(iCount)
            ReDim arrFullName(iCount)

            lastUserIdx = iCount - 1

            index = 0
            Do While Not rs.EOF
                arrUsername(index) = rs.Fields.Item("Username").Value
                ' Allow more room for the full name
                arrFullName(index) = Strings.Left(rs.Fields.Item("FullName").Value, 20)
                index = index + 1
                rs.MoveNext()
            Loop

            ' If the list is too long to print in one column, print it in 3 columns
            If bMultiColumn Then
                ' One row per three users. For example, 26 users gives rows 0 to 8, and the last
                ' row holds one user.
                For i = 0 To (iCount - 1) \ 3
                    ' print row
                    index = i * 3
                    For j = 0 To 2
                        ' FOR-LOOP FOR PRINT THE REST OF LOCK NAME FROM 1 THOU 3 COLUMN
                        If index + j > lastUserIdx Then Exit For
                        strPrintString.Append("| " & PadString(arrUsername(index + j), 15, " ", 1) & "| " &
                                              PadString(arrFullName(index + j), 20, " ", 1))
                    Next j
                    strPrintString.Append("|")
                    Printer6.PrintLine(strPrintString.ToString())

                    ' Wide Group report 6/12/07
                    If AddToLineCnt(1, iLineNum, iPage) Then
                        PrintGroupUserHeader(True)
                        PrintGroupUserColumnHeader(bMultiColumn)
                        iLineNum = iLineNum + 4
                    End If
                    strPrintString.Clear()
                Next i
            Else
                For index = 0 To lastUserIdx
                    Printer6.PrintLine("| " & PadString(arrUsername(index), 15, " ", 1) & "| " & PadString(arrFullName(index), _
                                                                                                 20, " ", 1) & "|")

                    ' Wide Group report 6/12/07
                    ' Check the line lenght against the bottom margin before printing,
                    ' re-adjust margin after printing
                    If AddToLineCnt(1, iLineNum, iPage) Then
                        PrintGroupUserHeader(True)
                        PrintGroupUserColumnHeader(bMultiColumn)
                        iLineNum = iLineNum + 4
                    End If
                Next index
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

#End Region

#Region "Access And No Access Command_Click Event Subs"

#Region "Add Access Command and Supporting Subs"

    ' Prepare for usage of the Add and Remove functions.
    Private Sub PrepAddRemoveAccess(Optional ByVal pre As Boolean = True)
        ' Must be called with True before an add or remove and with False after it.
        ' IncrProhibitUsbUpdate and DecrProhibitUsbUpdate have to stay paired.
        If pre Then
            ' Maneuver past the DoEvents until later in the routine
            IncrProhibitUsbUpdate()
            EnableAccessControls(False)
            SaveTvAppearance(Me.tvAccess, tvNoAccess, Nothing)
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
            ArRefreshPending = True
            ' Most importantly, update the access treeviews, and restore the
            ' cursor to it's default state.
            ShowAccessToSelectedNode()
            RestoreTvAppearance(Me.tvAccess, tvNoAccess, Nothing)
            EnableAccessControls(True)
            ' Be sure to enable DoEvents and jimmy the lockstate to re-insert
            ' events to the insert list.
            DecrProhibitUsbUpdate()
            UpdateConnectedLock(False, 120)
            RefreshFrmRwTab("1")
        End If
    End Sub

    Private Sub AddAccess()
        PrepAddRemoveAccess(True)
        DoAddAccess(_selNoAccess, Me.tvLeft.SelectedItem)
        PrepAddRemoveAccess(False)
    End Sub

    Private Sub RemoveAccess()
        PrepAddRemoveAccess(True)
        DoRemoveAccess(_selAccess, Me.tvLeft.SelectedItem)
        PrepAddRemoveAccess(False)
    End Sub
#End Region

#Region "Access Button Click Events"

    Private Sub cmdAdd_Click() Handles cmdAdd.Click
        AddAccess()
    End Sub

    Private Sub cmdRemove_Click() Handles cmdRemove.Click
        RemoveAccess()
    End Sub

    '==============================================================================
    'Purpose:       To either add ALL locks to a user or ALL users to a lock
    '
    'Modification History:
    '   DATE        DESCRIPTION
    '   Unknown     Original version
    '   05/10/06    Removed the rclick variable
    '               Handle Narc scenarios when adding all
    '               Improved handling of all select controls
    '==============================================================================
    Private Sub cmdAddAll_Click() Handles cmdAddAll.Click
        Dim text As String = ""
        Dim type As String = ""
        Dim node As VB6Node
        Dim name As String = ""

        Try
            ' Nothing happens unless both the left tree and the no-access tree have nodes.
            If tvNoAccess.Nodes.Count > 0 AndAlso tvLeft.Nodes.Count > 0 Then

                node = tvLeft.SelectedItem

                ' Select message text and node type to be processed.
                If optLocksLeft.Value Then
                    name = GetNameFromNode(node, False)

                    If NodeIsLock(node) Then
                        type = SortLock
                    Else
                        ' Lock type bit 4 marks slave and main carts, which are treated as meta
                        ' latches rather than plain latches.
                        If (Utility.GetByteLockTypeFromSN(GetLsnFromName(name)) And 4) <> 0 Then
                            ' Slave and main carts are meta latches.
                            If NodeIsMain(node) Then
                                type = "Main"
                                ' Label it with the selected and remove the "-Main" suffix
                                name = Strings.Left(node.Text, VB6Methods.Len6(node.Text) - VB6Methods.Len6("-Main"))
                            Else
                                type = NodeSlave
                                name = node.Text
                            End If
                        Else
                            type = NodeLatch
                            name = node.Text
                        End If
                    End If
                    text = "Do you want to give " & "EVERYONE" & " access to " & type & ": " & name & "?"
                Else
                    name = GetNameFromNode(node, False)
                    If NodeIsGroup(node) Then
                        type = "group"
                    Else
                        type = SortUser
                    End If
                    text = "Do you want to give " & type & ": " & name & " access to " & "EVERY lock?"
                End If

                If FormHelper.ModalYesNo(text) = DialogResult.Yes Then
                    If optLocksLeft.Value Then
                        ' The logged code shows whether add-all ran from the lock side (AALL2LL)
                        ' or the user side (AALL2U).
                        LogThisIDE("AALL2LL", "", True, "ERROR")
                    Else
                        LogThisIDE("AALL2U", "", True, "ERROR")
                    End If
                    ' Every root node in the no-access tree is selected, so the normal AddAccess
                    ' path grants all of them at once.
                    _selNoAccess.SelectAllRootNodes()
                    AddAccess()
                End If
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub cmdRemoveAll_Click() Handles cmdRemoveAll.Click
        Dim msgText As String = ""
        Dim type As String = ""

        Try
            ' An empty access tree or an empty left tree ends the handler before any prompt is
            ' shown.
            If tvAccess.Nodes.Count = 0 Then
                Exit Sub
            ElseIf tvLeft.Nodes.Count = 0 Then
                Exit Sub
            End If

            Dim node As VB6Node = tvLeft.SelectedItem

            If optLocksLeft.Value Then
                If NodeIsLock(node) Then
                    type = SortLock
                    msgText = "Do you want to remove " & "EVERYONE" & "'s access to this " & type & "?"
                Else
                    If (Utility.GetByteLockTypeFromSN(GetLsnFromName(GetNameFromNode(node, False))) And 4) <> 0 Then
                        type = NodeSlave
                    Else
                        type = NodeLatch
                    End If
                    msgText = "Do you want to remove " & "EVERYONE" & "'s access to this " & type & "?"
                End If
            Else
                msgText = "Do you want to completely remove all access by " & GetNameFromNode(node, False) & "?"
            End If

            If FormHelper.ModalYesNo(msgText) = DialogResult.Yes Then
                ' Every root node in the access tree is selected, so the normal RemoveAccess path
                ' revokes all of them.
                _selAccess.SelectAllRootNodes()
                RemoveAccess()
            End If
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub
#End Region
#End Region

#Region "Add, Remove and SaveGroup subs (along with their Button_Click Events)"

    Private Sub cmdAddGroup_Click() Handles cmdAddGroup.Click
        ' False means the name field holds a new group rather than an edit of an existing one.
        _isEditingGroup = False
        Me.optNoRes.Value = True
        EnableGroupTabForEdit(True)
        Me.txtGroupname.Text = ""
        Me.txtGroupname.Enabled = True
        Me.txtGroupname.SetFocus()
    End Sub

    ' Closing the frmAssign unenables the treeview otherwise...
    Public Sub cmdAddUser_Click() Handles cmdAddUser.Click

        bKillAllTimers = True
        ClearPendingIDs()

        InitializeUserEditor()

        Me.txtUserName.Enabled = True
        EnableUserEdit(True)

        ' Pending UI messages are processed before focus is set. The Enabled check then makes sure
        ' focus only goes to an editable field.
        VB6Methods.DoEvents6()

        If Me.txtUserName.Enabled Then Me.txtUserName.SetFocus()
    End Sub

    Private Sub InitializeUserEditor()
        ' Zero IDs leave the editor with no current user, group or DTR record.
        CurrentDTRID = 0
        CurrentGroupID = 0
        _currentUserId = 0
        txtUserName.Text = ""
        txtFullName.Text = ""
        txtCompany.Text = ""
        ClearTxtPin(False)
        Me.optPBuser.Checked = False
        ' Setting False first guarantees a change from False to True on this line.
        Me.optPBuser.Checked = True
        txtSuper.Text = "1"
        Me.chkSuper.Checked = False
        Me.chkUserPassage.Checked = False
        Me.lblUserMsgTotal.Caption = ""

        'Hide the dual frame.
        Me.fraDual.Visible = False

        ' Puts the tooltip text back to "No Restrictions" for a new user.
        _dayTime = NoRestrictions
    End Sub
#End Region

End Class
