' Shows one lock's temperature log as a graph of time against temperature, and exports that log
' with its temperature-related entry-log events to a text or CSV file, with an option to purge
' them. Combo, menu, resize and pan events move datRightTime or change the scale and restart
' tmrDelayUpdate, whose tick calls RefreshPgraf. RefreshPgraf calls load_log only when the window
' reaches the edge of the loaded range or the lock changes, then sets the vertical scale and calls
' pGraf_Paint, which draws labels, gridlines and data. The parallel ary* arrays with iLastIdx,
' together with datLeftTime, datRightTime, iDeltaMins, iTopK, iBotK and iDeltaK, are shared state:
' GetX and GetY read them, so they must be set before any painting. Hovering over a data marker
' shows its temperature and time in the tooltip.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.VB6Library.VB6VariantMethods
Imports DorteTia.VB6Library.VB6FileMethods
Imports DorteTia.VB6Library.VB6ArrayMethods
Imports DorteTia.VB6Library.VB6Support

' form elock3_TGraph:
' All times are in DB server time, temperatures in K.
' The conversions occur at the display stage.
Partial Friend Class elock3_TGraph

Private Const OOTCOLOR As Integer = &H1010F7 'color when out of temp control
Private Const ITCOLOR As Short = 16
Private Const LIMITCOLOR As Integer = &H10AF10
Private Const BADDATACOLOR As Integer = &H1082F7
''' <summary>
''' OR-ed into marker colors only, not line colors, so tmrHoverDelay can tell a marker pixel from a
''' line pixel by reading its color.
''' </summary>
Private Const COLOROFFSET As Short = 8
''' <summary>
''' pGraf.DrawWidth = ScaleHeight \ LINESCALER, so for example a ScaleHeight of 6000 gives a width
''' of 2.
''' </summary>
Private Const LINESCALER As Short = 3000 'increase to reduce thickness of graph lines
''' <summary>
''' Half-size of the square marker is DrawWidth times this: a DrawWidth of 2 gives iBoxSize 20, so
''' each marker spans 40 units.
''' </summary>
Private Const DATAPOINTSCALER As Short = 10

''' <summary>
''' Parallel arrays that load_log fills in record order, with readings in time order inside each
''' record. Only indices 0 to iLastIdx are valid. SetVerticalScale and PaintData walk them backward
''' and expect time to rise with the index.
''' </summary>
Private aryTime(65535) As Date '64K records.
Private aryTempK(65535) As Single
Private aryColor(65535) As Integer
''' <summary>
''' PaintData skips the line between sample i and the later sample i+1 when this is True. Only the
''' first reading of a record can set it on the sample before it.
''' </summary>
Private aryExcessGap(65535) As Boolean   'indicates excess time gap following record with same index
Private aryHiLimK(65535) As Single
Private aryLoLimK(65535) As Single
''' <summary>
''' load_log sets this to the loaded count minus one, so it is -1 when nothing loaded.
''' SetVerticalScale and PaintData then draw nothing.
''' </summary>
Private iLastIdx As Integer     'index of the last record in the log.

''' <summary>
''' Parsed from cmbHoriz in RefreshPgraf. Values below 0.05 are raised to 0.05.
''' </summary>
Private scaleDays As Double     'days shown across the graph.
Private datRightTime As Date
Private datLeftTime As Date
''' <summary>
''' Window width in minutes, 1440 * scaleDays. GetX divides by it, and datLeftTime is datRightTime
''' minus this value.
''' </summary>
Private iDeltaMins As Integer

' Bounding times of data logs loaded into arrays aryTime() and aryTempK().
' Equal to each other at form load.
Private datLoadedFrom As Date
''' <summary>
''' After a load these are narrowed to the first and last loaded sample times, so the next pan that
''' reaches either one triggers a reload.
''' </summary>
Private datLoadedTo As Date

' Graph top and bottom, and their difference, in Kelvin:
Private iTopK As Single
Private iBotK As Single
''' <summary>
''' iTopK - iBotK, set in RefreshPgraf before painting. GetY, GetCfromY and MakeVertGridLabels
''' divide by it.
''' </summary>
Private iDeltaK As Single

''' <summary>
''' Lock serial: the first 16 characters of the cmbLockName entry. While it is empty, RefreshPgraf
''' does nothing.
''' </summary>
Private sLSN As String = ""
''' <summary>
''' Set at the end of Form_Load. Until then RefreshPgraf exits at once, so events raised while the
''' form is being set up do not draw.
''' </summary>
Private bActivated As Boolean   'flag to stop form load from executing twice.
Private iBoxSize As Short   'graphing marker size -- a function of graph scale.

''' <summary>
''' Last mouse position over pGraf, read by tmrHoverDelay. SetMidBox may move it to a marker centre.
''' </summary>
Private pgrafX As Integer
Private pgrafY As Integer
''' <summary>
''' While True, pGraf_MouseMove ignores motion, so the hover routine is not restarted while it is
''' running.
''' </summary>
Private bInHoverTimer As Boolean    'hover timer routine already running
''' <summary>
''' load_log sets this when records were left unread because the sample cap was reached.
''' </summary>
Private bMoreDataAvail As Boolean   'indicates more data is available for loading beyond 64K limit

''' <summary>
''' Forces RefreshPgraf to reload and to log a review entry even when the window is within the
''' loaded range. It is cleared after each refresh.
''' </summary>
Private bShowAnotherLock As Boolean

