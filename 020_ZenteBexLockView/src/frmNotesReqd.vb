' Lists up to 200 EntryLog records whose ExtraData still holds the 'XYESX' marker, one row of
' controls per record, and writes a note or "No note entered" back to ExtraData for each.
' Form_Activate runs its load only once, fills row 0 from the designed controls and calls
' MoreBoxes for each further record. MoreBoxes clones every control array one ROWHEIGHT lower and
' returns the new index, which Activate keeps in iRowCnt. Activate then sizes pic1 and the form
' and stores lSumOfHeights, which Form_Resize compares against the client height to decide whether
' VScroll appears. VScroll_Change slides pic1 up or down, and the select-all and save loops run
' from 0 to iRowCnt.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library

Partial Friend Class frmNotesReqd
    ''' <summary>
    ''' Highest row index loaded, not the row count; it is 0 when only one record exists, and loops
    ''' use it inclusively.
    ''' </summary>
    Private iRowCnt As Short
    ''' <summary>
    ''' Full content height, set once in Activate; while it is still 0 the Resize test fails and the
    ''' scroll bar stays hidden.
    ''' </summary>
    Private lSumOfHeights As Integer
    ''' <summary>
    ''' Outer height minus client height, added back so that the client area fits the rows and both
    ''' frames exactly.
    ''' </summary>
    Private lMyHeightScaleHeightDiff As Integer
    Private lVisibleHeight As Integer
    ''' <summary>
    ''' Activate fires each time the form regains focus, so this flag stops MoreBoxes from adding
    ''' the same rows again.
    ''' </summary>
    Private bRowsLoaded As Boolean
    ''' <summary>
    ''' Vertical spacing between rows in form scale units; it sets each cloned control's Top and the
    ''' height of pic1.
    ''' </summary>
    Private Const ROWHEIGHT As Short = 1800
    '---------------------------------------------------------------------------------------
    Private Sub chkNoNotes_Click(ByRef Index As Short)
        '---------------------------------------------------------------------------------------
        If chkNoNotes(Index).Checked Then
            ' The placeholder is nonblank, so save writes it for this row, and locking keeps it
            ' from being edited while the box is ticked.
            txtNotes(Index).Text = "No note entered"
            txtNotes(Index).Locked = True
        Else
            ' Unticking leaves the note empty, so save skips the row and the record keeps its
            ' marker.
            txtNotes(Index).Text = ""
            txtNotes(Index).Locked = False
        End If
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub chkSelectAll_Click() Handles chkSelectAll.Click
        '---------------------------------------------------------------------------------------
        Dim ii As Short
        ' Copies the select-all state onto every row's box, row 0 included.
        For ii = 0 To iRowCnt
            chkNoNotes(ii).Value = chkSelectAll.Value
        Next
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        '---------------------------------------------------------------------------------------
        Me.Close()
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub cmdSave_Click() Handles cmdSave.Click
        '---------------------------------------------------------------------------------------
        Dim sSQL As String = ""
        Dim ii As Short

        'WE NEED TO GET OUT OF HERE REGARDLESS OF IF WE SAVE OR NOT
        'SO ALL WE HAVE TO DO IS NOT SAVE UNLESS TXTENTRY <> ''

        On Error GoTo L0
        ' This one UPDATE changes every record still carrying the marker, not just the rows shown,
        ' and it ignores any per-row notes.
        If chkSelectAll.Checked Then
            sSQL = "UPDATE EntryLog SET ExtraData = 'No note entered' WHERE ExtraData = 'XYESX'"
            db.ExecuteSqlNonQuery(sSQL)
        Else
            ' Only rows whose note is nonblank after trimming are written; blank rows keep the
            ' marker and appear again next time.
            For ii = 0 To iRowCnt
                If Trim(txtNotes(ii).Text) <> "" Then
                    ' Doubling single quotes keeps the note inside the SQL literal; the row is
                    ' matched by the hidden RecordID box with the same index.
                    sSQL = "UPDATE EntryLog SET ExtraData='" & Replace(txtNotes(ii).Text, "'", "''") & "' WHERE RecordID=" & txtRecID(ii).Text
                    db.ExecuteSqlNonQuery(sSQL)
                End If
            Next
        End If

        ' Any error jumps to L0 and skips Unload6, so the form stays open after the message.
        Unload6(Me)
        Exit Sub
