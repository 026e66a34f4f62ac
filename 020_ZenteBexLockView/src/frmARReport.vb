''' <summary>
''' Builds an access-rights report as a text or CSV file from the items the user picks in the
''' tvARReport tree. The tree lists either locks or users, depending on the mode taken from Tag at
''' first activation. Selection state lives in cTVMS, which Form_Load creates and every report step
''' reads. A report button calls CreateReport, which asks for a path, fills an ARRec array through
''' FillLockFileLineAry or FillUserFileLineAry by querying db for each selected node, and writes a
''' title, a header, an underline (text format only) and the rows through MakeLineToWrite. The fill
''' functions return the array's upper bound, so -1 signals either no rows or a failure.
''' </summary>
Friend Class frmARReport
    Inherits DorteTia.VB6Library.VB6Form

    Friend Enum FileType
        ftTxt
        ftCsv
    End Enum

    ''' <summary>
    ''' One report row. Every field is text, so slot and latch numbers are formatted before they are
    ''' stored. The header and underline rows reuse the same shape.
    ''' </summary>
    Friend Structure ARRec
        Dim Uname As String
        Dim Lname As String
        Dim LSN As String
        Dim LxID As String
        Dim Lxname As String
        Dim Slot As String
    End Structure

    ''' <summary>
    ''' Character widths of the fixed text columns, passed to PadString for each field of a
    ''' text-format line.
    ''' </summary>
    Friend Enum ColWidth
        COLWIDTH_LNAME = 20
        COLWIDTH_LSN = 20
        COLWIDTH_LXID = 9
        COLWIDTH_LXNAME = 36
        COLWIDTH_SLOT = 11
        COLWIDTH_UNAME = 20
    End Enum

    ''' <summary>
    ''' Multi-select helper bound to tvARReport in Form_Load. The report functions read the
    ''' selection count and the selected nodes only through it, so it must exist before any button
    ''' handler runs.
    ''' </summary>
    Private cTVMS As cTvMultiSel
    ''' <summary>
    ''' Set on the first Activate, so the mode taken from Tag is applied once and later activations
    ''' keep the user's choice.
    ''' </summary>
    Private bModeApplied As Boolean

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        MyBase.ObjectIsInitializing = False
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdClearAll_Click() Handles cmdClearAll.Click
        cTVMS.Clear(True)
    End Sub

    Private Sub cmdCSVReport_Click() Handles cmdCSVReport.Click
        CreateReport(FileType.ftCsv)
    End Sub

    Private Sub cmdTextReport_Click() Handles cmdTextReport.Click
        CreateReport(FileType.ftTxt)
    End Sub

    ''' <summary>
    ''' The wait cursor is set first, and every exit, including the error handler, restores it. A
    ''' report is written only when something is selected, a path is chosen and the fill returns an
    ''' upper bound of 0 or more.
    ''' </summary>
    Private Sub CreateReport(repType As FileType)
        Dim ary() As ARRec
        Dim sAns As String = ""
        Dim sNow As Date
        Dim sFileExt As String = ""
        Dim sFileName As String = ""
        Dim i As Short
        Dim lNumElem As Short
        Dim oFSO As New DorteTia.VB6Library.VB6FileSystemObject
        Dim tmpFile As DorteTia.VB6Library.VB6TextStream
        Dim strToWrite As String = ""

        On Error GoTo CreateReport_Error

        sNow = Now
        If repType = FileType.ftCsv Then
            sFileExt = ".csv"
        Else
            sFileExt = ".txt"
        End If
        ' The name is stamped with the current time as yyMMdd-HHmm plus the chosen extension, so
        ' two reports started in the same minute get the same suggested name.
        sFileName = "AccessRights_" & sNow.ToString("yyMMdd-HHmm") & sFileExt
        Me.Cursor = Cursors.WaitCursor
        If ItemSelected() Then
            sAns = SetTxtCsvFilePathName(CommonDialog1, sFileName)
            ' An empty path from the dialog helper ends the method without writing anything.
            If sAns <> "" Then
                If optLL.Value Then
                    lNumElem = FillLockFileLineAry(ary)
                Else
                    lNumElem = FillUserFileLineAry(ary)
                End If
                ' lNumElem is the last index of ary, not a count. The value -1 comes both from no
                ' matching rows and from a fill error that was already shown.
                If lNumElem < 0 Then
                    MsgBox6("Report parameters generated an empty set- No report was created.", MsgBoxStyle.OkOnly, "No Pertinent Data")
                Else

                    tmpFile = oFSO.CreateTextFile(sAns, True, False)

                    strToWrite = "     Access Rights Report  - Created: " & ShowDate(sNow, True, True)
                    tmpFile.WriteLine(strToWrite)
                    tmpFile.WriteLine("")
                    ' The header row goes through MakeLineToWrite with detailLine False, so the
                    ' CSV header gets no field labels and both formats keep the same column order
                    ' as the rows.
                    strToWrite = MakeLineToWrite(repType, MakeColumnHeaderARRec(), False)
                    tmpFile.WriteLine(strToWrite)
                    ' Only the text format gets a dashed underline and a blank line under the
                    ' header.
                    If repType = FileType.ftTxt Then
                        strToWrite = MakeLineToWrite(repType, MakeUnderlineARRec, False)
                        tmpFile.WriteLine(strToWrite)
                        tmpFile.WriteLine("")
                    End If

                    ' The bound is inclusive: with lNumElem = 4 the loop writes ary(0) to ary(4),
                    ' each followed by a blank line.
                    For i = 0 To lNumElem
                        strToWrite = MakeLineToWrite(repType, ary(i))
                        tmpFile.WriteLine(strToWrite)
                        tmpFile.WriteLine("")
                    Next

                    tmpFile.Close()
                    tmpFile = Nothing
                    oFSO = Nothing

                    If repType = FileType.ftCsv Then
                        Process.Start(sAns)
                    Else
                        Process.Start(sAns)
                    End If
                End If
            End If
        End If
        Me.Cursor = Cursors.Default

        Exit Sub

CreateReport_Error:
        Me.Cursor = Cursors.Default
        ' tmpFile may still be open if a write failed; closing it releases the partly written file
        ' before the message appears.
        If tmpFile IsNot Nothing Then tmpFile.Close()
        MsgBox6("In CreateReport: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "Create Report Error")
    End Sub

    ''' <summary>
    ''' Column order depends on the mode. Lock mode puts lock name, serial, latch name and slot
    ''' first and the user last; user mode moves the user to the front. CSV detail lines carry
    ''' "name:" and "SN:" labels on some fields, while with detailLine False the values are joined
    ''' bare. The text format passes each field through PadString with its ColWidth.
    ''' </summary>
    Private Function MakeLineToWrite(repType As FileType, ByRef rec As ARRec, Optional detailLine As Boolean = True) As String
        Dim strToWrite As String = ""

        If repType = FileType.ftCsv Then
            If detailLine Then
                strToWrite = "name: " & rec.Lname & ",SN:" & rec.LSN & ",name: " & rec.Lxname & "," & rec.Slot
                If optLL.Value Then
                    strToWrite &= ",name: " & rec.Uname
                Else
                    strToWrite = "name: " & rec.Uname & "," & strToWrite
                End If
            Else
                strToWrite = rec.Lname & "," & rec.LSN & "," & rec.Lxname & "," & rec.Slot
                If optLL.Value Then
                    strToWrite &= "," & rec.Uname
                Else
                    strToWrite = rec.Uname & "," & strToWrite
                End If
            End If
        Else
            strToWrite = PadString(rec.Lname, ColWidth.COLWIDTH_LNAME, " ", 1)
            strToWrite &= PadString(rec.LSN, ColWidth.COLWIDTH_LSN, " ", 1)
            strToWrite &= PadString(rec.Lxname, ColWidth.COLWIDTH_LXNAME, " ", 1)
            strToWrite &= PadString(rec.Slot, ColWidth.COLWIDTH_SLOT, " ", 1)
            If optLL.Value Then
                strToWrite &= PadString(rec.Uname, ColWidth.COLWIDTH_UNAME, " ", 1)
            Else
                strToWrite = PadString(rec.Uname, ColWidth.COLWIDTH_UNAME, " ", 1) & strToWrite
            End If
        End If

        Return strToWrite
    End Function

    ''' <summary>
    ''' Each dash field is built at one less than its column width. MakeLineToWrite then pads it
    ''' again at the full width, as it does for every field.
    ''' </summary>
    Private Function MakeUnderlineARRec() As ARRec
        Dim rec As ARRec

        rec.Lname = PadString("", ColWidth.COLWIDTH_LNAME - 1, "-", 1)
        rec.LSN = PadString("", ColWidth.COLWIDTH_LSN - 1, "-", 1)
        rec.LxID = PadString("", ColWidth.COLWIDTH_LXID - 1, "-", 1)
        rec.Lxname = PadString("", ColWidth.COLWIDTH_LXNAME - 1, "-", 1)
        rec.Slot = PadString("", ColWidth.COLWIDTH_SLOT - 1, "-", 1)
        rec.Uname = PadString("", ColWidth.COLWIDTH_UNAME - 1, "-", 1)

        Return rec
    End Function

    Private Function MakeColumnHeaderARRec() As ARRec
        Dim rec As ARRec

        rec.Lname = "Lock Name"
        rec.LSN = "Lock Serial Number"
        rec.LxID = "Latch ID"
        rec.Lxname = "Latch Name"
        rec.Slot = "Slot"
        rec.Uname = "User Name"

        Return rec
    End Function

    ''' <summary>
    ''' Runs one query per selected node, lock or latch, and appends the rows, growing aryFileLine
    ''' by the row count of each non-empty result. Example: 3 rows for the first node give
    ''' ary(0..2), then 2 rows for the second ReDim Preserve it to ary(4), and the function returns
    ''' 4. Returns -1 when nothing matched or after an error it has already shown.
    ''' </summary>
    Private Function FillLockFileLineAry(ByRef aryFileLine() As ARRec) As Short
        Dim i As Short
        Dim j As Short
        Dim retVal As Short
        Dim rsAR As New DorteTia.LightODBC.ADORecordset
        Dim lblIdx As Short
        Dim selNode As DorteTia.VB6Library.VB6Node
        Dim sName As String = ""
        Dim sLsn As String = ""
        Dim sSql As String = ""
        Dim bIsDortaTro As Boolean
        Dim bAryHasData As Boolean

        On Error GoTo FillLockFileLineAry_Error

        Dim u As New lvupdate.clsUpdate

        ' The progress bar range equals the number of selected nodes, and SetPBar advances it
        ' after each node.
        lblIdx = cTVMS.SelCount
        InitPBar(lblIdx, "Generating report...")
        j = 1
        i = 0
        Do While j <= lblIdx
            selNode = cTVMS.GetSelectedNode(j)
            sName = GetNameFromNode(selNode, False)
            sLsn = GetLsnFromName(sName)
            ' Dortatro is decided once per selected lock and applies to all its rows.
            If u.LockIsDortaTro(sLsn) Then
                bIsDortaTro = True
            Else
                bIsDortaTro = False
            End If

            ' A latch node restricts the query to that one latch; a lock node takes all its
            ' latches, ordered by latch number and then user. Single quotes in the serial are
            ' doubled for the SQL literal.
            If NodeIsLatch(selNode) Then
                sSql = String.Format("SELECT Username, SlotNum, LatchNum FROM AccessRights AS AR, UserDef as UD, Latch as LT " &
                    "WHERE LT.LockSN = '{0}' " &
                        "AND LT.LatchID = {1} " &
                        "AND AR.LatchID = LT.LatchID " &
                        "AND UD.UserID = AR.UserID " &
                    "ORDER BY Username", Replace(sLsn, "'", "''"), GetLatchIdFromNode(selNode))
            Else
                sSql = String.Format("SELECT Username, SlotNum, LatchNum FROM AccessRights AS AR, UserDef as UD, Latch as LT " &
                    "WHERE LT.LockSN = '{0}' " &
                        "AND AR.LatchID = LT.LatchID " &
                        "AND UD.UserID = AR.UserID " &
                    "ORDER BY LatchNum, Username", Replace(sLsn, "'", "''"))
            End If

            rsAR.Open(sSql, db, 3, 1, -1)
            If Not rsAR.EOF Then
                ' The first non-empty result creates the array. Later results keep the existing
                ' rows and extend to i + RecordCount - 1, where i is the next free index, so each
                ' row lands at index i without further resizing.
                If bAryHasData Then
                    ReDim Preserve aryFileLine(i + rsAR.RecordCount - 1)
                Else
                    bAryHasData = True
                    ReDim aryFileLine(rsAR.RecordCount - 1)
                End If

                Do While Not rsAR.EOF
                    aryFileLine(i).Lname = sName
                    aryFileLine(i).LSN = sLsn
                    ' Standard-latch locks get a blank latch ID and latch name on every row.
                    If modGlobal.LockIsStdLatch(sLsn) Then
                        aryFileLine(i).LxID = ""
                        aryFileLine(i).Lxname = ""
                    Else
                        If bIsDortaTro Then
                            ' Dortatro locks show the latch number in hex.
                            aryFileLine(i).LxID = Hex2(CShort(rsAR.Fields("LatchNum").Value))
                        Else
                            aryFileLine(i).LxID = CStr(rsAR.Fields("LatchNum").Value)
                        End If
                        aryFileLine(i).Lxname = GetLatchNameForARTree(sLsn, CShort(rsAR.Fields("LatchNum").Value))
                    End If
                    ' SlotNum 99999 prints as "unassigned"; any other value prints as its number.
                    If CInt(rsAR.Fields("SlotNum").Value) = 99999 Then
                        aryFileLine(i).Slot = "unassigned"
                    Else
                        aryFileLine(i).Slot = CStr(rsAR.Fields("SlotNum").Value)
                    End If
                    aryFileLine(i).Uname = CStr(rsAR.Fields("Username").Value)
                    i = CShort(i + 1)
                    rsAR.MoveNext()
                Loop
            End If
            rsAR.Close()
            j = CShort(j + 1)
            SetPBar(j)
        Loop

        ' i is one past the last filled index, so i - 1 is the upper bound, or -1 when no rows
        ' were added.
        retVal = CShort(i - 1)
        ClosePBar()
        rsAR = Nothing
        u = Nothing

        Return retVal

FillLockFileLineAry_Error:
        ClosePBar()
        MsgBox6("In FillLockFileLineAry: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "Create Report Error")
        ' Resume Next stops a failing Close, for example on a recordset that never opened, from
        ' raising a further error out of the handler.
        On Error Resume Next
        rsAR.Close()
        retVal = -1
        Return retVal
    End Function

    ''' <summary>
    ''' Appends a user's or group's access rows to aryFileLine starting at iAryIdx and advances
    ''' iAryIdx past them, so the caller's counter stays the next free index. For a standard-latch
    ''' lock only the first row per lock name is kept: the following rows with the same lock name
    ''' are skipped, and the array is shrunk by that number. Example: 3 rows for one such lock grow
    ''' the array by 3, keep 1, skip 2 and remove 2 slots. Errors are logged, not raised, so the
    ''' caller continues with the rows added so far.
    ''' </summary>
    Private Sub AddRecSetToFileLineAry(ByRef rsAR As DorteTia.LightODBC.ADORecordset, ByRef aryFileLine() As ARRec, ByRef iAryIdx As Short)
        Dim sFirstLname As String = ""
        Dim bDoSkip As Boolean

        Try
            If Not rsAR.EOF Then
                ' iAryIdx 0 means nothing is stored yet, so the array is created fresh instead of
                ' extended.
                If iAryIdx > 0 Then
                    ReDim Preserve aryFileLine(iAryIdx + rsAR.RecordCount - 1)
                Else
                    ReDim aryFileLine(rsAR.RecordCount - 1)
                End If

                Do While Not rsAR.EOF

                    aryFileLine(iAryIdx).Lname = CStr(rsAR.Fields("lockname").Value)
                    aryFileLine(iAryIdx).LSN = CStr(rsAR.Fields("LockSN").Value)
                    If CInt(rsAR.Fields("SlotNum").Value) = 99999 Then
                        aryFileLine(iAryIdx).Slot = "unassigned"
                    Else
                        aryFileLine(iAryIdx).Slot = CStr(rsAR.Fields("SlotNum").Value)
                    End If
                    aryFileLine(iAryIdx).Uname = CStr(rsAR.Fields("Username").Value)
                    If LockIsStdLatch(CStr(rsAR.Fields("LockSN").Value)) Then
                        aryFileLine(iAryIdx).LxID = ""
                        aryFileLine(iAryIdx).Lxname = ""
                        bDoSkip = True
                    Else
                        aryFileLine(iAryIdx).LxID = CStr(rsAR.Fields("LatchNum").Value)
                        aryFileLine(iAryIdx).Lxname = GetLatchNameForARTree(CStr(rsAR.Fields("LockSN").Value), CShort(rsAR.Fields("LatchNum").Value))
                        bDoSkip = False
                    End If

                    iAryIdx = CShort(iAryIdx + 1)

                    sFirstLname = CStr(rsAR.Fields("lockname").Value)
                    rsAR.MoveNext()
                    ' The skip depends on the callers' ORDER BY L.Lockname, which keeps all rows
                    ' of one lock adjacent.
                    If bDoSkip Then
                        Dim iSkip As Short = 0
                        Do While Not rsAR.EOF
                            If Not sFirstLname = rsAR.Fields("lockname").Value Then
                                Exit Do
                            End If
                            iSkip = CShort(iSkip + 1)
                            rsAR.MoveNext()
                        Loop
                        If iSkip > 0 Then
                            ReDim Preserve aryFileLine(UBound6(aryFileLine, 1) - iSkip)
                        End If
                    End If
                Loop
            End If

        Catch ex As Exception
            LogThisIDE("AddRecSetToFileLineAry Error: " & ex.ToString, "", True, "ERROR")
        End Try
    End Sub

    ''' <summary>
    ''' Queries each selected user or group in turn and lets AddRecSetToFileLineAry append the rows.
    ''' cnt is passed by reference and ends as the total row count, so the function returns cnt - 1,
    ''' the last index, or -1 on error.
    ''' </summary>
    Private Function FillUserFileLineAry(ByRef aryFileLine() As ARRec) As Short
        On Error GoTo FillUserFileLineAry_Error

        Dim selNode As DorteTia.VB6Library.VB6Node
        Dim lblMax As Short
        Dim i As Short
        Dim ssql As String
        Dim cnt As Short

        lblMax = cTVMS.SelCount
        i = 1
        cnt = 0

        InitPBar(lblMax, "Generating report...")

        Do While i <= lblMax
            selNode = cTVMS.GetSelectedNode(i)
            ' Group rows show the group name with a trailing "*" and a literal SlotNum of 99999,
            ' so their slot column prints as "unassigned". Both queries order by lock name, which
            ' the skipping in AddRecSetToFileLineAry depends on.
            If NodeIsGroup(selNode) Then
                ssql = String.Format("SELECT Groupname + '*' AS Username, L.Lockname, L.LockSN, '{0}' AS SlotNum, LT.LatchID, LatchNum " &
                    "FROM AccessRightsGroup AS ARG, Locks AS L, Latch as LT, GroupDef as GD " &
                    "WHERE GD.Groupname = '{1}' " &
                        "AND GD.GroupID = ARG.GroupID " &
                        "AND ARG.LockSN = L.LockSN " &
                        "AND LT.LatchID = ARG.LatchID " &
                    "ORDER BY L.Lockname, LT.LatchID", 99999, Replace(GetNameFromNode(selNode, False), "'", "''"))
            Else
                ssql = String.Format("SELECT Username, L.Lockname, L.LockSN, SlotNum, LT.LatchID, LatchNum " &
                    "FROM AccessRights AS AR, Locks AS L, Latch as LT, UserDef as UD " &
                    "WHERE UD.Username = '{0}' " &
                        "AND UD.UserID = AR.UserID " &
                        "AND AR.LockSN = L.LockSN " &
                        "AND LT.LatchID = AR.LatchID " &
                    "ORDER BY L.Lockname, LT.LatchID", Replace(GetNameFromNode(selNode, False), "'", "''"))
            End If

            ' Using disposes the recordset after each node, including when the append logs an
            ' error.
            Using rs = db.ExecuteQuery(ssql)
                AddRecSetToFileLineAry(rs, aryFileLine, cnt)
            End Using

            i = CShort(i + 1)
            SetPBar(i)
        Loop

        ClosePBar()
        FillUserFileLineAry = CShort(cnt - 1)
        Exit Function