''' <summary>
''' Client size at the last resize. Form_Resize moves controls by the difference from the new size.
''' </summary>
Private myWidth As Integer
Private myHeight As Integer

''' <summary>
''' Element 0 comes from the designer. MakeVertGridLabels loads and unloads the others on each
''' paint.
''' </summary>
Public lblGridF As VB6ControlArray(Of VB6Label)
Public lblGridC As VB6ControlArray(Of VB6Label)

''' <summary>
''' Runs once, before any instance, so the support library is ready before the form's controls are
''' built.
''' </summary>
Shared Sub New()
    VisualBasic6_Support.EnsureVB6LibraryInitialization()
End Sub

<System.Diagnostics.DebuggerNonUserCode()>
Public Sub New()
    MyBase.New()
    InitializeComponents()
End Sub

<System.Diagnostics.DebuggerNonUserCode()>
Protected Overrides Sub InitializeComponents()
    Me.ObjectIsInitializing = True
    InitializeComponent()
    lblGridF = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblGridF_000})
    lblGridC = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblGridC_000})
    Me.ObjectIsInitializing = False
End Sub

Private Sub cmbLockName_Click() Handles cmbLockName.Click
    ' Marks a lock change so the next refresh reloads data for the new serial and records that its
    ' log was viewed.
    bShowAnotherLock = True
    ' Fill_cmbLockName writes each entry as serial, space, name, so the first 16 characters are
    ' taken as the serial.
    sLSN = Strings.Left(cmbLockName.Text, 16)
    ' Switching the timer off and on restarts its interval, so a burst of changes results in one
    ' RefreshPgraf when the timer fires.
    tmrDelayUpdate.Enabled = False
    tmrDelayUpdate.Enabled = True
End Sub

Private Sub cmbHoriz_Click() Handles cmbHoriz.Click
    tmrDelayUpdate.Enabled = False
    tmrDelayUpdate.Enabled = True
End Sub


' Sets Top and Bot temperatures based on
' temperature limit curve points currently
' displayed in the window.
Private Sub SetVerticalScale(Optional bDataLimits As Boolean = False)
    ' On any error it shows the error and resumes with the next statement, so the scale may be
    ' left partly computed.
    On Error GoTo L1

    ' Fallback range used when no limits or readings qualify. It also serves as the bounds for the
    ' filters below, which accept only limits between 172.15 K and 374.15 K.
    iTopK = 373.15
    iBotK = 173.15

    Dim iIdx As Integer
    Dim bScalingDone As Boolean

    Dim MinK As Single
    Dim MaxK As Single
    Dim RdgK As Single
    Dim MinRdgK As Single
    Dim MaxRdgK As Single

    Dim bFirstLimitChecked As Boolean

    MaxK = 0
    MinK = 400

    iIdx = iLastIdx
    bScalingDone = False
    bFirstLimitChecked = True

    ' With nothing loaded, or a loaded range that misses the window, the loop is skipped and only
    ' the fallback plus padding applies.
    If iLastIdx < 0 Then
        bScalingDone = True
    ElseIf aryTime(0) > datRightTime Or aryTime(iLastIdx) < datLeftTime Then
        bScalingDone = True
    End If

    Do While iIdx >= 0 And Not bScalingDone
        If aryTime(iIdx) < datRightTime Then
            If bFirstLimitChecked Then
                ' On the first in-window sample the index moves one step later, so the sample just
                ' right of the window also counts, as PaintData draws a line to it. After the
                ' decrement the loop revisits the original index.
                If iIdx < iLastIdx Then iIdx = iIdx + 1
                bFirstLimitChecked = False
            End If
            If MaxK < aryHiLimK(iIdx) And aryHiLimK(iIdx) < iTopK + 1 Then
                MaxK = aryHiLimK(iIdx)
            End If
            If MinK > aryLoLimK(iIdx) And aryLoLimK(iIdx) > iBotK - 1 Then
                MinK = aryLoLimK(iIdx)
            End If
            'determine max and min temps displayed
            If bDataLimits Then
                RdgK = aryTempK(iIdx)
                ' Readings below 0.01 K are treated as empty and leave the min and max alone, but
                ' they still reach the stop test.
                If RdgK < 0.01 Then GoTo Skip_RdgK
                If RdgK < MinK Then MinK = RdgK
                If RdgK > MaxK Then MaxK = RdgK
            End If
            ' Determine if we are done.
Skip_RdgK:
            If aryTime(iIdx) < datLeftTime Then bScalingDone = True
        End If
        iIdx = iIdx - 1
    Loop

    ' MaxK still 0 or MinK still 400 means nothing qualified, so the fallback bound stays.
    If MaxK <> 0 Then iTopK = MaxK
    If MinK <> 400 Then iBotK = MinK

    ' Get a little padding.
    iTopK += 2.78
    iBotK -= 2.78

    Exit Sub
L1:
    MsgBox6(Err().Number & " " & Err().Description, , "In SetVerticalScalePerLimits")
    Resume Next
End Sub


''' <summary>
''' Central redraw: derives the window from cmbHoriz and datRightTime, reloads if needed, sets the
''' vertical scale, updates the labels, then paints. Buttons and menus stay disabled for the whole
''' run.
''' </summary>
Private Sub RefreshPgraf()
    On Error GoTo L0
    If Not bActivated Or sLSN = "" Then Exit Sub

    EnableControls(False)

    ' Val reads the leading number of the text. A text containing "hour" is converted to days, for
    ' example "6 hours" gives 0.25 days, which is 360 minutes.
    scaleDays = Val(cmbHoriz.Text)
    If InStr(cmbHoriz.Text, "hour") <> 0 Then scaleDays = scaleDays / 24
    ' The minimum of 0.05 days keeps the window at 72 minutes or more.
    If scaleDays < 0.05 Then scaleDays = 0.05
    iDeltaMins = 1440 * scaleDays

    datLeftTime = DateAdd6("n", -1 * iDeltaMins, datRightTime)

    'Is this load necessary?  Is there more info in database to load than is already loaded?
    If datLeftTime <= datLoadedFrom OrElse datRightTime >= datLoadedTo OrElse bShowAnotherLock Then
        If bShowAnotherLock Then
            modGlobal.InsertLogReviewed("TEMPR", sLSN, "", "EntryLog")
        End If
        ' The request spans the window plus 1441 minutes on each side, so panning by up to a day
        ' usually needs no reload. load_log then narrows these bounds to the data it actually
        ' found.
        datLoadedFrom = DateAdd6("n", -1441, datLeftTime)
        datLoadedTo = DateAdd6("n", 1441, datRightTime)
        load_log(sLSN)
    End If

    'Determine vertical scale
    If cmbVert.ListIndex = 0 Then
        SetVerticalScale()
    ElseIf cmbVert.ListIndex = 1 Then
        SetVerticalScale(True)
    End If

    Dim sngTemp As Single
    sngTemp = iTopK - 273.15
    ' CShort rounds to a whole degree for the top and bottom captions in °C and °F.
    lblTopC.Caption = CStr(CShort(sngTemp))
    lblTopF.Caption = CStr(CShort(ConvertTempFromTo(sngTemp, "C", "F")))
    sngTemp = iBotK - 273.15
    lblBotC.Caption = CStr(CShort(sngTemp))
    lblBotF.Caption = CStr(CShort(ConvertTempFromTo(sngTemp, "C", "F")))

    iDeltaK = iTopK - iBotK

    lblDateShown.Caption = ShowDate(datLeftTime, True, False)
    lblDateShown2.Caption = ShowDate(datRightTime, True, False)
    lblDateShown3.Caption = "-"

    ' Integer division: a ScaleHeight of 4500 gives DrawWidth 1 and markers of half-size 10.
    pGraf.DrawWidth = pGraf.ScaleHeight \ LINESCALER
    iBoxSize = pGraf.DrawWidth * DATAPOINTSCALER

    ' Paints directly, so the new scale shows without waiting for a repaint event.
    pGraf_Paint()
    EnableControls()
    bShowAnotherLock = False
    Exit Sub
L0:
    MsgBox6(Err().Number & " " & Err().Description, , "In RefreshPgraf")
    Resume Next
End Sub


''' <summary>
''' With no argument this re-enables everything. It is called with False for the length of a refresh
''' or export so the user cannot start another one meanwhile.
''' </summary>
Private Sub EnableControls(Optional ByVal bEnable As Boolean = True)
    cmdNext.Enabled = bEnable
    cmdNextLots.Enabled = bEnable
    cmdOK.Enabled = bEnable
    cmdPrev.Enabled = bEnable
    cmdPrevLots.Enabled = bEnable
    cmdViewExcel.Enabled = bEnable
    cmdViewTable.Enabled = bEnable
    cmdPrintScreen.Enabled = bEnable
    cmbHoriz.Enabled = bEnable
    cmbVert.Enabled = bEnable
    cmbLockName.Enabled = bEnable
    mnuFile.Enabled = bEnable
    mnuScale.Enabled = bEnable
End Sub


Private Sub cmbVert_Click() Handles cmbVert.Click
    ' Index 2 keeps the current scale, so there is nothing to redraw.
    If cmbVert.ListIndex <> 2 Then
        tmrDelayUpdate.Enabled = False
        tmrDelayUpdate.Enabled = True
    End If
End Sub


Private Sub cmdOK_Click() Handles cmdOK.Click
    Unload6(Me)
End Sub


Private Sub cmdNextLots_Click() Handles cmdNextLots.Click
    ' The outer buttons move a full window width: on a 1-day scale that is 1440 minutes.
    ' RefreshPgraf reloads if the new window leaves the loaded range.
    datRightTime = DateAdd6("n", 1440 * scaleDays, datRightTime)
    RefreshPgraf()
End Sub


Private Sub cmdPrevLots_Click() Handles cmdPrevLots.Click
    datRightTime = DateAdd6("n", -1440 * scaleDays, datRightTime)
    RefreshPgraf()
End Sub


Private Sub cmdNext_Click() Handles cmdNext.Click
    ' The inner buttons move a quarter of the window: on a 1-day scale that is 360 minutes.
    datRightTime = DateAdd6("n", 1440 * scaleDays / 4, datRightTime)
    RefreshPgraf()
End Sub


Private Sub cmdPrev_Click() Handles cmdPrev.Click
    datRightTime = DateAdd6("n", -1440 * scaleDays / 4, datRightTime)
    RefreshPgraf()
End Sub

Private Sub cmdPrintScreen_Click() Handles cmdPrintScreen.Click
    PrintClient(Me)
End Sub

Private Sub cmdViewTable_Click() Handles cmdViewTable.Click
    ' A space at position 17 means the entry has the serial-then-name form, so a lock is selected.
    ' Otherwise nothing is exported.
    If Mid(cmbLockName.Text, 17, 1) = " " Then
        viewTempLogsNotePad(sLSN, True, False)
    End If
End Sub

Private Sub cmdViewExcel_Click() Handles cmdViewExcel.Click
    If Mid(cmbLockName.Text, 17, 1) = " " Then
        viewTempLogsExcel(sLSN, True, False)
    End If
End Sub