L0:
        MsgBox6("cmdSave_Click: #" & Err().Number & " " & Err().Description, MsgBoxStyle.OkOnly, "Error")
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub Form_Activate() Handles MyBase.Activate
        '--------------------------------------------------------------------------------
        'Moved here from initialization because previously the default printer was being used
        'as the paper size instead of letter, which messed up the spacing.  Therefore had to move to 
        'activate so this ScaleX function does not get run until initialization is complete and 
        'the printer has correctly been set to the paper size of letter
        Dim rs As New ADORecordset
        Dim sSQL As String = ""
        On Error GoTo L0
        ' Only the first Activate loads rows; later activations return here.
        If bRowsLoaded Then Exit Sub
        bRowsLoaded = True

        Dim iRecCnt As Integer

        ' This is pic1's position at scroll value 0, the same one VScroll_Change computes.
        pic1.Top = fraHeader.Height  'use height instead of 600 so pic is set correctly on first row after header bar
        pic1.ZOrder(1)
        ' Newest records first, at most 200; the join on LockSN supplies the lock name from
        ' EntryLogHistory.
        sSQL = "SELECT DISTINCT TOP 200 EL.RecordID, ELH.LockName, Status, DateOfEntry " & _
                "FROM EntryLog AS EL, EntryLogHistory as ELH " & _
                "WHERE ExtraData='XYESX' AND ELH.LockSN = EL.LockSN " & _
                "ORDER BY EL.RecordID DESC"
        rs.Open(sSQL, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
        ' Row 0 uses the controls placed at design time; only later records need cloned controls.
        txtLockName(0).Text = rs.Fields("lockname").Value
        txtRecID(0).Text = rs.Fields("RecordID").Value
        txtStatus(0).Text = rs.Fields("Status").Value 'DEFINED ACTIONS from EntryLaneActions table
        txtDate(0).Text = ShowDate(rs.Fields("DateOfEntry").Value, True, True)  'record status entry
        ' Only row 0's line is scaled here; MoreBoxes copies its X1 and X2 onto each cloned line.
        Line1(0).Scale(frmMain.currentScaleFactor)
        rs.MoveNext()
        'Showing all locks sorted from newest to oldest if ExtraData is XYESX
        While rs.EOF = False
            ' MoreBoxes returns the new row's index, so after the loop iRowCnt is the last index.
            iRowCnt = MoreBoxes()
            txtLockName(iRowCnt).Text = rs.Fields("lockname").Value
            txtRecID(iRowCnt).Text = rs.Fields("RecordID").Value
            txtStatus(iRowCnt).Text = rs.Fields("Status").Value 'DEFINED ACTIONS from EntryLaneActions table
            txtDate(iRowCnt).Text = ShowDate(rs.Fields("DateOfEntry").Value, True, True)  'record status entry
            rs.MoveNext()
        End While

        'Set Range Of Scroll Bars
        lMyHeightScaleHeightDiff = Me.Height - Me.ScaleHeight 'this is typically 266 twips
        ' Example: five records leave iRowCnt at 4, so iRecCnt is 5 and the picture box is 5 *
        ' 1800 = 9000 units tall.
        iRecCnt = iRowCnt + 1
        Dim lPictureBoxHeight As Integer
        lPictureBoxHeight = iRecCnt * ROWHEIGHT
        pic1.Height = ScaleX(CSng(lPictureBoxHeight), Me.ScaleMode, pic1.ScaleMode)
        lSumOfHeights = lPictureBoxHeight + fraButtons.Height + fraHeader.Height
        Dim iNewFormHeight As Integer
        ' The form shows at most three rows: with five rows, 9000 exceeds 5400 plus the frames, so
        ' the height uses 5400 and the rest scrolls.
        If lSumOfHeights > 3 * ROWHEIGHT + fraButtons.Height + fraHeader.Height Then
            iNewFormHeight = 3 * ROWHEIGHT + fraButtons.Height + fraHeader.Height + lMyHeightScaleHeightDiff
        Else
            iNewFormHeight = lSumOfHeights + lMyHeightScaleHeightDiff
        End If
        Me.Height = iNewFormHeight
        ' The minimum size is given in twips and divided by TwipsPerPixel to get pixels.
        Me.MinimumSize = New Size(7700 / Screen6.TwipsPerPixelX, 3450 / Screen6.TwipsPerPixelY)

        ' Note boxes take TabIndex values 0 to iRowCnt from MoreBoxes, so the buttons come after
        ' the last note.
        cmdSave.TabIndex = iRowCnt + 1
        cmdCancel.TabIndex = iRowCnt + 2

        Refresh()
        txtNotes(0).SetFocus()

        rs.Close()
        rs = Nothing
        Exit Sub
L0:
        MsgBox6("Form_Activate: #" & Err().Number & " " & Err().Description, MsgBoxStyle.OkOnly, "Error")
        ' Execution continues at the statement after the failing one, so later layout steps still
        ' run.
        Resume Next
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub Form_Resize() Handles MyBase.Resize
        '--------------------------------------------------------------------------------

        On Error Resume Next    'Its too small. This happens as its being loaded.

        Dim lScrollBarWidth As Integer
        Dim bScrollRequired As Boolean

        ' A 50-unit margin means the bar is shown even when content is only slightly taller than
        ' the client area.
        If Me.ScaleHeight + 50 < lSumOfHeights Then 'seems to consistently need a little more room
            bScrollRequired = True
        Else
            bScrollRequired = False
        End If

        If bScrollRequired Then
            VScroll.Visible = True
            lScrollBarWidth = VScroll.Width
            VScroll.Left = Me.ScaleWidth - VScroll.Width
            VScroll.Height = Me.ScaleHeight
            lVisibleHeight = Me.ScaleHeight - fraButtons.Height - fraHeader.Height
            ' Each step is 200 units; e.g. pic1 at 9000 with 5400 visible gives 3600 \ 200 + 1 =
            ' 19 steps.
            VScroll.Max = CShort((pic1.Height - lVisibleHeight) \ 200 + 1)
        Else
            VScroll.Visible = False
            ' Resetting to 0 puts pic1 back directly under the header.
            VScroll.Value = 0
            lScrollBarWidth = 0
        End If

        ' Buttons stay docked to the bottom, and widths leave room for the scroll bar when it is
        ' visible.
        fraButtons.Top = Me.ScaleHeight - fraButtons.Height
        fraHeader.Width = Me.ScaleWidth - lScrollBarWidth
        pic1.Width = Me.ScaleWidth - lScrollBarWidth
        fraButtons.Width = Me.ScaleWidth - lScrollBarWidth
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub Form_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '--------------------------------------------------------------------------------
        Unload6(Me)
    End Sub

    '---------------------------------------------------------------------------------------
    Private Sub txtNotes_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        '---------------------------------------------------------------------------------------
        If Not AscIsSQLsafe(KeyAscii) Then
            ' Setting KeyAscii to 0 discards the keystroke when AscIsSQLsafe rejects it.
            KeyAscii = 0
        End If
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub VScroll_Change() Handles VScroll.Change
        '--------------------------------------------------------------------------------
        pic1.Top = fraHeader.Height - VScroll.Value * 200
    End Sub

    '---------------------------------------------------------------------------------------
    Private Function MoreBoxes() As Short
        '---------------------------------------------------------------------------------------
        On Error GoTo L0

        'Used to create additional TextBoxes and enter their Data

        Dim iCurDialogueIndex As Short
        Dim newTop As Integer
        Dim iCtrlCnt As Short

        ' Every array gains one element per call, so the arrays all have this count, which is also
        ' the new index.
        iCtrlCnt = txtRecID.Count   'also lbl, txt, & alarm boxes counts
        iCurDialogueIndex = iCtrlCnt - 1
        ' Each new control sits ROWHEIGHT below the same control in the previous row and keeps its
        ' Left.
        newTop = txtRecID(iCurDialogueIndex).Top + ROWHEIGHT
        txtRecID.Load(iCtrlCnt)
        ' The RecordID box stays hidden; it only carries the key that save uses.
        txtRecID(iCtrlCnt).Visible = False
        txtRecID(iCtrlCnt).Left = txtRecID(iCtrlCnt - 1).Left
        txtRecID(iCtrlCnt).Top = newTop

        newTop = txtLockName(iCurDialogueIndex).Top + ROWHEIGHT
        txtLockName.Load(iCtrlCnt)
        txtLockName(iCtrlCnt).Visible = True
        txtLockName(iCtrlCnt).Left = txtLockName(iCtrlCnt - 1).Left
        txtLockName(iCtrlCnt).Top = newTop

        newTop = txtNotes(iCurDialogueIndex).Top + ROWHEIGHT
        txtNotes.Load(iCtrlCnt)
        txtNotes(iCtrlCnt).Visible = True
        txtNotes(iCtrlCnt).Left = txtNotes(iCtrlCnt - 1).Left
        txtNotes(iCtrlCnt).Top = newTop

        newTop = txtStatus(iCurDialogueIndex).Top + ROWHEIGHT
        txtStatus.Load(iCtrlCnt)
        txtStatus(iCtrlCnt).Visible = True
        txtStatus(iCtrlCnt).Left = txtStatus(iCtrlCnt - 1).Left
        txtStatus(iCtrlCnt).Top = newTop

        newTop = txtDate(iCurDialogueIndex).Top + ROWHEIGHT
        txtDate.Load(iCtrlCnt)
        txtDate(iCtrlCnt).Visible = True
        txtDate(iCtrlCnt).Left = txtDate(iCtrlCnt - 1).Left
        txtDate(iCtrlCnt).Top = newTop

        newTop = lblDate(iCurDialogueIndex).Top + ROWHEIGHT
        lblDate.Load(iCtrlCnt)
        lblDate(iCtrlCnt).Visible = True
        lblDate(iCtrlCnt).Left = lblDate(iCtrlCnt - 1).Left
        lblDate(iCtrlCnt).Top = newTop

        newTop = lblNotes(iCurDialogueIndex).Top + ROWHEIGHT
        lblNotes.Load(iCtrlCnt)
        lblNotes(iCtrlCnt).Visible = True
        lblNotes(iCtrlCnt).Left = lblNotes(iCtrlCnt - 1).Left
        lblNotes(iCtrlCnt).Top = newTop

        newTop = lblStatus(iCurDialogueIndex).Top + ROWHEIGHT
        lblStatus.Load(iCtrlCnt)
        lblStatus(iCtrlCnt).Visible = True
        lblStatus(iCtrlCnt).Left = lblStatus(iCtrlCnt - 1).Left
        lblStatus(iCtrlCnt).Top = newTop

        newTop = lblLockName(iCurDialogueIndex).Top + ROWHEIGHT
        lblLockName.Load(iCtrlCnt)
        lblLockName(iCtrlCnt).Visible = True
        lblLockName(iCtrlCnt).Left = lblLockName(iCtrlCnt - 1).Left
        lblLockName(iCtrlCnt).Top = newTop

        newTop = chkNoNotes(iCurDialogueIndex).Top + ROWHEIGHT
        chkNoNotes.Load(iCtrlCnt)
        chkNoNotes(iCtrlCnt).Visible = True
        chkNoNotes(iCtrlCnt).Left = chkNoNotes(iCtrlCnt - 1).Left
        chkNoNotes(iCtrlCnt).Top = newTop

        ' Lines have no Top, so the offset is applied to Y1 and copied to Y2 to keep the line
        ' horizontal.
        newTop = Line1(iCurDialogueIndex).Y1 + ROWHEIGHT
        Line1.Load(iCtrlCnt)
        Line1(iCtrlCnt).Visible = True
        Line1(iCtrlCnt).X1 = Line1(iCurDialogueIndex).X1
        Line1(iCtrlCnt).X2 = Line1(iCurDialogueIndex).X2
        Line1(iCtrlCnt).Y1 = newTop
        Line1(iCtrlCnt).Y2 = newTop

        ' The TabIndex equals the row index, so tabbing moves down the notes in row order.
        txtNotes(iCtrlCnt).TabIndex = iCtrlCnt

        MoreBoxes = iCtrlCnt
        Exit Function

L0:
        MsgBox6("MoreBoxes " & Err().Description, MsgBoxStyle.Critical, Err().Number)
        ' After the message, execution continues at the next statement, so the remaining controls
        ' in the row are still created.
        Resume Next
    End Function
End Class
