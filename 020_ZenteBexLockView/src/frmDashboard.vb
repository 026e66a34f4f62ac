' Shows lock compliance in one tree-list grid per tab: each grid is rebuilt from the database,
' every row is marked YES or NO, and the visible rows can be exported as CSV or as a fixed-width
' text report. A tab click, the Refresh button or the timer calls FillList. FillList runs
' CreateColumns and then FillData, and FillData builds each row through DoBuildStringArray,
' IsCompliant, GetCurrStatus and GetLastNCDateStrPerIdx, with GetLastNote filling the node Tag. An
' export first fills aryCsvLine through ExlistToCsvAry; the text report also needs
' SetAryTxtColWidth before ShowTxtFileFromCsvAry runs. bMidFill and bUnloadQueued hold back a
' close that arrives during a fill, and getVisitor carries filter names from lstEx_FilterChange to
' UpdateColCaptions.
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.VB6Library.VB6ArrayMethods
Imports DorteTia.VB6Library.VB6VariantMethods

Partial Class frmDashboard
    ''' <summary>
    ''' Written only by ExlistToCsvAry and read by both Show...FromCsvAry writers, so its contents
    ''' are only meaningful right after a call that returned True.
    ''' </summary>
    Private aryCsvLine() As String              '<---Holds a CSV version of outLst contents
    ''' <summary>
    ''' Indexed by position among the exported columns, not by grid column, so entry i lines up with
    ''' field i of a line split from aryCsvLine.
    ''' </summary>
    Private aryTxtColWidth() As Short           '<---Holds Text version of outLst contents
    ''' <summary>
    ''' Target total width of a text report row in characters; SetAryTxtColWidth divides the summed
    ''' column widths by it to get width units per character.
    ''' </summary>
    Private Const REPORT_MAX_WIDTH_CHARS As Short = 140
    ''' <summary>
    ''' A column whose pixel width times TwipsPerPixelX is at most this is left out of both exports;
    ''' the width-0 recordset column from CreateColumns always falls under it.
    ''' </summary>
    Private Const SKIP_WIDTH As Short = 10

    ''' <summary>
    ''' Timer ticks counted since the last auto-refresh; compared against iRefreshTime in
    ''' tmrDashboardRefresh_Timer.
    ''' </summary>
    Private iSeconds As Short                   '<---Auto-refresh timer for FillList()
    ''' <summary>
    ''' Loaded from the "DashRefresh" registry value in Form_Activate and rewritten by
    ''' cmdApply_Click; 0 means auto-refresh is off.
    ''' </summary>
    Private iRefreshTime As Short               '<---RegVar when Auto-Refresh enabled
    ''' <summary>
    ''' Device name (column 0) of the last focused row, set in lstEx_SelectionChanged; FillData
    ''' reselects the row with the same name after a rebuild.
    ''' </summary>
    Private sLastSelected As String = ""        '<---Keep this for next FillList() call
    ''' <summary>
    ''' True for the whole of FillList; Form_QueryUnload cancels a close while it is set and raises
    ''' bUnloadQueued, and FillList then unloads the form once the fill ends.
    ''' </summary>
    Private bMidFill As Boolean                 '<---Check for unload queued during
    Private bUnloadQueued As Boolean            '<---... this call to the ShowList Sub
    ''' <summary>
    ''' Keeps Form_Resize from laying out controls until Form_Load has finished.
    ''' </summary>
    Private bDoneLoading As Boolean = False
    ''' <summary>
    ''' Nothing while no filter is active; otherwise it holds the filter's column entries, from
    ''' which Substring drops the first and last characters (or the first two and the last one in
    ''' UpdateColCaptions), so an entry "[*Location]" yields caption "*Location" and column name
    ''' "Location".
    ''' </summary>
    Dim getVisitor As ExList.Visitor = Nothing

    '-------------------------------
    '-------- CSV functions --------
    '-------------------------------

    Private Function ExlistToCsvAry(lstIn As ExList.VB6ExList) As Boolean
        ' Fills aryCsvLine from the grid's wide-enough columns and visible rows. It returns True
        ' on success; with no visible rows or on any error it shows a message and returns False,
        ' and both callers then skip writing a file.
        Dim iRow As Integer
        Dim iCol As Integer
        Dim iCurrentLine As Integer
        On Error GoTo errorHandler
        ' Set first so that every jump to errorHandler leaves the function returning False.
        ExlistToCsvAry = False
        ' VisibleNodesCount sizes the array; zero raises error 4400, which goes straight to
        ' errorHandler, so the Exit Function after it is never reached.
        iRow = lstIn.VisibleNodesCount
        If iRow < 1 Then
            Err.Raise(4400, , "Nothing to report - no rows exist!")
            Exit Function
        End If
        ' Disabled during the walk so the rows can't change under it; the success path and the
        ' error path both re-enable it.
        lstIn.Enabled = False
        ' Slot 0 takes the header and slots 1 to iRow take the visible rows. With 5 visible rows
        ' the array has 6 slots.
        ReDim aryCsvLine(iRow)
        ' The header uses the same width test as the rows, so the header and every data line have
        ' the same number of fields.
        For iCol = 0 To lstIn.Columns.Count - 1
            If (lstIn.Columns.Item(iCol).Width * Screen6.TwipsPerPixelX) > SKIP_WIDTH Then
                ' Captions are joined without quoting. Cells holding a comma or quote are quoted,
                ' and the text report splits the fields with the same quoting rules.
                aryCsvLine(0) = aryCsvLine(0) & lstIn.Columns(iCol).Caption & ","
            End If
        Next iCol
        ' Drops the trailing comma, e.g. "A,B," becomes "A,B"; if no column passed the test the
        ' length passed is -1, Strings.Left raises, and the handler returns False.
        aryCsvLine(0) = Strings.Left(aryCsvLine(0), Len6(aryCsvLine(0)) - 1)
        iCurrentLine = 1
        ' The walk starts at the first visible node and follows NextVisibleNode, so only rows
        ' passing the current filter are exported, in display order.
        iRow = 0
        ' Moves past hidden leading nodes by index; the loop ends because VisibleNodesCount
        ' already showed at least one node is visible.
        Do While Not lstIn.Nodes(iRow).Visible
            iRow = iRow + 1
        Loop
        ' iRow = -1 is the end-of-walk marker set below once no next visible node exists.
        Do While iRow >= 0
            For iCol = 0 To lstIn.Columns.Count - 1
                If (lstIn.Columns.Item(iCol).Width * Screen6.TwipsPerPixelX) > SKIP_WIDTH Then
                    ' Uses the display text, which is what the user sees in the cell, and passes
                    ' it through CsvField.
                    aryCsvLine(iCurrentLine) = aryCsvLine(iCurrentLine) & CsvField(lstIn.Nodes(iRow).GetDisplayText(iCol)) & ","
                End If
            Next iCol
            aryCsvLine(iCurrentLine) = Strings.Left(aryCsvLine(iCurrentLine), Len6(aryCsvLine(iCurrentLine)) - 1)
            iCurrentLine = iCurrentLine + 1
            ' The next visible node's Id is used as the index into Nodes for the following pass.
            If lstIn.Nodes(iRow).NextVisibleNode IsNot Nothing Then
                iRow = lstIn.Nodes(iRow).NextVisibleNode.Id
            Else
                iRow = -1
            End If
        Loop
        lstIn.Enabled = True
        Return True
errorHandler:
        MsgBox6("In ExlistToCsvAry: " & Err.Number & " " & Err.Description, vbExclamation, "Report Generation Failed!")
        lstIn.Enabled = True
        Exit Function
    End Function

    ''' <summary>
    ''' Quotes a cell only when it holds a comma or a double quote, doubling inner quotes: He said
    ''' "hi", ok becomes "He said ""hi"", ok". Any other text, leading spaces included, passes
    ''' through unchanged.
    ''' </summary>
    Private Function CsvField(ByVal sIn As String) As String
        If InStr(sIn, ",") > 0 OrElse InStr(sIn, """") > 0 Then
            Return """" & Replace(sIn, """", """""") & """"
        End If
        Return sIn
    End Function

    ''' <summary>
    ''' Reverses CsvField for one line: a,"b,c" splits into a and b,c, so a comma inside a cell
    ''' doesn't shift the fields of the text report.
    ''' </summary>
    Private Function SplitCsvLine(ByVal sLine As String) As String()
        Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(New System.IO.StringReader(sLine))
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            ' Keeps leading and trailing spaces, so placeholders like " - - - " keep their padding
            ' in the report.
            parser.TrimWhiteSpace = False
            Return parser.ReadFields()
        End Using
    End Function

    ''' <summary>
    ''' Writes a title line, a blank line and then every aryCsvLine entry in order, header first;
    ''' ExlistToCsvAry must have returned True just before this call.
    ''' </summary>
    Private Sub ShowCsvFileFromCsvAry()
        Dim outFileName As String = ""
        Dim defFileName As String = ""
        Dim i As Short
        Dim fso As New DorteTia.VB6Library.VB6FileSystemObject
        Dim RecOutFil As DorteTia.VB6Library.VB6TextStream
        Dim DataOut As String = ""
        On Error GoTo HandleErr
        ' The proposed name carries the tab caption and a timestamp down to the minute, so two
        ' exports in the same minute propose the same name.
        defFileName = "Compliance " & SSTab1.TabCaption(SSTab1.Tab) & " " & Date.Now.ToString("yyMMdd-HHmm") & ".csv"
        outFileName = SetTxtCsvFilePathName(CommonDialog1, defFileName)
        ' An empty path ends the export without creating a file.
        If outFileName = "" Then Exit Sub
        RecOutFil = fso.CreateTextFile(outFileName, True)
        DataOut = "     Compliance Report for " & SSTab1.TabCaption(SSTab1.Tab) & " - Created: " & ShowDate(Date.Now, True, True)
        RecOutFil.WriteLine(DataOut)
        RecOutFil.WriteLine("")
        For i = 0 To UBound6(aryCsvLine)
            RecOutFil.WriteLine(aryCsvLine(i))
        Next i
        RecOutFil.Close()
        RecOutFil = Nothing
        fso = Nothing
        ' Opens the saved file through Process.Start; if this fails, HandleErr runs after the file
        ' has already been closed and kept.
        System.Diagnostics.Process.Start(outFileName)
        Exit Sub
HandleErr:
        MsgBox6("Error: " & Err.Number & " " & Err.Description, vbExclamation, "Save Failed!")
        ' Resume Next lets the cleanup run even when the stream was never opened and Close raises.
        On Error Resume Next
        RecOutFil.Close()
        RecOutFil = Nothing
        fso = Nothing
    End Sub

    ''' <summary>
    ''' Writes each aryCsvLine row as '|' followed by every field padded to its aryTxtColWidth entry
    ''' and another '|', with a dashed rule under the header; ExlistToCsvAry and then
    ''' SetAryTxtColWidth must both run first.
    ''' </summary>
    Private Sub ShowTxtFileFromCsvAry()
        Dim outFileName As String = ""
        Dim defFileName As String = ""
        Dim iRow As Short
        Dim iMaxCol As Short
        Dim iCol As Short
        Dim fso As New DorteTia.VB6Library.VB6FileSystemObject
        Dim RecOutFil As DorteTia.VB6Library.VB6TextStream
        Dim DataOut As String
        Dim printbuf As New System.Text.StringBuilder("", 120)
        Dim hdr() As String
        On Error GoTo HandleErr
        defFileName = "Compliance " & SSTab1.TabCaption(SSTab1.Tab) & " " & Date.Now.ToString("yyMMdd-HHmm") & ".txt"
        outFileName = SetTxtCsvFilePathName(CommonDialog1, defFileName)
        If outFileName = "" Then Exit Sub
        RecOutFil = fso.CreateTextFile(outFileName, True)
        DataOut = "     Compliance Report for " & SSTab1.TabCaption(SSTab1.Tab) & " - Created: " & ShowDate(Date.Now, True, True)
        RecOutFil.WriteLine(DataOut)
        RecOutFil.WriteLine("")
        For iRow = 0 To UBound6(aryCsvLine)
            ' Uses the same quoting rules as CsvField, so a quoted cell with commas stays one
            ' field.
            hdr = SplitCsvLine(aryCsvLine(iRow))
            iMaxCol = UBound6(hdr)
            printbuf.Append("|")
            For iCol = 0 To iMaxCol
                ' Field iCol takes the width at the same index, which works because both arrays
                ' count only the columns that passed the SKIP_WIDTH test.
                printbuf.Append(PadString(hdr(iCol), aryTxtColWidth(iCol), " ", 2) & "|")
            Next iCol
            RecOutFil.WriteLine(printbuf.ToString)
            ' The builder is reused for each output line, so it is cleared after every write.
            printbuf.Clear()
            ' Only the header row (index 0) gets the dashed separator line below it.
            If iRow = 0 Then
                printbuf.Append("|")
                For iCol = 0 To iMaxCol
                    printbuf.Append(PadString("", aryTxtColWidth(iCol), "-", 1) & "|")
                Next iCol
                RecOutFil.WriteLine(printbuf.ToString)
                printbuf.Clear()
            End If
        Next iRow
        RecOutFil.Close()
        RecOutFil = Nothing
        fso = Nothing
        System.Diagnostics.Process.Start(outFileName)
        Exit Sub
HandleErr:
        MsgBox6("Error: " & Err.Number & " " & Err.Description, vbExclamation, "Save Failed!")
        On Error Resume Next
        RecOutFil.Close()
        RecOutFil = Nothing
        fso = Nothing
    End Sub

    Private Sub SetAryTxtColWidth(lstIn As ExList.VB6ExList)
        '*----------------------------------------------------------------------
        'This method uses the SUM of the ListView's ColumnHeader.Width values
        'and the REPORT_MAX_WIDTH_CHARS constant to determine how "wide" each
        'ColumnHeader.Width value is vs. a "character count"
        '
        Dim iColAll As Short
        Dim iColAllVal As Short
        Dim iColKept As Short
        Dim iCol As Short
        iColAll = lstIn.Columns.Count
        ReDim aryTxtColWidth(iColAll - 1)
        For iCol = 0 To iColAll - 1
            ' First pass: sums the widths of columns wider than 4 units.
            If (lstIn.Columns.Item(iCol).Width > 4) Then
                iColAllVal = iColAllVal + lstIn.Columns.Item(iCol).Width
            End If
        Next iCol
        ' Despite its name, iColKept holds width units per character: widths summing to 700 give
        ' 700 \ 140 = 5.
        iColKept = (iColAllVal \ REPORT_MAX_WIDTH_CHARS)
        ' iColAllVal is reused from here as the write index among the kept columns.
        iColAllVal = 0
        For iCol = 0 To iColAll - 1
            If (lstIn.Columns.Item(iCol).Width * Screen6.TwipsPerPixelX) > SKIP_WIDTH Then
                ' With a scale of 5, a column 90 wide becomes 90 \ 5 = 18 characters; the same
                ' SKIP_WIDTH test as ExlistToCsvAry keeps the indexes aligned with the CSV fields.
                aryTxtColWidth(iColAllVal) = lstIn.Columns.Item(iCol).Width \ iColKept
                iColAllVal = iColAllVal + 1
            End If
        Next iCol
    End Sub

    '-------------------------------
    '----------- Buttons -----------
    '--- chkARON <=Auto-Refresh ---
    '-------------------------------

    Private Sub EnableButtons(Optional bEnable As Boolean = True)
        ' Called with False before any long action and with True afterwards, so repeated clicks
        ' can't start a second export, graph or close.
        cmdCSV.Enabled = bEnable
        cmdTxt.Enabled = bEnable
        cmdGraph.Enabled = bEnable
        cmdClose.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Checking the box only reveals the seconds controls, and the timer starts on Apply.
    ''' Unchecking runs cmdApply_Click, which stops the timer, sets the seconds to 0 and stores 0.
    ''' </summary>
    Private Sub chkARON_Click() Handles chkARON.Click
        If chkARON.Checked Then
            ' Val gives 0 for empty or non-numeric text, so either case becomes the 60-second
            ' default.
            If Val(txtSecs.Text) = 0 Then txtSecs.Text = "60"
            ShowAR(True)
        Else
            cmdApply_Click()         'CLEANS UP THE TIMER AND INI
            ShowAR(False)
        End If
    End Sub

    Private Sub ShowAR(Optional bShow As Boolean = True)
        lblSecs.Visible = bShow
        txtSecs.Visible = bShow
        cmdApply.Visible = bShow
    End Sub

    ''' <summary>
    ''' Applies the auto-refresh setting and persists it. While auto-refresh is on, the only value
    ''' rejected is zero; txtSecs_KeyPress already limits typing to keys AscIsNumeric accepts.
    ''' </summary>
    Private Sub cmdApply_Click() Handles cmdApply.Click
        'QUICK VALIDATION CHECK
        If chkARON.Checked And (Val(txtSecs.Text) = 0) Then
            MsgBox6("Either turn off Auto-Refresh or enter a Seconds value between 1 and 99", vbOKOnly, "Invalid Seconds Value")
            Exit Sub
        End If
        'TIMER AND INI UPDATING
        If Not chkARON.Checked Then       'IF OFF, TURN OFF TIMER
            tmrDashboardRefresh.Enabled = False
            txtSecs.Text = "0"
        Else                             'IF ON, TURN ON TIMER
            tmrDashboardRefresh.Enabled = True
        End If
        ' Read back only after the timer state is set, so an off setting stores 0, which
        ' Form_Activate treats as off on the next open.
        iRefreshTime = Val(txtSecs.Text)
        ZenteBex.lvSysParamUtil.clsSysParamUtil.SetRegistry("DashRefresh", CStr(CInt(iRefreshTime)))
    End Sub

    '-------------------------------
    '----------- Buttons -----------
    '------- cmdClose, cmdCsv, cmdGraph
    '-------- cmdRefresh, cmdTxt  --------
    '-------------------------------

    Private Sub cmdClose_Click() Handles cmdClose.Click
        ' If a fill is running, Form_QueryUnload cancels this unload and FillList performs it when
        ' the fill ends.
        EnableButtons(False)
        Unload6(Me)
    End Sub

    ''' <summary>
    ''' Exports the grid of the current tab; both the normal path and the error path re-enable the
    ''' buttons.
    ''' </summary>
    Private Sub cmdCSV_Click() Handles cmdCSV.Click
        On Error GoTo HandleErr
        EnableButtons(False)
        If ExlistToCsvAry(lstEx.Item(SSTab1.Tab)) Then
            ShowCsvFileFromCsvAry()
        End If
        EnableButtons(True)
        Exit Sub
HandleErr:
        MsgBox6(Err.Number & " " & Err.Description, vbOKOnly, "In cmdCSV_Click")
        EnableButtons(True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Uses FillList's default bRestoreFilterSort = True, so active column filters survive the
    ''' refresh.
    ''' </summary>
    Private Sub cmdRefresh_Click() Handles cmdRefresh.Click
        FillList(lstEx.Item(SSTab1.Tab))
    End Sub

    Private Sub cmdTxt_Click() Handles cmdTxt.Click
        On Error GoTo HandleErr
        EnableButtons(False)
        If ExlistToCsvAry(lstEx.Item(SSTab1.Tab)) Then
            ' Widths are computed from the same column widths that ExlistToCsvAry just tested, so
            ' the field counts match.
            SetAryTxtColWidth(lstEx.Item(SSTab1.Tab))
            ShowTxtFileFromCsvAry()
        End If
        EnableButtons(True)
        Exit Sub
HandleErr:
        MsgBox6(Err.Number & " " & Err.Description, vbOKOnly, "In cmdTxt_Click")
        EnableButtons(True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Works only on the temperature grid (tab 0). It turns the focused row's device name into a
    ''' serial through GetLsnFromName and passes "serial,date" to the graph form through its Tag
    ''' before showing it with Show(1, Nothing).
    ''' </summary>
    Private Sub cmdGraph_Click() Handles cmdGraph.Click
        Dim iLsnIdx As Integer
        Dim sLSN As String = ""
        On Error GoTo HandleErr
        EnableButtons(False)
        ' No focused node makes this line raise, and HandleErr restores the buttons.
        iLsnIdx = lstEx(0).FocusedNode.Id
        sLSN = GetLsnFromName(lstEx(0).GetRow(iLsnIdx)(0))
        Dim zIndex As DateTime = GetLastTempNCDate(sLSN)
        elock3_TGraph.Tag = sLSN & "," & zIndex.ToString(SqlDb.UNAMBIG_DB_DATEFORMAT) 'LSN + "," + DateTime
        elock3_TGraph.Show(1, Nothing)
        EnableButtons(True)
        Exit Sub
HandleErr:
        MsgBox6(Err.Number & " " & Err.Description, vbOKOnly, "In cmdGraph_Click")
        EnableButtons(True)
    End Sub

    ''' <summary>
    ''' Returns the InsertDate of the newest temperature non-compliance (flags with b but not n,
    ''' status not NARC) across the live and archive tables, or Now when there is none or the query
    ''' fails, so the graph always receives a date.
    ''' </summary>
    Private Function GetLastTempNCDate(LSN As String) As DateTime
        Try
            Dim sFlags As String = "Status <> 'NARC' AND Flags LIKE '%b%' AND FLAGS NOT LIKE '%n%'"
            ' Doubles single quotes so the serial stays inside the SQL string literal.
            Dim sSafeLSN As String = Replace(LSN, "'", "''")
            ' The outer ORDER BY puts the highest StatusID of both tables first, and only that
            ' first row is read.
            Dim sqlText As String = $"(SELECT InsertDate, OverdueTime, StatusID FROM LockStatus WHERE LockSN='{sSafeLSN}' AND {sFlags}) UNION (SELECT InsertDate, OverdueTime, StatusID FROM LockStatusArchive WHERE LockSN='{sSafeLSN}' AND {sFlags}) ORDER BY StatusID DESC"
            Using rsLS As DorteTia.LightODBC.ADORecordset = db.ExecuteQuery(sqlText)
                If rsLS.EOF Then Return Now()
                Return rsLS.Fields!InsertDate.Value
            End Using
        Catch Ex As Exception
            LogThisIDE("In GetLastNonDate: " & Ex.ToString, "", True, "ERROR")
        End Try
        Return Now()
    End Function

    ''' <summary>
    ''' Rebuilds the columns for one tab. Tab 0 has seven columns with Last Temperature third, tab 2
    ''' has six because it has no status column, and the other tabs have seven with Status third.
    ''' DoBuildStringArray fills values in exactly this order.
    ''' </summary>
    Private Sub CreateColumns(lstIn As ExList.VB6ExList)
        Dim iNdx As Integer
        Dim i As Integer
        Dim aryWidth() As Integer
        Dim sfc As DevExpress.XtraTreeList.StyleFormatConditions.StyleFormatCondition
        Dim sfc2 As DevExpress.XtraTreeList.StyleFormatConditions.StyleFormatCondition
        ' Each array needs one entry per column added below, in the same order; 0 is the width of
        ' the hidden recordset column.
        If lstIn.Index = 0 Then
            aryWidth = {90, 75, 100, 105, 60, 0, 120}
        ElseIf lstIn.Index = 2 Then
            aryWidth = {115, 100, 115, 80, 0, 140}
        Else
            aryWidth = {90, 75, 120, 90, 60, 0, 120}
        End If

        sfc = New DevExpress.XtraTreeList.StyleFormatConditions.StyleFormatCondition
        sfc2 = New DevExpress.XtraTreeList.StyleFormatConditions.StyleFormatCondition
        With lstIn
            ' Nodes, columns and format conditions are cleared first so repeated fills don't stack
            ' duplicates.
            .Nodes.Clear()
            .Columns.Clear()
            .FormatConditions.Clear()
            .Columns.Add(New ExList.Column())
            .Columns(.Columns.Count - 1).Caption = "Device Name"

            .Columns.Add(New ExList.Column())
            .Columns(.Columns.Count - 1).Caption = "Location"

            If .Index = 0 Then
                .Columns.Add(New ExList.Column())
                .Columns(.Columns.Count - 1).Caption = "Last Temperature"
            ElseIf lstIn.Index <> 2 Then
                .Columns.Add(New ExList.Column())
                .Columns(.Columns.Count - 1).Caption = "Status"
            End If

            .Columns.Add(New ExList.Column())
            If .Index = 0 Then
                .Columns(.Columns.Count - 1).Caption = "Last Reading Date/Time"
            Else
                .Columns(.Columns.Count - 1).Caption = "Last Status Date/Time"
            End If

            .Columns.Add(New ExList.Column())
            .Columns(.Columns.Count - 1).Caption = "Compliant?"
            .Columns(.Columns.Count - 1).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

            ' The YES and NO rules color the Compliant? cells through expressions that name the
            ' column caption.
            sfc.Value1 = "YES"
            sfc.Value2 = "YES"
            sfc.Condition = DevExpress.XtraGrid.FormatConditionEnum.Equal
            sfc.Expression = "[Compliant?] == 'YES'"
            sfc.Appearance.BackColor = System.Drawing.Color.Lime
            sfc.Appearance.Options.UseBackColor = True
            sfc.Column = .Columns(.Columns.Count - 1)
            .FormatConditions.Add(sfc)

            sfc2.Value1 = "NO"
            sfc2.Value2 = "NO"
            sfc2.Condition = DevExpress.XtraGrid.FormatConditionEnum.Equal
            sfc2.Expression = "[Compliant?] == 'NO'"
            sfc2.Appearance.BackColor = System.Drawing.Color.Red
            sfc2.Appearance.Options.UseBackColor = True
            sfc2.Column = .Columns(.Columns.Count - 1)
            .FormatConditions.Add(sfc2)

            .Columns.Add(New ExList.Column())        'THIS COLUMN CONTAINS HIDDEN RECORDSET INFO
            ' iNdx marks the hidden column, which the loop below leaves unsizeable and without
            ' filter settings.
            iNdx = .Columns.Count - 1
            .Columns(.Columns.Count - 1).Caption = ""
            .Columns(.Columns.Count - 1).OptionsColumn.ReadOnly = True

            .Columns.Add(New ExList.Column())
            .Columns(.Columns.Count - 1).Caption = "Last Non-compliant Date/Time"

            For i = 0 To .Columns.Count - 1
                .Columns(i).Visible = True
                .Columns(i).Width = aryWidth(i)
                ' Name keeps the plain caption even after a '*' is added to Caption, and
                ' UpdateColCaptions finds columns by this name.
                .Columns(i).Name = .Columns(i).Caption
                If i = iNdx Then
                    .Columns(i).OptionsColumn.AllowSize = False
                Else
                    .Columns(i).FilterMode = DevExpress.XtraGrid.ColumnFilterMode.DisplayText
                    .Columns(i).OptionsFilter.FilterPopupMode = DevExpress.XtraTreeList.FilterPopupMode.List
                End If
                .Columns(i).OptionsColumn.AllowMove = False
            Next i
            ' Sizing runs before the captions are restored, on widths taken straight from
            ' aryWidth.
            ResizeColumns(lstIn)                    'SIZES THE COLUMNS TO FIT IN THE LSTEX CONTROL
            UpdateColCaptions(lstIn)                'Update Column captions, in case any have filters set
        End With

    End Sub

    Private Function SumColumnsWidth(lstIn As ExList.VB6ExList) As Integer
        Dim totalColumnsWidth As Integer = 0
        Dim columnIndex As Integer

        For columnIndex = 0 To lstIn.Columns.Count - 1
            totalColumnsWidth += lstIn.Columns(columnIndex).Width
        Next columnIndex

        Return totalColumnsWidth
    End Function

    ''' <summary>
    ''' Scales each column so the total fits the control: a width of 880 with columns summing to 625
    ''' gives (880 - 5) / 625 = 1.4, so 90 becomes 126. Columns at or below SKIP_WIDTH, such as the
    ''' width-0 hidden one, stay as they are.
    ''' </summary>
    Private Sub ResizeColumns(lstIn As ExList.VB6ExList)
        Const buffer As Integer = 5
        Dim factor As Single = (lstIn.NetObject.Width - buffer) / SumColumnsWidth(lstIn)
        Dim i As Integer
        For i = 0 To lstIn.Columns.Count - 1
            If lstIn.Columns(i).Width > SKIP_WIDTH Then
                lstIn.Columns(i).Width *= factor
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Writes to the slot at currentIdx and advances it; the caller must have sized the array, as
    ''' DoBuildStringArray does with ReDim.
    ''' </summary>
    Private Sub BuildStringArray(ByRef aryIn() As String, ByVal valToAdd As String, ByRef currentIdx As Integer)
        aryIn(currentIdx) = valToAdd
        currentIdx += 1
    End Sub

    ''' <summary>
    ''' Appending form: bInitArray restarts the array with one slot; otherwise the array grows by
    ''' one with ReDim Preserve and the value goes last.
    ''' </summary>
    Private Sub BuildStringArray(ByRef aryIn() As String, ByVal valToAdd As String, Optional bInitArray As Boolean = False)
        Dim iIdx As Integer
        If bInitArray Then
            iIdx = 0
            ReDim aryIn(0)
        Else
            iIdx = UBound6(aryIn) + 1
            ReDim Preserve aryIn(iIdx)
        End If
        aryIn(iIdx) = valToAdd
    End Sub

    ''' <summary>
    ''' Builds one row's values in CreateColumns order. A null StatusID means the left join found no
    ''' status, and placeholders fill every column after the name and location. Otherwise the status
    ''' text (not on tab 2), the record time, YES or NO, an empty hidden cell and a last
    ''' non-compliance value follow.
    ''' </summary>
    Private Sub DoBuildStringArray(ByRef rsLS As DorteTia.LightODBC.ADORecordset, ByRef aryCaptions() As String, iMaxColIdx As Integer, lstIdx As Integer)
        Dim bIsCompliant As Boolean
        ' The placeholder branch and the status branch each write exactly iMaxColIdx + 1 values:
        ' seven on tabs other than 2 and six on tab 2.
        ReDim aryCaptions(iMaxColIdx)
        Dim iCol As Integer = 0
        Call BuildStringArray(aryCaptions, rsLS.Fields!lockname.Value, iCol)
        ' Appending "" turns a null location into an empty string.
        Call BuildStringArray(aryCaptions, rsLS.Fields!LockLocation.Value & "", iCol)
        If VB6VariantMethods.IsNull6(rsLS.Fields!StatusID.Value) Then      'NO STATUS RECORD EXISTS
            Call BuildStringArray(aryCaptions, "- No Data -", iCol)
            Call BuildStringArray(aryCaptions, " - - - ", iCol)
            If lstIdx <> 2 Then Call BuildStringArray(aryCaptions, " - - - ", iCol)
            Call BuildStringArray(aryCaptions, "", iCol)
            Call BuildStringArray(aryCaptions, " - - - ", iCol)
            Exit Sub
        End If
        ' Computed once and used for both the date column and, when non-compliant, the last
        ' non-compliance column.
        Dim sLastDateTime As String = Format6(rsLS.Fields!InsertDate.Value, "yy/mm/dd hh:mm:ss")    'THIS IS ALWAYS (BOTH TYPES OF) LST.COLUMN 2
        bIsCompliant = IsCompliant(lstIdx, rsLS)
        If lstIdx <> 2 Then Call BuildStringArray(aryCaptions, GetCurrStatus(lstIdx, rsLS), iCol)
        Call BuildStringArray(aryCaptions, sLastDateTime, iCol)
        If bIsCompliant Then
            Call BuildStringArray(aryCaptions, "YES", iCol)
        Else
            Call BuildStringArray(aryCaptions, "NO", iCol)
        End If
        Call BuildStringArray(aryCaptions, "", iCol) '<---HIDDEN RECORDSET COLUMN HOLDS EXTRA DATA!
        ' A compliant row shows when non-compliance last happened ("Never" if it never did), while
        ' a non-compliant row shows when the current one started: the overdue time on tab 3, the
        ' record time elsewhere.
        If bIsCompliant Then
            Call BuildStringArray(aryCaptions, GetLastNCDateStrPerIdx(CStr(rsLS.Fields!LockSN.Value), lstIdx), iCol) '<---HOLDS THE LAST NON-COMPLIANCE DATE STRING
        Else
            If lstIdx = 3 Then
                Call BuildStringArray(aryCaptions, Format6(rsLS.Fields!OverdueTime.Value, "yy/mm/dd hh:mm:ss"), iCol)
            Else
                Call BuildStringArray(aryCaptions, sLastDateTime, iCol)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Queries every lock with its latest status and keeps only locks whose capability settings
    ''' suit this tab. For each kept lock it adds a node from DoBuildStringArray and stores a note
    ''' in the node Tag, then reselects the previously selected device.
    ''' </summary>
    Private Sub FillData(list As ExList.VB6ExList)
        'LOCKSTATUS.STATUSID IS AUTONUMBER AND IS UNIQUE BY DB, SO
        'YOU CAN USE IT TO GET A DEFINITE READ ON THE CURRENT STATUS
        Dim j As Integer                                'COUNTER FOR DELIVERING PER-COLUMN DATA
        Dim iColMax As Integer                          'THE # OF COLUMNS IN LST CONTROLS
        Dim ndx As Integer                              'A COUNTER FOR ROW ADDING
        Dim bufStr() As String = {}
        Dim rsLS As DorteTia.LightODBC.ADORecordset
        Dim v As New ZenteBex.JColDLL.jCollection
        Dim sqlText As String
        Dim lastSelectedIdx As Integer = -1
        Dim bUpdating As Boolean = False

        On Error GoTo HandleErr

        ' Every lock whose type is not 'S' is left-joined to its highest-StatusID non-NARC status,
        ' so a lock with no status still appears, with null status fields.
        sqlText = "SELECT L.LockName, L.LockLocation, L.JCObject, LS.* FROM Locks AS L "
        sqlText &= "LEFT OUTER JOIN (SELECT * from lockstatus as LS "
        sqlText &= "WHERE LS.statusID=(select MAX(StatusID) FROM LockStatus AS LS2 "
        sqlText &= "WHERE Status<>'NARC' AND LS.LockSN=LS2.LockSN group by LS2.locksn)) as LS "
        sqlText &= "ON L.LockSN = LS.LockSN WHERE L.LockType<>'S'"
        rsLS = db.ExecuteQuery(sqlText)
        iColMax = list.Columns.Count - 1
        ' BeginUpdate must be paired with EndUpdate; bUpdating tells the error path whether that
        ' pairing is still owed.
        list.BeginUpdate()
        bUpdating = True
        Do Until rsLS.EOF
            ' One collection is reused for every record, so it is cleared before each import.
            v.ZAP()
            v.importString(rsLS.Fields!JCObject.Value)
            Dim mustConsider = True
            ' Tab 0 needs a nonzero TempLock ii(0). Tabs 1 and 2 need DoorAlarm to be present with
            ' a nonzero AuxSwitch ii(0). Tab 3 needs HardNetEnable ii(1) and NetworkLock ii(0)
            ' both nonzero. Any other index keeps every lock.
            Select Case list.Index
                Case 0
                    If v.qi("TempLock").ii(0) = 0 Then mustConsider = False
                Case 1, 2
                    If v.Contains("DoorAlarm") Then
                        If v.qi("DoorAlarm").qi("AuxSwitch").ii(0) = 0 Then mustConsider = False
                    Else
                        mustConsider = False
                    End If
                Case 3
                    If (v.qi("HardNetEnable").ii(1) = 0) OrElse (v.qi("NetworkLock").ii(0) = 0) Then mustConsider = False
            End Select
            If mustConsider Then
                Call DoBuildStringArray(rsLS, bufStr, iColMax, list.Index)
                list.Nodes.Add().SetValue(0, bufStr(0))           'PLACE DEVICE NAME IN COL 0 VIA NODE
                ndx = list.Nodes.Count - 1
                ' Matches by device name; when several rows share a name, the last one wins.
                If sLastSelected = bufStr(0) Then lastSelectedIdx = ndx 'Detect if name of last selected is the same. If so, save the index for later selection
                For j = 1 To iColMax                              'ndx = Node id, j = Column id
                    list.Nodes(ndx).SetValue(j, bufStr(j))        ' --- so, fill the remaining column data
                Next j
                ' Notes are looked up only on tabs 0 to 2 and only when the last non-compliance
                ' cell parses as a date, so "Never", " - - - " and "ERROR" rows get an empty Tag.
                If list.Index < 3 AndAlso IsDate6(list.Nodes(ndx).GetDisplayText(iColMax)) Then    'Fill notes, if last non-compliance is a date
                    list.Nodes(ndx).Tag = GetLastNote(CStr(rsLS.Fields!LockSN.Value), list.Index)
                Else
                    list.Nodes(ndx).Tag = ""
                End If
            End If
            rsLS.MoveNext()
        Loop
        ' Selection is restored after all rows exist, so the index refers to the final node list.
        If lastSelectedIdx >= 0 Then list.Nodes(lastSelectedIdx).Selected = True
        v.ZAP()
        v = Nothing
        rsLS.Close()
        rsLS = Nothing
        list.EndUpdate()
        Exit Sub

' The handler shows and logs the error, ends the update if one is open, and closes the recordset
' with errors ignored.
HandleErr:
        MsgBox6(Err.Number & " " & Err.Description, vbExclamation, "Error Filling Data Grid!")
        LogThisIDE("In FillData: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        On Error Resume Next
        If bUpdating Then list.EndUpdate()
        rsLS.Close()
    End Sub


    ''' <summary>
    ''' Returns the newest non-compliance time for the tab's condition across the live and archive
    ''' tables: "Never" if there is none, "ERROR" on failure. Tab 3 reports OverdueTime and the
    ''' other tabs report InsertDate.
    ''' </summary>
    Private Function GetLastNCDateStrPerIdx(sLSN As String, iIdx As Integer) As String
        'THIS FUNCTION WILL LOCATE THE MOST RECENT NON_COMPLIANCE
        'RECORD OF THE ITEM IN QUESTION AND RETURN THE RESULTS
        On Error GoTo HandleErr
        Dim flgs As String = ""
        Select Case iIdx
            Case 0                              'Temperature for LockStatus table
                ' Each tab's filter mirrors the matching test in IsCompliant, so the history
                ' search looks for the same condition that marks a row NO.
                flgs = "Flags LIKE '%b%' AND FLAGS NOT LIKE '%n%'"
            Case 1                              'Door Ajar for LockStatus table
                flgs = "Flags LIKE '%e%' AND FLAGS LIKE '%k%'"
            Case 2                              'Unauthorized Entry for LockStatus table
                flgs = "Flags LIKE '%f%' AND FLAGS LIKE '%j%'"
            Case 3                              'Overdue for LockStatus table
                flgs = "Status LIKE '%Overdue%' AND Status NOT LIKE '%OverdueSQ%'"
            Case 4                              'BatteryState for LockStatus table
                flgs = "Status LIKE '%Battery%' AND Status NOT LIKE '%BatterySQ%'"

        End Select
        Dim sSafeLSN As String = Replace(sLSN, "'", "''")
        ' Both tables contribute their matching rows, and the outer ORDER BY puts the highest
        ' StatusID first. An index outside 0 to 4 leaves flgs empty, the SQL ends in AND, and the
        ' query fails to "ERROR".
        Dim sqlText As String = $"(SELECT InsertDate, OverdueTime, StatusID FROM LockStatus WHERE LockSN='{sSafeLSN}' AND Status<>'NARC' AND {flgs}) UNION (SELECT InsertDate, OverdueTime, StatusID FROM LockStatusArchive WHERE LockSN='{sSafeLSN}' AND Status<>'NARC' AND {flgs}) ORDER BY StatusID DESC"
        Using rs1 = db.ExecuteQuery(sqlText)

            If rs1.EOF Then
                Return "Never"
            End If

            If iIdx = 3 Then
                Return Format6(rs1.Fields!OverdueTime.Value, "yy/mm/dd hh:mm:ss")
            Else
                Return Format6(rs1.Fields!InsertDate.Value, "yy/mm/dd hh:mm:ss")
            End If
        End Using

HandleErr:
        LogThisIDE("In GetLastNCDateStrPerIdx: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        Return "ERROR"
    End Function

    ''' <summary>
    ''' Returns the newest ExtraData note whose Status contains the tab's alarm marker, searching
    ''' the live and archive entry logs by descending RecordID. Tabs 3 and 4 return "" without a
    ''' query, a missing note gives "", and a failure gives "ERROR".
    ''' </summary>
    Private Function GetLastNote(sLSN As String, iIdx As Integer) As String
        'PURPOSE OF THIS FUNCTION IS TO LOCATE
        'THE MOST RECENT NON-COMPLIANCE NOTE STATUS,
        'EXTRACT THE NOTE IF IT EXISTS
        On Error GoTo errorHandler
        Dim rs As DorteTia.LightODBC.ADORecordset
        Dim bufStr As String = ""
        Dim bufStr2 As String = ""
        Dim lastFound As String = ""
        If iIdx = 3 OrElse iIdx = 4 Then Return ""
        rs = New DorteTia.LightODBC.ADORecordset
        ' UNION ALL keeps every matching row from both tables before the descending RecordID sort.
        bufStr = "SELECT * FROM ((" & GetSelectSQL("EntryLog", sLSN) & ") UNION ALL (" & GetSelectSQL("EntryLogArchive", sLSN) & ")) AS EL ORDER BY RecordID DESC"
        rs.Open(bufStr, db, DorteTia.LightODBC.ADOCursorTypeEnum.adOpenStatic, DorteTia.LightODBC.ADOLockTypeEnum.adLockReadOnly)
        Select Case iIdx
            Case 0                              'Temperature for LockStatus table
                bufStr = "Alarm: Temper"        'bufStr2 will hold resulting note
            Case 1                              'Door Ajar for LockStatus table
                bufStr = "Alarm: Ajar;"         'bufStr2 will hold resulting note
            Case 2                              'Unauthorized Entry for LockStatus table
                bufStr = "Alarm: Unauthor"      'bufStr2 will hold resulting note
        End Select

        bufStr2 = ""
        ' Stops at the first matching row, which is the newest because of the sort.
        Do Until rs.EOF Or bufStr2 <> ""    'UNTIL EOF OR A NOTE HAS BEEN SET TO bufStr2,
            If InStr(1, rs.Fields("Status").Value, bufStr) > 0 Then bufStr2 = rs.Fields("ExtraData").Value 'ADD TO THE STRING (NULLS AUTOSTRIP)
            rs.MoveNext()                   '<---REGARDLESS CHECK THE NEXT HIT
        Loop
        ' The stored "XYESX" value is shown to the user as "To Be Determined".
        If bufStr2 = "XYESX" Then bufStr2 = "To Be Determined"
        lastFound = bufStr2
        rs.Close()                          '<---NEED TO SET COMPLIANCE LIST ITEM'S TAG TO
        rs = Nothing                        ' THIS STRING
        Return lastFound
errorHandler:
        LogThisIDE("In GetLastNote: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        On Error Resume Next
        rs.Close()
        Return "ERROR"
    End Function

    Private Function GetSelectSQL(table As String, LSN As String) As String
        Dim bufStr As String
        ' ExtraData<>'' drops rows with no note; rows with SQL NULL are dropped too because the
        ' comparison is not true for them.
        bufStr = "SELECT RecordID, Status, ExtraData FROM " & table & " WHERE ExtraData<>'' AND LockSN ='" & Replace(LSN, "'", "''") & "' "
        Return bufStr
    End Function

    ''' <summary>
    ''' Starts from True and returns False only when the latest status record shows the tab's
    ''' condition: on tab 0, Flags "ab" is non-compliant while "abn" is compliant. On tab 4,
    ''' BatteryState above 2 (Low or Critical) is non-compliant, and any other index is always
    ''' compliant.
    ''' </summary>
    Private Function IsCompliant(iIdx As Integer, rsIn As DorteTia.LightODBC.ADORecordset) As Boolean
        'RETURNS WHETHER THE LAST NON-COMPLIANCE STATUS RECORD
        '  IS STILL IN EFFECT OR LAPSED
        Dim bRetVal As Boolean = True
        Select Case iIdx
            Case 0                              'Temperature for LockStatus table
                If InStr(rsIn.Fields("Flags").Value, "b") > 0 And InStr(rsIn.Fields("Flags").Value, "n") = 0 Then
                    bRetVal = False
                End If
            Case 1                              'Door Ajar for LockStatus table
                If InStr(rsIn.Fields("Flags").Value, "e") > 0 And InStr(rsIn.Fields("Flags").Value, "k") > 0 Then
                    bRetVal = False
                End If
            Case 2                              'Unauthorized Entry for LockStatus table
                If InStr(rsIn.Fields("Flags").Value, "f") > 0 And InStr(rsIn.Fields("Flags").Value, "j") > 0 Then
                    bRetVal = False
                End If
            Case 3                              'Overdue for LockStatus table
                If InStr(1, rsIn.Fields("Status").Value, "Overdue") > 0 AndAlso InStr(1, rsIn.Fields("Status").Value, "OverdueSQ") = 0 Then
                    bRetVal = False
                End If
            Case 4                              'BatteryState for LockStatus table
                If (rsIn.Fields("BatteryState").Value > 2) Then
                    bRetVal = False
                End If
        End Select
        Return bRetVal
    End Function

    ''' <summary>
    ''' Builds the Status column text for the tab. Tab 0 divides CurrTemp by 100 and converts it
    ''' from K to the device's TempList Units (C if absent): 29815 becomes 298.15 K before
    ''' conversion. Tabs 1 and 2 report the ajar seconds, tab 3 the call-in due time, and tab 4 a
    ''' battery label.
    ''' </summary>
    Private Function GetCurrStatus(idx As Integer, rs As DorteTia.LightODBC.ADORecordset) As String
        Dim sigUnit As String = ""
        Dim bufInt As Integer
        Dim bufSing As Single
        Dim v As New ZenteBex.JColDLL.jCollection
        Select Case idx
            Case 0                      'GETTING TEMPERATURE VALUE (AND UNITS)
                v.importString(rs.Fields!JCObject.Value)
                If v.Contains("TempList") Then
                    sigUnit = v.qi("TempList").qi("Units").sst("C")
                Else
                    sigUnit = "C"
                End If
                bufSing = rs.Fields!CurrTemp.Value / 100
                v.ZAP()
                v = Nothing
                Return (New ZenteBex.lvupdate.clsUpdate).FormatToTenths(ConvertTempFromTo(bufSing, "K", sigUnit)) & " " & sigUnit
            Case 1, 2                   'GETTING AJAR STATUS
                bufInt = rs.Fields!AjarPeriod.Value
                If bufInt = 0 Then
                    Return "Door closed"
                Else
                    Return "Ajar for " & bufInt & " seconds"
                End If
            Case 3
                ' DateDiff with "yyyy" counts calendar-year boundaries, so a due time in the
                ' current year or earlier shows its date, while one in a later year shows N/A.
                If DateDiff6("yyyy", Now, rs.Fields!OverdueTime.Value) < 1 Then
                    Return "Call-in due: " & Format6(rs.Fields!OverdueTime.Value, "yy/mm/dd hh:mm:ss")
                Else
                    Return "Call-in due: N/A"
                End If
            Case 4
                ' BatteryState values outside 0 to 4 give an empty status.
                Select Case rs.Fields!BatteryState.Value
                    Case 0
                        Return "Battery: 0 - Excellent"
                    Case 1
                        Return "Battery: 1 - Good"
                    Case 2
                        Return "Battery: 2 - Fair"
                    Case 3
                        Return "Battery: 3 - Low"
                    Case 4
                        Return "Battery: 4 - Critical"
                    Case Else
                        Return ""
                End Select
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' After CreateColumns has rebuilt the columns with plain captions, puts the '*' captions back
    ''' for filtered columns and reapplies the filter; it does nothing when no filter is active.
    ''' </summary>
    Sub UpdateColCaptions(lvNew As ExList.VB6ExList)
        Dim columnName, newCaption As String
        If getVisitor Is Nothing Then Return
        For Each a As String In getVisitor.List
            columnName = a.Substring(2, a.Length - 3)
            newCaption = a.Substring(1, a.Length - 2)
            If (lvNew.Columns.Item(columnName) IsNot Nothing) Then
                lvNew.Columns.Item(columnName).Caption = newCaption
            End If
        Next
        lvNew.FilterNodes()
    End Sub

    Private Sub FillList(lstIn As ExList.VB6ExList, Optional bRestoreFilterSort As Boolean = True)
        'CLEARS THE LV CONTROL, IF ANY OLD ROWS EXIST,
        'THEN FILLS THE LV CONTROL WITH ROWS FROM
        'THE DATABASE LOCKS TABLE RECORDSET MATCHING THE
        'CRITERIA (DOOR CAPABILITY, TEMPERATURE CONTROL,
        'NETWORK CONTROL)
        On Error GoTo errorHandler
        ' Re-entrancy guard: a timer tick or click that arrives during a fill is ignored rather
        ' than queued.
        If bMidFill Then Exit Sub
        bMidFill = True
        Me.Cursor = Cursors.WaitCursor
        ' Every shown caller uses the default True, which keeps the column filters.
        If Not bRestoreFilterSort Then lstIn.ClearColumnsFilter()
        If lstIn.Index < 3 Then
            txtNotes.Item(lstIn.Index).Text = ""
        End If
        ' Hidden until lstEx_SelectionChanged finds a temperature row with a dated non-compliance.
        cmdGraph.Visible = False
        ' Columns must exist first because FillData sizes each row from the column count.
        Call CreateColumns(lstIn)
        Call FillData(lstIn)
        Me.Cursor = Cursors.Default
        bMidFill = False
        ' Carries out a close that Form_QueryUnload cancelled during the fill.
        If bUnloadQueued Then
            Call Unload6(Me)
            Exit Sub
        End If
        Exit Sub
' The error path restores the cursor and clears bMidFill so later fills can still run.
errorHandler:
        Me.Cursor = Cursors.Default
        bMidFill = False
        MsgBox6(Err.Number & " " & Err.Description, vbExclamation, "In FillList")
        LogThisIDE("In FillList:  " & Err.Number & " " & Err.Description, "", True, "ERROR")
        Exit Sub
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate
        ' Static, so the first fill and the loading of the refresh setting happen only on the
        ' first activation of this form instance.
        Static bActivated As Boolean
        If Not bActivated Then
            bActivated = True
            ' The argument only fills PreviousTab; FillList uses SSTab1.Tab, which is the current
            ' tab.
            Call SSTab1_Click(0)                             'FILL LIST ON STARTUP
            ' Falls back to "60" when the registry value doesn't exist; a stored 0 unchecks
            ' auto-refresh instead of starting the timer.
            txtSecs.Text = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetRegistryNoExists("DashRefresh", "60")
            iRefreshTime = Val(txtSecs.Text)
            If iRefreshTime = 0 Then
                chkARON.Checked = False
            Else
                tmrDashboardRefresh.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets fonts and the call-in note, then raises bDoneLoading last so Form_Resize runs only once
    ''' the form is ready.
    ''' </summary>
    Private Sub Form_Load() Handles MyBase.Load
        Dim i As Short
        iSeconds = 0
        For i = 0 To SSTab1.Tabs - 1
            lblColHeaderL(i).FontBold = True
            lblColHeaderR(i).FontBold = True
        Next i
        lblCallInDue.Caption = "'Call-in due' = (Last Call-in Time) + (Update Interval minutes) + (Alert if Overdue minutes)"
        bDoneLoading = True
        CenterToParent()
    End Sub

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
        ' Setting Cancel = 1 refuses the close while a fill runs; FillList unloads afterwards
        ' because bUnloadQueued is set.
        If bMidFill Then
            bUnloadQueued = True
            Cancel = 1
        End If
    End Sub

    Private Sub Form_Resize() Handles MyBase.Resize
        If bDoneLoading Then
            ' Errors are skipped so that a very small form, which can yield negative sizes,
            ' doesn't stop the rest of the layout.
            On Error Resume Next
            Dim i As Short
            Dim frmH, frmW As Integer
            frmH = ScaleHeight
            frmW = ScaleWidth
            ' Every position is a fixed twip offset from the bottom or right edge of the form's
            ' scale area.
            SSTab1.Height = frmH - 1440
            SSTab1.Width = frmW
            fraAutoRefresh.Top = frmH - 1335
            lblAlnenix.Top = frmH - 675
            cmdCSV.Top = frmH - 585
            cmdTxt.Top = frmH - 585
            lblCallInDue.Top = cmdTxt.Top - lblCallInDue.Height - 150
            lblDtFormat.Top = lblCallInDue.Top - lblDtFormat.Height - 150
            cmdClose.Top = frmH - 585
            cmdClose.Left = frmW - cmdClose.Width - 200
            cmdRefresh.Top = frmH - 585
            cmdRefresh.Left = cmdClose.Left - cmdRefresh.Width - 500
            cmdGraph.Top = SSTab1.Height - 1065
            ' Covers five grids; only the first three tabs have notes controls.
            For i = 0 To 4
                If i < 3 Then                                   ' those tabs that have lblNotes_00
                    lblNotes.Item(i).Top = SSTab1.Height - 1035
                    txtNotes.Item(i).Top = SSTab1.Height - 1095
                    txtNotes.Item(i).Multiline = True
                End If
                lstEx.Item(i).Height = frmH - 3055                      ' all tabs have listboxes
                lstEx.Item(i).Width = frmW - 135
                lblColHeaderR.Item(i).Left = SSTab1.Width - 2100
                lblColHeaderL.Item(i).Left = 600
            Next i
            ' Only the visible tab's columns are rescaled; the other tabs are scaled again by
            ' CreateColumns when they are refilled.
            ResizeColumns(lstEx.Item(SSTab1.Tab))

        End If
    End Sub

    ''' <summary>
    ''' With a filter active, adds '*' to each filtered column's caption and rewrites the filter
    ''' string to reference the starred text, keeping the visitor for UpdateColCaptions. With no
    ''' filter, removes leading '*' from captions and clears getVisitor.
    ''' </summary>
    Private Sub lstEx_FilterChange(ByRef Index As Short)
        'ADD A '*' CHARACTER TO END OF HEADER STRING FOR COLUMNS WITH FILTERS
        Dim col As DevExpress.XtraTreeList.Columns.TreeListColumn
        Dim colCaption As String
        Dim myTreeList As ExList.VB6ExList = lstEx(Index)
        If myTreeList.ActiveFilterInfo IsNot Nothing Then
            getVisitor = New ExList.Visitor()
            myTreeList.ActiveFilterCriteria.Accept(getVisitor)
            For Each a As String In getVisitor.List
                colCaption = a.Substring(1, a.Length - 2)
                If (myTreeList.Columns.Item(colCaption) IsNot Nothing) Then
                    ' Columns that already start with '*' are skipped, so repeated events don't
                    ' produce "**".
                    If Not myTreeList.Columns.Item(colCaption).GetCaption()(0).Equals("*"c) Then
                        myTreeList.Columns.Item(colCaption).Caption = "*" & myTreeList.Columns.Item(colCaption).GetCaption()
                        myTreeList.ActiveFilterString = lstEx(Index).ActiveFilterString.Replace("[" & colCaption & "]", "[*" & colCaption & "]")
                    End If
                End If
            Next
            ' The filtered view's first node takes the focus.
            lstEx(Index).FocusedNode = lstEx(Index).Nodes.FirstNode      'listview moves focus to first item
        Else    '' NO Filters set
            For Each col In myTreeList.Columns
                If col.GetCaption().Length > 0 Then
                    If col.GetCaption()(0).Equals("*"c) Then col.Caption = Mid(col.GetCaption(), 2)
                End If
            Next
            getVisitor = Nothing
        End If
        myTreeList = Nothing

    End Sub

    Private Sub lstEx_SelectionChanged(ByRef Index As Short)
        Dim idx As Integer
        Dim statCol As Short
        Try
            ' Compliant? is column 3 on tab 2, which has no status column, and column 4 on every
            ' other tab.
            If Index = 2 Then statCol = 3 Else statCol = 4
            idx = lstEx(Index).FocusedNode.Id
            sLastSelected = lstEx(Index).GetRow(idx)(0)
            lstEx(Index).Appearance.FocusedRow.ForeColor = System.Drawing.SystemColors.Window      'LEAVE IT IN, IT BREAKS OTHERWISE!!!
            ' One FocusedRow BackColor is used for "NO" rows and the other for any other value.
            If lstEx(Index).GetRow(idx)(statCol) = "NO" Then
                lstEx(Index).Appearance.FocusedRow.BackColor = System.Drawing.ColorTranslator.FromOle(187)
            Else
                lstEx(Index).Appearance.FocusedRow.BackColor = System.Drawing.ColorTranslator.FromOle(48640)
            End If
            If Index = 0 Then                   'TEMPERATURE GRAPH
                ' Column 6 on tab 0 is the last non-compliance; the graph is offered only when it
                ' holds something other than "Never" or the no-data placeholder.
                If lstEx(0).GetRow(idx)(6) = "Never" OrElse lstEx(0).GetRow(idx)(6) = " - - - " Then
                    cmdGraph.Visible = False
                Else
                    cmdGraph.Visible = True
                End If
            End If
            Try
                ' Shows the note that FillData stored in the node Tag; tabs 3 and 4 have no notes
                ' box.
                If Index < 3 Then txtNotes.Item(Index).Text = lstEx(Index).Nodes(idx).Tag
            Catch zEx As Exception
                LogThisIDE("OOPS with txtNotes Node(SelIdx): " & zEx.ToString, "", True, "ERROR")
            End Try
        Catch Ex As Exception
            LogThisIDE("OOPS: " & Ex.ToString, "", True, "ERROR")
        End Try
    End Sub

    Private Sub SSTab1_Click(ByRef PreviousTab As Short) Handles SSTab1.Click
        ' The call-in explanation matters only on tab 3, whose Status column shows the call-in due
        ' time.
        If SSTab1.Tab = 3 Then
            lblCallInDue.Visible = True
        Else
            lblCallInDue.Visible = False
        End If
        Call FillList(lstEx.Item(SSTab1.Tab))
    End Sub

    ''' <summary>
    ''' A refresh fires once iSeconds exceeds iRefreshTime and the counter then restarts at 1. With
    ''' 60, the first refresh comes on tick 62 (counter 0 to 61) and later ones every 61 ticks
    ''' (counter 1 to 61).
    ''' </summary>
    Private Sub tmrDashboardRefresh_Timer() Handles tmrDashboardRefresh.Timer
        If iSeconds > iRefreshTime Then
            FillList(lstEx.Item(SSTab1.Tab))
            iSeconds = 1
        Else
            iSeconds += 1
        End If
    End Sub

    Private Sub txtSecs_KeyPress(ByRef KeyAscii As Short) Handles txtSecs.KeyPress
        ' A key that AscIsNumeric rejects is swallowed by setting KeyAscii to 0.
        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
        End If
    End Sub

End Class