FillUserFileLineAry_Error:

        ClosePBar()
        MsgBox6("In FillUserFileLineAry: " & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "Create Report Error")
        FillUserFileLineAry = -1
        Exit Function

        Resume Next
    End Function


    ''' <summary>
    ''' Shows a prompt when nothing is selected, so callers only need to test the result.
    ''' </summary>
    Private Function ItemSelected() As Boolean
        Dim bRetVal As Boolean

        If cTVMS.SelCount > 0 Then
            bRetVal = True
        Else
            bRetVal = False
            MsgBox6("Please select an item from the list.", MsgBoxStyle.OkOnly, "Nothing Selected")
        End If
        Return bRetVal
    End Function

    Private Sub cmdSelectAll_Click() Handles cmdSelectAll.Click
        cTVMS.SelectAllRootNodes()
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate
        If bModeApplied Then Exit Sub
        bModeApplied = True
        ' Tag "U" starts the form in user mode; any other Tag starts it in lock mode.
        If Me.Tag = "U" Then
            optU.Value = True
        Else
            optLL.Value = True
        End If
    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        cTVMS = New cTvMultiSel
        cTVMS.Init(tvARReport)
        cTVMS.AllowDifferentFolders = True

        ' The minimum size is given in twips and converted to pixels with the screen's
        ' twips-per-pixel factors.
        Me.MinimumSize = New Size(CInt(6480.0F / Screen6.TwipsPerPixelX), CInt(6585.0F / Screen6.TwipsPerPixelY))
    End Sub

    Private Sub Form_Resize() Handles MyBase.Resize
        ' Errors from positioning controls are ignored, so resizing never stops with a message.
        On Error Resume Next
        If WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub
        cmdCancel.Top = Me.Height - cmdCancel.Height - 660
        cmdCancel.Left = Me.ScaleWidth - cmdCancel.Width - 240
        cmdTextReport.Top = cmdCancel.Top
        cmdCSVReport.Top = cmdCancel.Top
        tvARReport.Height = Me.Height - 1530
        tvARReport.Width = Me.Width - 2925
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub

    Private Sub optLL_Click() Handles optLL.Click
        DoOptClick()
    End Sub

    Private Sub optU_Click() Handles optU.Click
        DoOptClick()
    End Sub

    ''' <summary>
    ''' The buttons are disabled while the tree is refilled for the new mode and re-enabled
    ''' afterwards.
    ''' </summary>
    Private Sub DoOptClick()
        EnableButtons(False)
        If optLL.Value Then
            FillTvLeftWithLocks(tvARReport)
        Else
            FillTvLeftWithUsers(tvARReport)
        End If
        EnableButtons()
    End Sub

    Private Sub EnableButtons(Optional bEnable As Boolean = True)
        cmdCSVReport.Enabled = bEnable
        cmdTextReport.Enabled = bEnable
        cmdSelectAll.Enabled = bEnable
        cmdClearAll.Enabled = bEnable
    End Sub

    Private Sub tvARReport_NodeClick(Node As DorteTia.VB6Library.VB6Node) Handles tvARReport.NodeClick
        ' Clicks go to cTVMS, which keeps the multi-selection that the reports read.
        cTVMS.NodeClick(Node)
    End Sub
End Class