''' <summary>
''' Lists each distinct serial found in TempLog with its lock name, and selects the entry that
''' matches sLockSN. If there is no match, or sLockSN is empty, it selects the first entry.
''' </summary>
Private Sub Fill_cmbLockName(ByVal sLockSN As String)
    ''ByVal sLockSN may be empty.
    Dim iOldIdx As Short
    Dim rs As New ADORecordset

    On Error GoTo L0
    iOldIdx = -1
    cmbLockName.Clear()
    rs.Open("SELECT DISTINCT LockSN FROM TempLog", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
    While Not rs.EOF
        cmbLockName.AddItem(rs.Fields("LockSN").Value & " " & GetLockName(rs.Fields("LockSN").Value, True))
        ' ListCount - 1 is the index of the entry just added.
        If rs.Fields("LockSN").Value = sLockSN Then iOldIdx = cmbLockName.ListCount - 1
        rs.MoveNext()
    End While

    If iOldIdx < 0 Then iOldIdx = 0
    ' Only set when the list has entries, since an empty combo has no valid index.
    If cmbLockName.ListCount > 0 Then cmbLockName.ListIndex = iOldIdx

    rs.Close()

    Exit Sub
L0:
    MsgBox6(Err().Description & " :Fill_cmbLockName", MsgBoxStyle.Critical, "Error# " & Err().Number)
    Resume Next
End Sub


''' <summary>
''' Fills the arrays from TempLog rows that overlap datLoadedFrom to datLoadedTo, expanding each
''' row's packed readings into one sample each. Sample times, in-limit state, gap flags and colors
''' are worked out during the same pass.
''' </summary>
Private Sub load_log(ByVal lsn As String)
    'Aborts load if number of readings grows beyond 64K
    'Adjust datLoadedFrom and datLoadedTo before calling this.
    Dim iCount As Integer
    Dim iRds As Integer
    Dim i As Integer
    Dim iPeriod As Integer
    Dim bOldSS As Boolean
    Dim bSS As Boolean
    Dim iPeriods As Integer
    Dim sSQL As String = ""
    Dim rsTemp As New ADORecordset

    Dim sFrom As String = ""
    Dim sTo As String = ""

    On Error GoTo L0

    iCount = 0
    bMoreDataAvail = False
    sFrom = SqlDb.DateToStringForDb(datLoadedFrom)
    sTo = SqlDb.DateToStringForDb(datLoadedTo)
    If IsAccessDb Then
        ' Takes rows whose first or last reading falls in the range, or that start before and end
        ' after it. The Access branch differs only in wrapping dates in cdate(). Apostrophes in
        ' the serial are doubled.
        sSQL = "SELECT * FROM TempLog WHERE LockSN='" & Replace(lsn, "'", "''") & "' AND" & _
            " ((FirstRdgTime >= cdate('" & sFrom & "') AND " & _
            " FirstRdgTime <= cdate('" & sTo & "')) " & _
            " OR (LastRdgTime >= cdate('" & sFrom & "') AND " & _
            " LastRdgTime <= cdate('" & sTo & "')) " & _
            " OR (LastRdgTime >= cdate('" & sTo & "') AND " & _
            " FirstRdgTime <= cdate('" & sFrom & "'))) " & _
            " ORDER BY RecID"
    Else
        sSQL = "SELECT * FROM TempLog WHERE LockSN='" & Replace(lsn, "'", "''") & "' AND" & _
                " ((FirstRdgTime >= '" & sFrom & "' AND " & _
                " FirstRdgTime <= '" & sTo & "') " & _
                " OR (LastRdgTime >= '" & sFrom & "' AND " & _
                " LastRdgTime <= '" & sTo & "') " & _
                " OR (LastRdgTime >= '" & sTo & "' AND " & _
                " FirstRdgTime <= '" & sFrom & "')) " & _
                " ORDER BY RecID"
    End If
    rsTemp.Open(sSQL, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)

    ' The progress bar is sized by record count and advanced once per record.
    InitPBar(rsTemp.RecordCount, "Loading Temperature Data...")

    Do While Not rsTemp.EOF
        iPeriod = rsTemp.Fields("RdgPeriod").Value
        ' Readings is a string with 4 characters per reading: a 96-character field gives 24
        ' readings.
        iPeriods = Len6(rsTemp.Fields("Readings").Value) / 4
        ' The check covers the whole record, so only complete records are loaded and the sample
        ' count stays at 64999 or below.
        If iPeriods + iCount > 64999 Then
            Exit Do
        End If
        For iRds = 1 To iPeriods
            aryHiLimK(iCount) = rsTemp.Fields("HighLimitK").Value
            aryLoLimK(iCount) = rsTemp.Fields("LowLimitK").Value
            ' Each 4-character group is converted by GetRevHexVal and divided by 100 to give
            ' Kelvin.
            aryTempK(iCount) = GetRevHexVal(Mid(rsTemp.Fields("Readings").Value, 1 + 4 * (iRds - 1), 4)) / 100
            ' The nth reading is n-1 periods after FirstRdgTime: with a 15-minute period the third
            ' reading is 30 minutes later.
            aryTime(iCount) = DateAdd6("n", (iRds - 1) * iPeriod, rsTemp.Fields("FirstRdgTime").Value)
            If aryTempK(iCount) > aryHiLimK(iCount) Or aryTempK(iCount) < aryLoLimK(iCount) Then
                bSS = False
            Else
                bSS = True
            End If
            ' Only a record's first reading is tested for a gap. Readings inside a record always
            ' connect to the one before.
            If iRds = 1 Then
                If iCount > 0 Then
                    ' The allowed gap is three periods: inPeriod for in-limit, outPeriod for
                    ' out-of-limit, and the larger of the two when the state changed since the
                    ' previous record's last reading. bOldSS is carried over from that reading.
                    If bSS <> bOldSS Then
                        'Allow gaps in data if temper is identical or next record starts late
                        iPeriods = Max(rsTemp.Fields("inPeriod").Value, rsTemp.Fields("outPeriod").Value) * 3
                        '3x more than normal - to accommodate parallax.
                    Else
                        If bSS Then
                            iPeriods = rsTemp.Fields("inPeriod").Value * 3
                        Else
                            iPeriods = rsTemp.Fields("outPeriod").Value * 3
                        End If
                    End If
                    ' Example: with inPeriod 15 the allowed gap is 45 minutes, so a 60-minute
                    ' lapse flags the previous sample and PaintData leaves that span blank.
                    If Abs6(DateDiff6("n", aryTime(iCount), aryTime(iCount - 1))) > iPeriods Then
                        'Excessive time lapsed between this record and the
                        '    previous record -- do not show gap.
                        aryExcessGap(iCount - 1) = True
                    Else
                        aryExcessGap(iCount - 1) = False
                    End If
                Else
                    aryExcessGap(0) = False
                End If
            Else
                aryExcessGap(iCount - 1) = False
            End If
            ' In-limit readings get ITCOLOR. Out-of-limit readings above 652.79 or below 9.99 K
            ' are replaced by the previous value, or 273.15 for the first sample, and marked as
            ' bad data. PaintData draws no line to or from bad-data samples.
            If bSS Then
                aryColor(iCount) = ITCOLOR
            ElseIf aryTempK(iCount) > 652.79 Or _
                aryTempK(iCount) < 9.99 Then
                'Suspicious/sentinel temperature values
                If iCount > 0 Then
                    aryTempK(iCount) = aryTempK(iCount - 1)
                Else
                    aryTempK(iCount) = 273.15
                End If
                aryColor(iCount) = BADDATACOLOR
            Else
                aryColor(iCount) = OOTCOLOR
            End If
            iCount += 1
        Next
        SetPBar(-91)
        ' Keeps the in-limit state of the record's last reading for the gap test on the next
        ' record's first reading.
        bOldSS = bSS
        rsTemp.MoveNext()
    Loop
    If Not rsTemp.EOF Then bMoreDataAvail = True
    ClosePBar()

    ' Narrows the loaded bounds to the actual data, so the next refresh reloads once the window
    ' reaches the first or last loaded sample.
    If iCount > 0 Then
        datLoadedFrom = aryTime(0)
        datLoadedTo = aryTime(iCount - 1)
    End If

    iLastIdx = iCount - 1

    rsTemp.Close()
    rsTemp = Nothing

    Exit Sub
' On error the samples already stored are kept, and the bounds and iLastIdx are set from them in
' the same way as on success.
L0:

    MsgBox6("Error loading temperature display data.", , "In load_log")
    LogThisIDE(Err().Number & " " & Err().Description & " in load_log: " & vbCrLf & sSQL, "", True, "ERROR")
    On Error Resume Next
    ClosePBar()

    If iCount > 0 Then
        datLoadedFrom = aryTime(0)
        datLoadedTo = aryTime(iCount - 1)
    End If

    iLastIdx = iCount - 1

    rsTemp.Close()
    rsTemp = Nothing

End Sub


''' <summary>
''' Grows the form back whenever the client area is below 5950 by 6600. The graph is stretched and
''' the controls below or to the right of it are moved by the change in size. The redraw waits for
''' the timer.
''' </summary>
Private Sub Form_Resize() Handles Me.Resize
    On Error Resume Next
    If ScaleWidth < 5950 Then Width += 5950 - ScaleWidth
    If ScaleHeight < 6600 Then Height += 6600 - ScaleHeight
    Dim dx As Integer, dy As Integer
    ' Computed after the minimum-size correction. For example, widening by 300 moves the
    ' right-hand buttons 300 to the right and widens the graph by 300.
    dx = ScaleWidth - myWidth
    dy = ScaleHeight - myHeight
    myWidth = ScaleWidth
    myHeight = ScaleHeight
    pGraf.Width += dx
    pGraf.Height += dy
    cmdNextLots.Left += dx
    cmdNext.Left += dx
    cmdNextLots.Top += dy
    cmdNext.Top += dy
    cmdPrevLots.Top += dy
    cmdPrev.Top += dy
    cmdViewTable.Top += dy
    cmdViewExcel.Top = cmdViewTable.Top
    lblDateShown.Width += dx
    lblDateShown2.Width += dx
    lblDateShown3.Width += dx
    lblDateShown.Top += dy
    lblDateShown2.Top += dy
    lblDateShown3.Top += dy
    cmbHoriz.Width += dx
    cmbVert.Width += dx
    cmbHoriz.Top += dy
    cmbVert.Top += dy
    lblTopF.Left += dx
    lblBotC.Top += dy
    lblBotF.Left += dx
    lblBotF.Top += dy
    lblGridF(0).Left += dx
    lblUnitF.Left += dx
    cmdOK.Left += dx
    cmdOK.Top += dy
    cmdPrintScreen.Top = cmdOK.Top
    ' Places the print button halfway between the OK and spreadsheet buttons.
    cmdPrintScreen.Left = (cmdOK.Left + cmdViewExcel.Left) \ 2 ' midway.
    cmbLockName.Width += dx
    tmrDelayUpdate.Enabled = False
    tmrDelayUpdate.Enabled = True
End Sub


''' <summary>
''' Tag can carry "serial" or "serial,date". The date must match SqlDb.UNAMBIG_DB_DATEFORMAT, and
''' the window then ends 12 hours after it. Otherwise the window ends at the current time.
''' </summary>
Private Sub Form_Load() Handles Me.Load
    myWidth = ScaleWidth
    myHeight = ScaleHeight
    datRightTime = Now
    If Tag = "" Then
        sLSN = ""
    Else
        Dim sParams() As String
        sParams = Split6(Tag, ",")
        sLSN = sParams(0)
        If UBound6(sParams) > 0 Then
            Date.TryParseExact(sParams(1), SqlDb.UNAMBIG_DB_DATEFORMAT, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeLocal, datRightTime)
            ' TryParseExact leaves the default date on failure, which compares equal to Nothing,
            ' so the current time is used instead.
            If datRightTime = Nothing Then
                datRightTime = Date.Now
            Else
                datRightTime = datRightTime.AddHours(12) 'noon
            End If
        End If
    End If
    ' Tag is cleared because the export menus reuse it to receive the file type choice.
    Tag = ""
    ' Equal bounds at the current time, together with bShowAnotherLock, make the first
    ' RefreshPgraf load data.
    datLoadedTo = Now
    datLoadedFrom = Now
    Fill_cmbLockName(sLSN)
    ' Export controls are enabled only when a serial was passed in. Otherwise a prompt asks the
    ' user to pick a lock.
    If sLSN <> "" Then
        lblSelectMsg.Visible = False
        cmdViewTable.Enabled = True
        cmdViewExcel.Enabled = True
        mnuExpQuick.Enabled = True
        mnuExpFile.Enabled = True
        mnuExpPurge.Enabled = True
    Else
        cmdViewTable.Enabled = False
        cmdViewExcel.Enabled = False
        lblSelectMsg.Visible = True
        mnuExpQuick.Enabled = False
        mnuExpFile.Enabled = False
        mnuExpPurge.Enabled = False
    End If
    Height = 6600
    Width = 5950

    ' Starts at a 1-day horizontal scale and a vertical scale fitted to limits and readings.
    cmbHoriz.ListIndex = 2
    cmbVert.ListIndex = 1

    ' The flag is set just before the explicit refresh, and the timer is stopped so the combo
    ' changes above do not cause a second redraw.
    bActivated = True
    tmrDelayUpdate.Enabled = False
    bShowAnotherLock = True
    RefreshPgraf()
End Sub


Private Sub mnuClose_Click() Handles mnuClose.Click
    Unload6(Me)
End Sub


Private Sub mnuExpQuick_Click() Handles mnuExpQuick.Click
    If Mid(cmbLockName.Text, 17, 1) = " " Then
        ' The dialog is shown modally, and its choice is then read from this form's Tag: "canx"
        ' cancels, "csv" opens the spreadsheet view and "txt" opens Notepad.
        frmExportFileType.Show(1, Nothing)
        If Tag = "canx" Then Tag = "" : Exit Sub
        If Tag = "csv" Then
            viewTempLogsExcel(sLSN, True, False)
        ElseIf Tag = "txt" Then
            viewTempLogsNotePad(sLSN, True, False)
        End If
        Tag = ""
    End If
End Sub


Private Sub mnuExpFile_Click() Handles mnuExpFile.Click
    ' Same flow as the quick export. Both pass purge False.
    If Mid(cmbLockName.Text, 17, 1) = " " Then
        frmExportFileType.Show(1, Nothing)
        If Tag = "canx" Then Tag = "" : Exit Sub
        If Tag = "csv" Then
            viewTempLogsExcel(sLSN, True, False)
        ElseIf Tag = "txt" Then
            viewTempLogsNotePad(sLSN, True, False)
        End If
        Tag = ""
    End If
End Sub


Private Sub mnuExpPurge_Click() Handles mnuExpPurge.Click
    If Mid(cmbLockName.Text, 17, 1) = " " Then
        frmExportFileType.Show(1, Nothing)
        If Tag = "canx" Then Tag = "" : Exit Sub
        If Tag = "csv" Then
            ' The purge flag makes the viewer offer to delete the lock's temperature data after
            ' the file is written.
            viewTempLogsExcel(sLSN, True, True)
        ElseIf Tag = "txt" Then
            viewTempLogsNotePad(sLSN, True, True)
        End If
        Tag = ""
    End If
End Sub


Private Sub mnuScale60d_Click() Handles mnuScale60d.Click
    ' Menu scale items map onto cmbHoriz indices 0 to 5, in the order 2 hours, 6 hours, 1 day, 7
    ' days, 30 days, 60 days.
    cmbHoriz.ListIndex = 5
End Sub


Private Sub mnuScale30d_Click() Handles mnuScale30d.Click
    cmbHoriz.ListIndex = 4
End Sub


Private Sub mnuScale7d_Click() Handles mnuScale7d.Click
    cmbHoriz.ListIndex = 3
End Sub


Private Sub mnuScale1d_Click() Handles mnuScale1d.Click
    cmbHoriz.ListIndex = 2
End Sub


Private Sub mnuScale6h_Click() Handles mnuScale6h.Click
    cmbHoriz.ListIndex = 1
End Sub


Private Sub mnuScale2h_Click() Handles mnuScale2h.Click
    cmbHoriz.ListIndex = 0
End Sub


Private Sub mnuTemp0_Click() Handles mnuTemp0.Click
    ' Menu items select the cmbVert mode: limits, limits and readings, or keep the current scale.
    cmbVert.ListIndex = 0
End Sub


Private Sub mnuTemp1_Click() Handles mnuTemp1.Click
    cmbVert.ListIndex = 1
End Sub


Private Sub mnuTemp2_Click() Handles mnuTemp2.Click
    cmbVert.ListIndex = 2
End Sub


Private Sub pGraf_MouseMove(ByRef Button As Short, ByRef Shift As Short, ByRef x As Single, ByRef Y As Single) _
    Handles pGraf.MouseMove
    ' Records the position and restarts the hover timer, so the tooltip is worked out only after
    ' the pointer rests.
    If bInHoverTimer Then Exit Sub
    pgrafX = x
    pgrafY = Y
    tmrHoverDelay.Enabled = False
    tmrHoverDelay.Enabled = True
End Sub


Private Sub pGraf_Paint() Handles pGraf.Paint
    ' The order matters: labels and gridlines first, then data on top of them.
    pGraf.Cls()

    MakeVertGridLabels()
    PaintGridlines()
    PaintData()

End Sub


''' <summary>
''' Removes every runtime label, then places °C and °F labels every 10 K from the bottom up,
''' starting at the first whole ten degrees Celsius above iBotK. A label is skipped when it would be
''' closer than one label height plus 15 to the one below it, which at the start is the bottom
''' caption. The loop stops below the top caption.
''' </summary>
Private Sub MakeVertGridLabels()
    On Error GoTo L0

    Dim iItems As Short     'number of elements in lblGridC() and lblGridF().

    Dim iGrid As Short
    Dim iGridSpaceY As Short
    Dim iBase As Integer
    Dim iAnchor As Integer
    Dim iTotalHeight As Integer
    Dim dTemp As Single
    Dim iY As Integer

    ' Fix the FIRST element of lblGridC() and lblGridF().
    iItems = lblGridC.Count
    lblGridC(0).Visible = False
    lblGridF(0).Visible = False
    ' Remove all elements but zero.
    If iItems > 1 Then
        For iGrid = 1 To iItems - 1
            lblGridC.Unload(iGrid)
            lblGridF.Unload(iGrid)
        Next
    End If
    iItems = 0

    ' Minimum spacing between labels. iBase stops the labels short of the top caption.
    iGridSpaceY = lblGridC(0).Height + 15
    iAnchor = lblBotC.Top
    iBase = lblTopC.Top + iGridSpaceY
    iTotalHeight = lblBotC.Top - lblTopC.Top

    ' Find the first temper increment that will fit on the screen.
    dTemp = iBotK - 6.85 + 10 - (CInt(iBotK * 100) Mod 1000) / 100

    Do While dTemp < iBotK
        dTemp += 10
    Loop

    ' Linear map between the bottom caption and the top caption, so a temperature halfway up
    ' iDeltaK lands halfway between them.
    iY = lblBotC.Top - CInt(iTotalHeight * ((dTemp - iBotK) / iDeltaK))
    Do While iY > iBase
        If iY < (iAnchor - iGridSpaceY) Then
            ' Element 0 already exists, so new elements are loaded only from the second label on.
            If iItems > 0 Then lblGridC.Load(iItems) : lblGridF.Load(iItems)
            lblGridC(iItems).Top = iY
            lblGridC(iItems).Caption = CStr(CShort(ConvertTempFromTo(dTemp, "K", "C")))
            lblGridC(iItems).Visible = True
            lblGridF(iItems).Top = iY
            lblGridF(iItems).Caption = CStr(CShort(ConvertTempFromTo(dTemp, "K", "F")))
            lblGridF(iItems).Visible = True
            iAnchor = iY
            iItems += 1
        End If
        dTemp += 10
        iY = lblBotC.Top - CInt(iTotalHeight * ((dTemp - iBotK) / iDeltaK))
    Loop
    Exit Sub

L0:
    MsgBox6(Err().Number & " " & Err().Description, , "In MakeVertGridLabels")
    Resume Next
End Sub


''' <summary>
''' Draws vertical lines at whole hours, 6-hour marks, midnights or Sunday midnights depending on
''' the scale, then horizontal lines every 10 K from the same starting value as the labels.
''' </summary>
Private Sub PaintGridlines()
    On Error GoTo L0
    Dim iColor As Integer
    Dim iHour As Short
    Dim iMinute As Short
    Dim iWeekDay As Short
    Dim iExtraOffsetMin As Integer
    Dim iXStepMin As Short
    Dim datTemp As Date
    Dim iTemp As Single

    ' Start at a familiar time.
    iMinute = DatePart6("n", datLeftTime)
    iHour = DatePart6("h", datLeftTime)
    iWeekDay = Weekday6(datLeftTime, FirstDayOfWeek.Saturday)

    ' What is the time step in Minutes between gridlines?
    Select Case cmbHoriz.ListIndex

        Case 0, 1, 2 '2 hours, 6 hours, 1 day
            'Gridlines every hour, horizontally
            iXStepMin = 60
            ' Offset to the next whole hour: a left edge at 10:20 gives 40 minutes, which is
            ' 11:00.
            iExtraOffsetMin = 60 - iMinute

        Case 3 '   7 days
            'Gridlines every 6 hours, horizontally
            iXStepMin = 360
            ' Moves on to the next 6-hour mark: at 10:20 this is 40 + 60 * (13 Mod 6) = 100
            ' minutes, which is 12:00.
            iExtraOffsetMin = 60 - iMinute + 60 * ((24 - (iHour + 1)) Mod 6)

        Case 4 '  30 days
            'Gridlines every day, horizontally
            iXStepMin = 1440
            ' Moves on to the next midnight: at 10:20 this is 40 + 60 * 13 = 820 minutes.
            iExtraOffsetMin = 60 - iMinute + 60 * (24 - (iHour + 1))

        Case 5 '60 days
            'Gridlines every week, horizontally
            iXStepMin = 10080 '7 * 1440
            ' With Saturday as day 1, this adds the days that take the next midnight to Sunday
            ' 00:00. A Saturday start adds 0 days, because Saturday's next midnight is already
            ' Sunday.
            iExtraOffsetMin = 60 - iMinute + 60 * (24 - (iHour + 1)) + 1440 * ((7 - (iWeekDay - 1)) Mod 7)
    End Select

    'Start at datTemp
    datTemp = DateAdd6("n", iExtraOffsetMin, datLeftTime)
    Do While datTemp < datRightTime
        iHour = Val(DatePart6("h", datTemp))
        ' Each kind of time mark gets its own color: Sunday midnight, other midnights, 6-hour
        ' marks and other hours.
        If iHour = 0 Then
            If Weekday6(datTemp, FirstDayOfWeek.Sunday) = FirstDayOfWeek.Sunday Then
                iColor = &H1111FF 'sunday
            Else
                iColor = &H808080 'gray
            End If
        ElseIf iHour Mod 6 = 0 Then
            iColor = &HFFD0D0
        Else
            iColor = &HF0F0F0
        End If
        pGraf.Line(GraphicsOptions.vbGraphicsDefault, GetX(datTemp), 0, GetX(datTemp), pGraf.ScaleHeight, iColor)
        datTemp = DateAdd6("n", iXStepMin, datTemp)
    Loop

    'start at temperature gridlines
    iTemp = iBotK - 6.85 + 10 - (CInt(iBotK * 100) Mod 1000) / 100
    Do While iTemp < iTopK
        pGraf.Line(GraphicsOptions.vbGraphicsDefault, 0, GetY(iTemp), pGraf.ScaleWidth, GetY(iTemp), &HFFFF40)
        iTemp += 10
    Loop

    Exit Sub

L0:
    MsgBox6(Err().Number & " " & Err().Description, , "In PaintGridlines")
    Resume Next
End Sub


' Converts temperature to Y coordinate.
Private Function GetY(ByVal dK As Single) As Integer
    GetY = ((iTopK - dK) / iDeltaK) * pGraf.ScaleHeight
End Function


' Converts date to X coordinate.
Private Function GetX(ByVal datTime As Date) As Integer
    GetX = (DateDiff6("n", datLeftTime, datTime) / iDeltaMins) * pGraf.ScaleWidth
End Function

''' <summary>
''' Inverse of GetY, in Celsius. Example: top 280 K, iDeltaK 20, height 4000 and Y 1999 give 6.85 -
''' 0.05 - 10 = -3.2 °C.
''' </summary>
Private Function GetCfromY(ByVal Yin As Integer) As Single
    GetCfromY = (iTopK - 273.15) - 0.05 - ((Yin + 1) * iDeltaK / pGraf.ScaleHeight)
End Function

''' <summary>
''' Inverse of GetX. The added half minute rounds to the nearest minute.
''' </summary>
Private Function GetDateFromX(ByVal Xin As Integer) As Date
    GetDateFromX = DateAdd6("n", (iDeltaMins * (Xin / pGraf.ScaleWidth)) + 0.5, datLeftTime)
End Function


''' <summary>
''' Walks back from the newest sample in the same way as SetVerticalScale. Between each pair of
''' consecutive samples it draws both limit lines, then the data line unless the pair has a gap flag
''' or a bad-data end. After the loop it draws a filled marker on every sample from the oldest one
''' processed to the starting one.
''' </summary>
Private Sub PaintData()
    ' Paint any data available.
    On Error GoTo L2
    Dim iStopIdx As Integer
    Dim iStartIdx As Integer
    Dim i As Integer
    Dim X2 As Integer
    Dim X1 As Integer
    Dim Y2 As Integer
    Dim L2 As Integer
    Dim L1 As Integer
    Dim C0 As Integer
    Dim bDone As Boolean
    Dim bFirstPt As Boolean
    Dim X0 As Integer
    Dim Y0 As Integer
    Dim L0 As Integer
    Dim L_1 As Integer
    Dim Y3 As Integer
    Dim Y4 As Integer

    i = iLastIdx
    bDone = False
    bFirstPt = True
    X0 = pGraf.ScaleWidth
    X1 = X0

    ' No data, or no overlap with the window, leaves the graph with gridlines only.
    If iLastIdx < 0 Then
        Exit Sub
    ElseIf aryTime(0) > datRightTime Or aryTime(iLastIdx) < datLeftTime Then
        Exit Sub
    End If

    Do While i >= 0 And Not bDone
        If aryTime(i) < datRightTime Then
            ' Readings of exactly 0 K are neither drawn nor connected, and the previous point is
            ' kept as the line's start.
            If aryTempK(i) = 0 Then GoTo Skip_i
            X2 = GetX(aryTime(i))
            Y2 = GetY(aryTempK(i))
            L2 = GetY(aryHiLimK(i))
            L1 = GetY(aryLoLimK(i))
            If bFirstPt Then
                ' The first in-window sample is joined to the next later sample, so the line
                ' reaches the right edge of the window.
                If i < iLastIdx Then
                    C0 = aryColor(i + 1)
                    X0 = GetX(aryTime(i + 1))
                    Y0 = GetY(aryTempK(i + 1))
                    L0 = GetY(aryHiLimK(i + 1))
                    L_1 = GetY(aryLoLimK(i + 1))
                    iStartIdx = i + 1
                Else
                    C0 = aryColor(i)
                    X0 = X2
                    Y0 = Y2
                    L0 = L2
                    L_1 = L1
                    iStartIdx = i
                End If
                X1 = X0
                bFirstPt = False
            End If

            ' Limit segments are drawn only when moving left on screen. Equal X values draw
            ' nothing.
            If X2 < X1 Then
                pGraf.Line(GraphicsOptions.vbGraphicsDefault, X1, L0, X2, L2, LIMITCOLOR)
                pGraf.Line(GraphicsOptions.vbGraphicsDefault, X1, L_1, X2, L1, LIMITCOLOR)
            End If

            ' Draw line if appropriate.
            If Not aryExcessGap(i) And C0 <> BADDATACOLOR And aryColor(i) <> BADDATACOLOR Then
                If X2 <= X0 Then
                    If C0 <> aryColor(i) Then
                        'Color change across line; use Y3 and Y4 to hold the limit line coords.
                        If (Y2 > L2) Xor (Y0 > L0) Then
                            Y3 = L0
                            Y4 = L2
                        Else
                            Y3 = L_1
                            Y4 = L1
                        End If
                        ' The line changes color where it crosses the limit, so each part shows
                        ' the state of its own end.
                        LineBreaker(X0, Y0, X2, Y2, C0, aryColor(i), Y3, Y4)
                    Else
                        pGraf.Line(GraphicsOptions.vbGraphicsDefault, X0, Y0, X2, Y2, aryColor(i))
                    End If
                End If
            End If
            X0 = X2
            Y0 = Y2
            C0 = aryColor(i)
            X1 = X2
            L0 = L2
            L_1 = L1
Skip_i:
            If aryTime(i) < datLeftTime Then bDone = True
        End If
        i -= 1
    Loop

    ' The loop has already stepped one index past the last processed sample, so adding 1 gives
    ' that sample.
    iStopIdx = i + 1

    ' Add boxes to data points.
    For i = iStopIdx To iStartIdx
        If aryTempK(i) = 0 Then GoTo Skip_i2
        X2 = GetX(aryTime(i))
        Y2 = GetY(aryTempK(i))

        ' COLOROFFSET is OR-ed into the marker colors only, and this is the value tmrHoverDelay
        ' looks for.
        pGraf.Line(GraphicsOptions.vbBoxFilled, X2 - iBoxSize, Y2 - iBoxSize, X2 + iBoxSize, Y2 + iBoxSize, aryColor(i) Or COLOROFFSET)
Skip_i2:
    Next

    Exit Sub
L2:
    MsgBox6("Error :" & Err().Number & " " & Err().Description & " at " & aryTime(i), , "In PaintData")
    Resume Next
End Sub

''' <summary>
''' Splits the segment in proportion to each end's vertical distance from its limit. Example:
''' distances 30 and 10 give 0.75, so from X1 = 100 to X2 = 60 the break falls at 70. When both
''' distances are zero it falls at the midpoint.
''' </summary>
Private Sub LineBreaker(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal C1 As Integer, _
    ByVal C2 As Integer, ByVal L1 As Integer, ByVal L2 As Integer)

    'L1 and L2 are the limit line Y values near the intersection with the data line.

    On Error GoTo L0
    Dim X3 As Integer
    Dim Y3 As Integer
    Dim YD1 As Integer
    Dim YD2 As Integer
    Dim fraction As Single

    YD1 = Abs6(Y1 - L1)
    YD2 = Abs6(Y2 - L2)

    If (YD1 + YD2) = 0 Then
        fraction = 0.5
    Else
        fraction = YD1 / (YD1 + YD2)
    End If

    X3 = X1 - CInt((X1 - X2) * fraction)
    Y3 = Y1 - CInt((Y1 - Y2) * fraction)

    pGraf.Line(GraphicsOptions.vbGraphicsDefault, X1, Y1, X3, Y3, C1)
    pGraf.Line(GraphicsOptions.vbGraphicsDefault, X3, Y3, X2, Y2, C2)

    Exit Sub
L0:
    MsgBox6("Error :" & Err().Number & " " & Err().Description & " at " & GetDateFromX(X3), , "In LineBreaker")
    Resume Next
End Sub

''' <summary>
''' Expands one TempLog row into aryTemp, with time in column 0 and value in column 1. It also
''' returns the alarm suffix and both limits formatted in sTempUnit, plus the last row's index and
''' time, since the caller writes rows from that index downward.
''' </summary>
Private Sub GetTlValuesFromRec(ByRef aryTemp(,) As String, ByVal sTempUnit As String, ByVal rsTL As ADORecordset, ByRef sAlarming As String, ByRef sHiLim As String, _
    ByRef sLoLim As String, ByRef iTLidx As Integer, ByRef datTL As Date)

    Dim clsUpdate As New ZenteBex.lvupdate.clsUpdate

    clsUpdate.FillArrayTemp(aryTemp, sTempUnit, rsTL.Fields("FirstRdgTime").Value, _
                rsTL.Fields("Readings").Value, rsTL.Fields("RdgPeriod").Value)
    If rsTL.Fields("TempAlarm").Value = True Then
        sAlarming = " -ALARMING"
    Else
        sAlarming = ""
    End If
    sHiLim = clsUpdate.FormatToTenths(ConvertTempFromTo(rsTL.Fields("HighLimitK").Value, "K", sTempUnit)) & _
        sTempUnit
    sLoLim = clsUpdate.FormatToTenths(ConvertTempFromTo(rsTL.Fields("LowLimitK").Value, "K", sTempUnit)) & _
        sTempUnit
    iTLidx = UBound6(aryTemp, 1)
    datTL = CDate6(aryTemp(iTLidx, 0))
End Sub


Private Function ExcelIsRunning() As Boolean
    ' Kills Excel if an invisible instance is running;
    ' if a visible one is, brings it forward and returns True.
    On Error GoTo L0
    ' With no running instance, GetObject raises an error, so control jumps to L0 and False is
    ' returned. After an invisible instance is killed, control also falls through to L0 and
    ' returns False.
    Dim o As Object
    o = GetObject(, "Excel.Application")
    If Not o.Visible Then
        Process.GetProcessesByName("Excel").First().Kill()
    Else
        MsgBox6("You must close Excel before you can view/export another data file.", , "Excel Holds Prior Data")
        o.WindowState = -4143 'xlNormal
        BringWindowToTop(CType(CInt(o.Hwnd), IntPtr))
        Return True
    End If
L0:
    Err().Clear()
End Function

''' <summary>
''' Merges two newest-first streams into a fixed-width table. One holds TempLog readings, with
''' records sorted by LastRdgTime and each record's rows written from last to first. The other holds
''' entry-log events. The newer item is written first, and on equal times the reading goes first.
''' Writing stops once both streams are used up or the line count passes iMaxWidth. It returns the
''' file name.
''' </summary>
Private Function SaveTextFile(ByVal SerNum As String, ByVal bFilePrompt As Boolean) As String
    Dim rsTL As New ADORecordset
    Dim rsEL As New ADORecordset
    Dim CA1 As String 'first column - date
    Dim CA2 As String 'second column - data
    Dim FileName As String = ""
    Dim iMax As Short
    Dim iPage As Short
    Dim iCount As Integer
    Dim s2 As String
    Dim s3 As String
    Dim iMaxWidth As Integer
    Dim sUnit As String
    Dim CNF As Boolean
    Dim ARY(,) As String
    Dim iTLidx As Integer
    Dim datTL As Date
    Dim sAlarming As String
    Dim sHiLim As String
    Dim sLoLim As String
    Dim datFromTemp As Date
    Dim bLastTempCombined As Boolean
    Dim bLastSusstCombined As Boolean
    Dim sDirectoryPath As String = GetDataPath()
    Dim sSQL As String = ""

    On Error GoTo L3

    ' Column widths for the time and data columns, and the line cap.
    iMax = 20
    iPage = 90
    iMaxWidth = 600000
    ' Redefine file
    FileName = sDirectoryPath & "TempLog_" & Strings.Right(SerNum, 4) & "_" & Date.Now.ToString("yyMMdd-HHmm") & ".txt"
    If bFilePrompt Then
        CommonDialog1.Flags = 2
        CommonDialog1.Filter = "Text (*.txt)|*.txt"
        CommonDialog1.FileName = FileName
        CommonDialog1.ShowSave()
        FileName = CommonDialog1.FileName
    End If

    sUnit = GetTempUnitFromSN(SerNum)
    s3 = GetLockName(SerNum, True)
    s2 = s3
    CA1 = ""
    CA2 = ""

    FileOpen6(1, FileName, OpenMode.Output)

    ' File header
    FilePrintLine6(1, "Temperature Report - Report Date: " & ShowDate(Now, True, False) & " - By: " & OperatorName)
    FilePrintLine6(1, "Lock " & s2 & " Serial Number " & SerNum & vbCrLf & vbCrLf)
    ' Column headers.
    CA1 = "|" & PadString("Event Time", iMax, " ", 2) & "|"
    CA2 = PadString("Event Data", iPage, " ", 2) & "|"
    FilePrintLine6(1, CA1 & CA2)
    CA1 = "|" & PadString("", iMax, "-", 1) & "|"
    CA2 = PadString("", iPage, "-", 1) & "|"
    FilePrintLine6(1, CA1 & CA2)

    'get first readings in Entry Log and get temp log.
    sSQL = GetELTempSQL(SerNum)
    rsEL.Open(sSQL, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
    rsTL.Open("SELECT * FROM TempLog WHERE LockSN='" & Replace(SerNum, "'", "''") & "' ORDER BY LastRdgTime DESC", _
        db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)

    InitPBar(rsTL.RecordCount + rsEL.RecordCount, "Saving Report...")

    ' Each stream's flag stays True while that stream still has items to write.
    If Not rsTL.EOF Then
        bLastTempCombined = True

        GetTlValuesFromRec(ARY, sUnit, rsTL, sAlarming, sHiLim, sLoLim, iTLidx, datTL)
    End If

    If Not rsEL.EOF Then
        bLastSusstCombined = True
        datFromTemp = rsEL.Fields("DateOfEntry").Value
        GoTo Finish
    Else
        GoTo Finish
    End If

' Writes the current reading row and moves back one row, going on to the next TempLog record once
' the current one is used up.
Insert_Line:
    CA1 = Format6(ARY(iTLidx, 0), "mm/dd/yyyy h:mmam/pm")
    ' Rows whose value contains "*" are written as they are, without unit or limits.
    If InStr(ARY(iTLidx, 1), "*") > 0 Then
        CA2 = ARY(iTLidx, 1)
    Else
        CA2 = "Temp Rdg: " & ARY(iTLidx, 1) & sUnit
        CA2 = CA2 & ", Limits: " & sLoLim & " to " & sHiLim & sAlarming
    End If
    'Write a line of text with horizontal lines and vertical delineations:
    CA1 = "|" & PadString(CA1, iMax, " ", 1) & "|"
    CA2 = PadString(CA2, iPage, " ", 1) & "|"
    FilePrintLine6(1, CA1 & CA2)
    iTLidx -= 1

    If iTLidx < 0 Then
        rsTL.MoveNext()
        If rsTL.EOF Then
            bLastTempCombined = False
        Else
            GetTlValuesFromRec(ARY, sUnit, rsTL, sAlarming, sHiLim, sLoLim, iTLidx, datTL)
        End If
        SetPBar(-91)
    Else
        datTL = CDate6(ARY(iTLidx, 0))
    End If

    iCount += 1
    If iCount > iMaxWidth Then
        CNF = True
    End If

' Readings are written while they are at least as new as the next event, or once the events are
' used up.
Check_Lines:
    If bLastTempCombined And (datTL >= datFromTemp Or Not bLastSusstCombined) And Not CNF Then
        GoTo Insert_Line
    End If

    ' Events are written while they are at least as new as the next reading, or once the readings
    ' are used up.
    Do While bLastSusstCombined And (datFromTemp >= datTL Or Not bLastTempCombined) And Not CNF
        CA1 = ShowDate(rsEL.Fields("DateOfEntry").Value, True, False)

        ' Modify slightly for RevDate log:
        If Mid(rsEL.Fields("Status").Value, 6, 4) = "revd" Then
            CA2 = DecryptLogReviewed(rsEL.Fields("Status").Value)
        Else
            CA2 = rsEL.Fields("Status").Value
        End If

        If Not IsNull6(rsEL.Fields("ExtraData").Value) Then
            If rsEL.Fields("ExtraData").Value = "XYESX" Then
                CA2 &= "; Note: TBD"
            ElseIf Len6(rsEL.Fields("ExtraData").Value) > 0 Then
                CA2 &= "; Note: " & rsEL.Fields("ExtraData").Value
            End If
        End If

        'Write a line of text with horizontal lines and vertical delineations:
        CA1 = "|" & PadString(CA1, iMax, " ", 1) & "|"
        CA2 = PadString(CA2, iPage, " ", 1) & "|"
        FilePrintLine6(1, CA1 & CA2)

        rsEL.MoveNext()
        If rsEL.EOF Then
            bLastSusstCombined = False
        Else
            datFromTemp = rsEL.Fields("DateOfEntry").Value
        End If

        iCount += 1
        If iCount > iMaxWidth Then
            CNF = True
        End If

        SetPBar(-91)
    Loop

Finish:
    ' Loops back until both streams are used up or the cap is reached.
    If (bLastSusstCombined Or bLastTempCombined) And Not CNF Then GoTo Check_Lines

    ClosePBar()

    FileClose6(1)
    rsEL.Close()
    rsTL.Close()
    If bFilePrompt Then MsgBox6("File " & FileName & " saved.", MsgBoxStyle.Information, "Save Successful!")
    SaveTextFile = FileName
    Exit Function

L3:
    ' On that one error number the function returns an empty name without a message, and callers
    ' then open nothing.
    If Err().Number <> 32755 Then
        MsgBox6("Error: " & Err().Number & " " & Err().Description, MsgBoxStyle.Exclamation, "Save Failed!")
        On Error Resume Next
        ClosePBar()
        FileClose6(1)
        rsEL.Close()
        rsTL.Close()
    Else
        SaveTextFile = ""
        Exit Function
        Resume Next
    End If

End Function

''' <summary>
''' The two tables are combined with UNION ALL and sorted with RecordID breaking ties.
''' SaveTextFile's merge and the CSV events section both rely on this newest-first order.
''' </summary>
Private Function GetELTempSQL(ByVal sLSN As String) As String
    ' Events of the entry log and its archive, newest first.
    GetELTempSQL = "SELECT * FROM (" & _
                    GetELTempSubSQL("EntryLog", sLSN) & " UNION ALL " & _
                    GetELTempSubSQL("EntryLogArchive", sLSN) & ") AS EL " & _
            "ORDER BY DateOfEntry DESC, RecordID DESC"
End Function

Private Function GetELTempSubSQL(ByVal sTable As String, ByVal sLSN As String) As String
    ' Shows the 07 events "new%" and "%temper%" of one table:
    GetELTempSubSQL = "SELECT Username, Status, ExtraData, " & _
                                "DateOfEntry, RecordID " & _
                        "FROM " & sTable & " WHERE LockSN ='" & Replace(sLSN, "'", "''") & "' " & _
                        "AND StatusCode='07' AND (Status LIKE 'new%' OR Status LIKE '%temper%') "
End Function

''' <summary>
''' Returns "F" unless the lock's configuration collection has a TempList whose Units entry reads
''' "C".
''' </summary>
Private Function GetTempUnitFromSN(ByVal sLSN As String) As String
    Dim jc As New ZenteBex.JColDLL.jCollection
    Dim sTempUnit As String = "F"
    jc = GetJcObjectFromLocksProxy(sLSN)

    If jc.Contains("TempList") Then
        ' convert to C if needed
        If jc.qi("TempList").qi("Units").sst("F") = "C" Then
            sTempUnit = "C"
        End If
    End If

    jc.ZAP()
    jc = Nothing

    Return sTempUnit
End Function


''' <summary>
''' Writes the text report, opens it in Notepad, and only then asks about purging. Only a Yes answer
''' deletes anything. An empty file name, returned when saving fails, skips opening and purging.
''' </summary>
Private Sub viewTempLogsNotePad(ByVal SerNum As String, ByVal filePrompt As Boolean, ByVal purge As Boolean)
    Dim FileName As String = ""
    Dim iResp As Integer
    On Error GoTo L0
    EnableControls(False)
    FileName = SaveTextFile(SerNum, filePrompt)
    If FileName <> "" Then
        Shell("notepad """ & FileName & """", AppWinStyle.NormalFocus)
        If purge Then
            iResp = MsgBox6("OK to purge temperature logs of lock " & GetLockName(SerNum, True) & " from database?", MsgBoxStyle.YesNoCancel, "Are You Sure?")
            If iResp = MsgBoxResult.Yes Then
                PurgeTempLogs(SerNum)
            End If
        End If
    End If
    EnableControls()
    Exit Sub
L0:
    MsgBox6(Err().Description & " :viewTempLogsNotePad", MsgBoxStyle.Critical, "Error# " & Err().Number)
    Resume Next
End Sub

''' <summary>
''' Deletes every TempLog row of the lock, and the entry-log and archive rows with status code 07
''' whose status starts with "new" or "TEMPR" or contains "temper".
''' </summary>
Private Sub PurgeTempLogs(ByVal sSN As String)
    sSN = Replace(sSN, "'", "''")
    ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM TempLog WHERE LockSN ='" & sSN & "'")
    ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM EntryLog WHERE LockSN ='" & sSN & "' " & _
                      "AND StatusCode='07' AND (Status LIKE 'new%' OR Status LIKE '%temper%' OR Status LIKE 'TEMPR%') ")
    ADOExtension.ExecuteSqlNonQuery(db, "DELETE FROM EntryLogArchive WHERE LockSN ='" & sSN & "' " & _
                      "AND StatusCode='07' AND (Status LIKE 'new%' OR Status LIKE '%temper%' OR Status LIKE 'TEMPR%') ")
End Sub

''' <summary>
''' Writes a CSV file with the events section first, then the readings, both newest first. Both
''' sections draw on one budget of 64000 lines. Readings are counted per record, so the last record
''' can go over the budget. The function returns the file name.
''' </summary>
Private Function SaveExcelFile(ByVal SerNum As String, ByVal bFilePrompt As Boolean) As String
    Dim s1 As String
    Dim s2 As String
    Dim s3 As String
    Dim s4 As String
    Dim FileName As String
    Dim rsTl As New ADORecordset
    Dim ICol As Integer
    Dim ARY(,) As String
    Dim iTLidx As Integer
    Dim sAlarming As String
    Dim sHiLim As String
    Dim sLoLim As String
    Dim sUnit As String
    Dim iMaxLines As Integer
    Dim sSQL As String = ""

    On Error GoTo L0

    iMaxLines = 64000
    ' Redefine file
    FileName = GetDataPath() & "TempLog_" & Strings.Right(SerNum, 4) & "_" & Date.Now.ToString("yyMMdd-HHmm") & ".csv"
    If bFilePrompt Then
        CommonDialog1.Flags = 2
        CommonDialog1.Filter = "Comma-separated value (*.csv)|*.csv"
        CommonDialog1.FileName = FileName
        CommonDialog1.ShowSave()
        FileName = CommonDialog1.FileName
    End If

    sUnit = GetTempUnitFromSN(SerNum)

    FileOpen6(1, FileName, OpenMode.Output)

    ' File header
    FilePrintLine6(1, "Lock " & GetLockName(SerNum, True) & " - Serial Number" & SerNum & " - Report Date: " & ShowDate(Date.Now, True, False))
    FilePrintLine6(1, "Time of Entry,User Name,Event Detail,Event Notes,")

    ' Loop through whole array
    sSQL = GetELTempSQL(SerNum)
    rsTl.Open(sSQL, db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)

    InitPBar(rsTl.RecordCount, "Saving Report...")
    Do While Not rsTl.EOF AndAlso iMaxLines > 0
        s1 = ShowDate(rsTl.Fields("DateOfEntry").Value, True, False)
        s2 = rsTl.Fields("Username").Value

        ' Modify slightly for RevDate log:
        If Mid(rsTl.Fields("Status").Value, 6, 4) = "revd" Then
            s3 = DecryptLogReviewed(rsTl.Fields("Status").Value)
        Else
            s3 = rsTl.Fields("Status").Value
        End If

        ' The note column is empty for null or empty ExtraData. The marker value "XYESX" is
        ' written as "TBD".
        If IsNull6(rsTl.Fields("ExtraData").Value) Then
            s4 = ""
        ElseIf rsTl.Fields("ExtraData").Value = "XYESX" Then  'TBD
            s4 = "TBD"
        ElseIf Len6(rsTl.Fields("ExtraData").Value) > 0 Then
            s4 = rsTl.Fields("ExtraData").Value
        Else
            s4 = ""
        End If
        FilePrintLine6(1, s1 & "," & s2 & "," & s3 & "," & s4 & ",")
        rsTl.MoveNext()
        iMaxLines -= 1
        SetPBar(-91)
    Loop
    ' Once the events use up the budget, the readings section is skipped, and the user is told the
    ' report was truncated.
    If iMaxLines < 1 Then GoTo Skip_Temperature_Data

    rsTl.Close()
    ClosePBar()

    ' Add the temperature reports to the end of the events reports.
    FilePrintLine6(1, ",,,,")
    FilePrintLine6(1, "Time of Reading,Temperature (" & sUnit & "),High Limit,Low Limit,Alarming")
    rsTl.Open("SELECT * FROM TempLog WHERE LockSN='" & Replace(SerNum, "'", "''") _
        & "' ORDER BY RecID DESC", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly, -1)
    InitPBar(rsTl.RecordCount, "Saving Report...")

    Dim clsUpdate As New ZenteBex.lvupdate.clsUpdate
    Do While Not rsTl.EOF AndAlso iMaxLines > 0
        clsUpdate.FillArrayTemp(ARY, sUnit, rsTl.Fields("FirstRdgTime").Value, _
                rsTl.Fields("Readings").Value, rsTl.Fields("RdgPeriod").Value)
        If rsTl.Fields("TempAlarm").Value = True Then
            sAlarming = "YES"
        Else
            sAlarming = "No"
        End If
        sHiLim = clsUpdate.FormatToTenths(ConvertTempFromTo(rsTl.Fields("HighLimitK").Value, "K", sUnit))
        sLoLim = clsUpdate.FormatToTenths(ConvertTempFromTo(rsTl.Fields("LowLimitK").Value, "K", sUnit))
        iTLidx = UBound6(ARY, 1)

        ' Rows are written from the last index to the first, so each record's readings come out
        ' newest first.
        For ICol = iTLidx To 0 Step -1
            'Write a line of text with delineations:
            FilePrintLine6(1, ARY(ICol, 0) & "," & ARY(ICol, 1) & _
                "," & sHiLim & "," & sLoLim & "," & sAlarming)
        Next

        rsTl.MoveNext()
        iMaxLines -= (iTLidx + 1)
        SetPBar(-91)

    Loop

Skip_Temperature_Data:
    If iMaxLines < 1 Then
        MsgBox6("This report was truncated to 64,000 lines to accommodate Excel row limits.", MsgBoxStyle.Information, "Report Truncated")
    End If

    ClosePBar()

    FileClose6(1)
    rsTl.Close()
    rsTl = Nothing
    If bFilePrompt Then MsgBox6("File " & FileName & " saved.", MsgBoxStyle.Information, "Save Successful!")
    SaveExcelFile = FileName
    Exit Function

L0:
    If Err().Number <> 32755 Then
        MsgBox6("Error: " & Err().Number & " " & Err().Description, MsgBoxStyle.Exclamation, "Save Failed!")
        On Error Resume Next
        ClosePBar()

        FileClose6(1)
    Else
        SaveExcelFile = ""
        Exit Function
        Resume Next
    End If

End Function


''' <summary>
''' Works only when ExcelIsRunning returns False. It writes the CSV file, opens it through
''' automation with comma delimiting and column formats set so the second column is read with a
''' format different from the others, fits the columns, shows the window, then offers the purge.
''' </summary>
Private Sub viewTempLogsExcel(ByVal SerNum As String, ByVal filePrompt As Boolean, ByVal purge As Boolean)
    Dim FileName As String = ""
    Dim iResp As Integer
    On Error GoTo L0
    EnableControls(False)
    If Not ExcelIsRunning() Then
        FileName = SaveExcelFile(SerNum, filePrompt)
        If FileName <> "" Then
            ' Important! Run Excel with correct Data type (comma).
            Dim o1 As Object
            o1 = CreateObject6("Excel.Application", "")
            o1.Workbooks.OpenText(Filename:=FileName, DataType:=1, Comma:=True, FieldInfo:=Array6(Array6(1, 1), Array6(2, 2), Array6(3, 1), Array6(4, 1), Array6(5, 1)))
            o1.Workbooks(1).Worksheets(1).Columns("A:H").AutoFit()
            o1.Visible = True
            If purge Then
                iResp = MsgBox6("Purge temperature logs of lock " & GetLockName(SerNum, True) & " from database?", MsgBoxStyle.YesNoCancel, "Are You Sure?")
                If iResp = MsgBoxResult.Yes Then
                    PurgeTempLogs(SerNum)
                End If
            End If
        End If
    End If
    EnableControls()
    Exit Sub
L0:
    MsgBox6(Err().Description & " :viewTempLogsExcel", MsgBoxStyle.Critical, "Error# " & Err().Number)
    Resume Next
End Sub


Private Sub tmrDelayUpdate_Timer() Handles tmrDelayUpdate.Timer
    ' One-shot: the timer disables itself, so each restart leads to one refresh.
    tmrDelayUpdate.Enabled = False
    RefreshPgraf()
End Sub


''' <summary>
''' Walks left, then up, while the pixel color matches, for at most three times iBoxSize steps each.
''' This reaches the marker's top-left corner. Adding iBoxSize then gives the centre, since a marker
''' is 2 * iBoxSize wide.
''' </summary>
Private Sub SetMidBox(ByRef iX As Integer, ByRef iY As Integer)
    ' Moves the point to the centre of the data point box under it.
    Dim iColor As Integer
    Dim iCalled As Short

    iColor = pGraf.Point(iX, iY)
    iCalled = 0
    Do While (pGraf.Point(iX - 1, iY) = iColor And iCalled < iBoxSize * 3)
        iCalled += 1
        iX -= 1
    Loop
    iCalled = 0
    Do While (pGraf.Point(iX, iY - 1) = iColor And iCalled < iBoxSize * 3)
        iCalled += 1
        iY -= 1
    Loop

    iX += iBoxSize
    iY += iBoxSize
End Sub


''' <summary>
''' Reads the pixel color under the pointer. A marker color moves the point to the marker's centre
''' and shows its temperature in °C and °F and its time. A set invalid-data color shows a
''' read-failure message, and any other color clears the tooltip. The Finally block always clears
''' bInHoverTimer, so mouse tracking resumes even after an error.
''' </summary>
Private Sub tmrHoverDelay_Timer() Handles tmrHoverDelay.Timer
    bInHoverTimer = True
    tmrHoverDelay.Enabled = False
    Dim sStatus As String = ""
    Dim sC As String = ""
    Dim sF As String = ""
    Dim iColor As Integer

    Try
        Dim tRHS As Single

        iColor = pGraf.Point(pgrafX, pgrafY)

        If 1082111 = iColor Then  'color of invalid data entries.
            sStatus = "Read failure: Invalid data"
        ElseIf (OOTCOLOR Or COLOROFFSET) = iColor Or (ITCOLOR Or COLOROFFSET) = iColor Then
            SetMidBox(pgrafX, pgrafY)
            sStatus = ShowDate(GetDateFromX(pgrafX), True, False)
            tRHS = GetCfromY(pgrafY)
            Dim clsUpdate As New ZenteBex.lvupdate.clsUpdate
            sC = clsUpdate.FormatToTenths(tRHS) & "C  "
            sF = clsUpdate.FormatToTenths(ConvertTempFromTo(tRHS, "C", "F")) & "F  "
            sStatus = sC & sF & sStatus
        Else
            sStatus = ""
        End If

        ' The tooltip is assigned only when the text changes.
        If pGraf.ToolTipText <> sStatus Then pGraf.ToolTipText = sStatus

    Catch ex As Exception
        LogThisIDE("In tmrHoverDelay: " & ex.ToString, "", True, "ERROR")
    Finally
        bInHoverTimer = False
    End Try
End Sub

End Class
