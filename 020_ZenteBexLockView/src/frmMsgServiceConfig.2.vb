' Handles the events and helpers of a three-tab configuration form: global alert options,
' technical SMTP settings, and scheduled report definitions. Edits are tracked in shared flags
' (_changeGlobal, _changeTechnical, _changeReport, _resetNextStartTime, _addReport). Edit handlers
' raise these flags, CancelEdit clears them, and the dashboard button refuses to open while any of
' them is set. On the report tab, LoadCmbReportTitle fills the title combo. Choosing a title runs
' ShowReport, which converts the stored server-clock hour to local time. Add or Edit switches the
' tab into edit mode and loads every lock and destination, and SaveReport writes the definition
' back in server time and then reloads the combo. LoadDateCombos must fill the day and time combos
' before any code sets their ListIndex.
#Region "Imports block"
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers.FormHelper
#End Region

Partial Friend Class frmMsgServiceConfig
    Inherits DorteTia.VB6Library.VB6Form

#Region "Events Handled by this Part"
#End Region

#Region "Private Class Declarations"

#End Region

#Region "Public Class Declarations"
#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' Flags the global tab as edited and keeps the ajar value consistent with the checkbox: 60
    ''' when it is switched on, 0 when it is switched off.
    ''' </summary>
    Private Sub chkAjar_Click() Handles chkAjar.Click
        _changeGlobal = True
        If chkAjar.Checked Then
            txtAjar.Text = "60"
        Else
            txtAjar.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Turning auxiliary alerts off also unchecks break-in and ajar before hiding their frame, so
    ''' no hidden sub-option stays set.
    ''' </summary>
    Private Sub chkAuxAlerts_Click() Handles chkAuxAlerts.Click
        _changeGlobal = True
        If chkAuxAlerts.Checked Then
            fraAux.Visible = True
        Else
            chkBreakin.Checked = False
            chkAjar.Checked = False
            fraAux.Visible = False
        End If
    End Sub

    Private Sub chkBreakin_Click() Handles chkBreakin.Click
        _changeGlobal = True
    End Sub

    ''' <summary>
    ''' Hands the form and the clicked index of the escalate checkbox array to the shared helper,
    ''' then marks the global tab as edited.
    ''' </summary>
    Private Sub chkEscalate_Click(ByRef Index As Short)
        ChkEscalate_Clicked(Me, Index)
        _changeGlobal = True
    End Sub

    Private Sub chkIncludeAll_Click() Handles chkIncludeAll.Click
        _changeReport = True
    End Sub

    Private Sub chkLowBat_Click() Handles chkLowBat.Click
        _changeGlobal = True
    End Sub

    ''' <summary>
    ''' Only fills in 30 when the box is checked and the current value is zero; Val gives 0 for
    ''' blank or non-numeric text. An existing nonzero value is kept, and unchecking forces 0.
    ''' </summary>
    Private Sub chkOverdue_Click() Handles chkOverdue.Click
        _changeGlobal = True
        If chkOverdue.Checked And Val(txtOverdue.Text) = 0 Then
            txtOverdue.Text = "30"
        ElseIf Not chkOverdue.Checked Then
            txtOverdue.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' The authentication frame is shown only while SMTP authentication is required. The change
    ''' counts as a technical-tab edit.
    ''' </summary>
    Private Sub chkSMTPReqAuth_Click() Handles chkSMTPReqAuth.Click
        _changeTechnical = True
        If chkSMTPReqAuth.Checked Then
            fraAuth.Visible = True
        Else
            fraAuth.Visible = False
        End If
    End Sub

    Private Sub chkTemp_Click() Handles chkTemp.Click
        _changeGlobal = True
    End Sub

    ''' <summary>
    ''' Resets the report controls to defaults without touching the title combo or title box. cmbTOD
    ''' index 6 is "6 AM" in the list LoadDateCombos builds, so that list must already hold at least
    ''' seven entries.
    ''' </summary>
    Private Sub ClearReportTab()
        lstDestinations.Clear()
        lstLocks.Clear()
        optFreq.Item(0).Value = True
        cmbTOD.ListIndex = 6
        cmbDOW.ListIndex = 0
        cmbDOM.ListIndex = 0
        chkIncludeAll.Checked = False
        spinDaysNotice.Value = 5

        For i As Short = 0 To chktypeFormat.Count - 1
            chktypeFormat.Item(i).Checked = False
        Next
    End Sub

    Private Sub InitReportTab()

        'get the list of report names into combo box
        ClearReportTab()
        LoadCmbReportTitle("")

    End Sub

    ''' <summary>
    ''' Lists every ReportDef row except those whose RepTypesFormats is '99'. Each title goes in at
    ''' index i, and its RepID goes into ItemData(i), so ItemData(ListIndex) later gives the RepID
    ''' for edit and destination refresh.
    ''' </summary>
    Private Sub LoadCmbReportTitle(Optional name As String = "")
        Dim i As Integer
        Dim rs As ADORecordset = db.ExecuteQuery("SELECT RepID, RepTitle FROM ReportDef WHERE RepTypesFormats <> '99'")

        With cmbReportTitle
            .Clear()
            Do Until rs.EOF
                .AddItem(rs.Fields("RepTitle").Value, i)
                cmbReportTitle.Text = rs.Fields("RepTitle").Value
                .ItemData(i) = rs.Fields("RepID").Value
                i += 1
                rs.MoveNext()
            Loop
        End With

        ' If a title matches name, that report is selected; otherwise the first one is. An empty
        ' table clears the tab and drops the report edit flag.
        If cmbReportTitle.ListCount > 0 Then
            If Not SetComboIndexFromStringMatch(cmbReportTitle, name) Then
                cmbReportTitle.ListIndex = 0
            End If
            txtReportTitle.Text = cmbReportTitle.Text
        Else
            txtReportTitle.Text = ""
            ClearReportTab()
            _changeReport = False
        End If
        rs.Dispose()

    End Sub

    ''' <summary>
    ''' Loads the report whose title is in the combo and fills the tab from it. The tab is cleared
    ''' first, so a missing row or an error leaves the defaults showing.
    ''' </summary>
    Private Sub ShowReport()
        Dim iTime As Integer
        Dim sTypes As String
        Dim sSql As String
        Dim repID As Integer
        Dim sFormat As Integer
        Dim i As Integer
        Dim localNow As Date
        Dim dbTime As Date
        Dim tzDiff As Short

        Try
            sSql = ""
            sTypes = ""

            ClearReportTab()

            ' Apostrophes are doubled so that titles containing a quote still match in the SQL
            ' literal.
            sSql = "SELECT *, GETDATE() as dbTime FROM ReportDef WHERE RepTitle='" & cmbReportTitle.Text.Replace("'", "''") & "'"
            Using rst As ADORecordset = db.ExecuteQuery(sSql)
                With rst
                    If Not .EOF Then
                        'set report types and formats from ReportTypesFormat
                        repID = .Fields("RepID").Value
                        sTypes = .Fields("RepTypesFormats").Value
                        ' Each character of RepTypesFormats is the index of one format checkbox,
                        ' the same encoding SaveReportDef builds. For example, "03" checks boxes 0
                        ' and 3.
                        For i = 1 To Len(sTypes)
                            sFormat = Mid(sTypes, i, 1)
                            chktypeFormat(sFormat).Checked = True
                        Next

                        chkIncludeAll.Checked = .Fields("IncludeAll").Value > 0

                        ' sFormat is reused here as the frequency option index. With 1 TargetDay
                        ' is a cmbDOW index, with 2 it is a cmbDOM index, and any other value
                        ' leaves the day combos at their cleared defaults.
                        sFormat = .Fields("RepFreq").Value
                        optFreq(sFormat).Value = True
                        If sFormat = 1 Then
                            cmbDOW.ListIndex = .Fields("TargetDay").Value
                        ElseIf sFormat = 2 Then
                            cmbDOM.ListIndex = .Fields("TargetDay").Value
                        End If
                        iTime = CShort(.Fields("TargetTime").Value)

                        ' Handle Time Zones
                        dbTime = GetServerTime()
                        localNow = Now
                        tzDiff = CShort(VB6VariantMethods.DateDiff6("h", localNow, dbTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                        tzDiff = CShort(DateDiff(DateInterval.Hour, localNow, dbTime))
                        iTime = iTime - tzDiff
                        If iTime < 0 Then iTime = iTime + 24
                        If iTime > 23 Then iTime = iTime - 24

                        ' cmbTOD positions equal the hour of day, 0 to 23, matching the order
                        ' LoadDateCombos uses.
                        cmbTOD.ListIndex = iTime
                        ' In view mode the lists show only this report's own locks and
                        ' destinations. Edit mode reloads them with every entry through
                        ' LoadDestAndLockLists.
                        ShowReportLocks(repID)
                        ShowReportDestinations(repID)
                        ShowReportNarcDaysNotice(repID)
                    End If
                End With
            End Using


        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills both lists with every lock and every destination for editing. Destinations carry
    ''' DestID in ItemData at the same index; locks carry only their names, so selection later
    ''' matches locks by name.
    ''' </summary>
    Private Sub LoadDestAndLockLists()
        Dim i As Integer = 0
        Dim rLock As ADORecordset
        Dim rDest As ADORecordset

        lstLocks.Clear()
        rLock = New ADORecordset

        rLock.Open("SELECT LockName FROM Locks ORDER BY LockName", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        With rLock
            Do While Not .EOF
                lstLocks.AddItem(.Fields("LockName").Value, i)
                i += 1
                .MoveNext()
            Loop
        End With
        rLock.Close()

        lstDestinations.Clear()
        rDest = New ADORecordset
        rDest.Open("SELECT DestID, DestName FROM Destination ORDER BY DestName", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        i = 0
        With rDest
            Do While Not .EOF
                lstDestinations.AddItem(rDest.Fields("DestName").Value, i)
                lstDestinations.ItemData(i) = rDest.Fields("DestID").Value
                i += 1
                .MoveNext()
            Loop
        End With
        rDest.Close()

    End Sub

    ''' <summary>
    ''' Selects, in the full lists loaded by LoadDestAndLockLists, the locks and destinations linked
    ''' to repId. It walks each list from last to first and calls Find from the first record for
    ''' every item; an EOF after Find means no match. For example, locks A, B, C with only B linked
    ''' selects index 1 alone.
    ''' </summary>
    Private Sub SelectReportDestsAndLocks(repId As Integer)
        Dim rst As ADORecordset
        Dim i As Integer

        Try
            rst = New ADORecordset
            rst.Open(String.Format("SELECT Lockname FROM Locks AS L, ReportLock AS RL WHERE RL.LockSN = L.LockSN AND RepID={0}", repId), db, ADOCursorTypeEnum.adOpenDynamic, ADOLockTypeEnum.adLockOptimistic)
            If Not rst.EOF Then
                i = lstLocks.ListCount
                Do While i > 0
                    ' Lock names are quoted in the Find criteria, so apostrophes are doubled, as
                    ' they are in the SQL statements.
                    rst.Find(String.Format("Lockname = '{0}'", CStr(lstLocks.List(i - 1)).Replace("'", "''")), 0, ADOSearchDirectionEnum.adSearchForward, CType(ADOBookmarkEnum.adBookmarkFirst, Object))
                    If Not rst.EOF Then
                        lstLocks.Selected(i - 1) = True
                    End If
                    i = i - 1
                Loop
            End If
            rst.Close()

            ' The same recordset object is reopened for destinations, which are matched by the
            ' DestID stored in ItemData rather than by name.
            rst.Open("SELECT DestID FROM ReportDestination WHERE RepID=" & repId, db, ADOCursorTypeEnum.adOpenDynamic, ADOLockTypeEnum.adLockOptimistic)
            If Not rst.EOF Then
                i = lstDestinations.ListCount
                Do While i > 0
                    rst.Find("DestID =" & lstDestinations.ItemData(i - 1), 0, ADOSearchDirectionEnum.adSearchForward, CType(ADOBookmarkEnum.adBookmarkFirst, Object))
                    If Not rst.EOF Then
                        lstDestinations.Selected(i - 1) = True
                    End If
                    i = i - 1
                Loop
            End If
            rst.Close()
            rst = Nothing

        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' A report with no ReportNarc row shows 5, the same default that ClearReportTab uses.
    ''' </summary>
    Private Sub ShowReportNarcDaysNotice(repID As Integer)
        Dim sql As String

        sql = String.Format("SELECT ExpirationNotice FROM ReportNarc WHERE RepID={0}", repID)

        Using rs = db.ExecuteQuery(sql)
            If Not rs.EOF Then
                spinDaysNotice.Value = CDec(rs.Fields("ExpirationNotice").Value)
            Else
                spinDaysNotice.Value = 5
            End If
        End Using
    End Sub

    Private Sub ShowReportLocks(repId As Integer)
        Dim sql As String

        lstLocks.Clear()

        sql = String.Format("SELECT LockName FROM ReportLock, Locks WHERE Locks.LockSN = ReportLock.LockSN AND RepID={0} ORDER BY LockName", repId)
        Using rs = db.ExecuteQuery(sql)
            Do Until rs.EOF
                lstLocks.AddItem(rs.Fields("LockName").Value, -1)
                rs.MoveNext()
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' AddItem with -1 appends, so the running counter i equals the new item's position in the
    ''' freshly cleared list. That keeps ItemData aligned with each DestName.
    ''' </summary>
    Private Sub ShowReportDestinations(repId As Integer)
        Dim sql As String
        Dim i As Integer

        lstDestinations.Clear()

        sql = String.Format("SELECT RD.DestID, DestName FROM ReportDestination as RD, Destination WHERE Destination.DestID=RD.DestID AND RepID={0} ORDER BY DestName", repId)
        Using rs = db.ExecuteQuery(sql)
            i = 0
            Do Until rs.EOF
                lstDestinations.AddItem(rs.Fields("DestName").Value, -1)
                lstDestinations.ItemData(i) = rs.Fields("DestID").Value
                i += 1
                rs.MoveNext()
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' Builds the combos so that positions match stored values: cmbDOW 0 to 6 are Sunday to
    ''' Saturday, cmbDOM index equals day minus 1, and cmbTOD's 24 entries run Midnight, 1 AM
    ''' through 11 AM, Noon, 1 PM through 11 PM. Items are appended, so a second call would
    ''' duplicate them.
    ''' </summary>
    Private Sub LoadDateCombos()
        Dim i As Short


        cmbDOW.AddItem("Sunday", -1)
        cmbDOW.AddItem("Monday", -1)
        cmbDOW.AddItem("Tuesday", -1)
        cmbDOW.AddItem("Wednesday", -1)
        cmbDOW.AddItem("Thursday", -1)
        cmbDOW.AddItem("Friday", -1)
        cmbDOW.AddItem("Saturday", -1)

        For i = 1 To 31
            cmbDOM.AddItem(CStr(i), -1)
        Next i

        cmbTOD.AddItem("Midnight", -1)
        For i = 1 To 11
            cmbTOD.AddItem(CStr(i) & " AM", -1)
        Next i
        cmbTOD.AddItem("Noon", -1)
        For i = 1 To 11
            cmbTOD.AddItem(CStr(i) & " PM", -1)
        Next i

    End Sub


    Private Sub chkTypeFormat_Click(ByRef Index As Short)
        _changeReport = True
    End Sub


    ''' <summary>
    ''' Schedule changes raise _resetNextStartTime as well as _changeReport, so they can be told
    ''' apart from other report edits.
    ''' </summary>
    Private Sub cmbDOM_Change() Handles cmbDOM.Change
        _resetNextStartTime = True
        _changeReport = True
    End Sub

    Private Sub cmbDOW_Change() Handles cmbDOW.Change
        _resetNextStartTime = True
        _changeReport = True
    End Sub

    ''' <summary>
    ''' Both flags are cleared after ShowReport, so anything raised while its controls were being
    ''' filled doesn't count as a user edit.
    ''' </summary>
    Private Sub cmbReportTitle_Click() Handles cmbReportTitle.Click
        txtReportTitle.Text = cmbReportTitle.Text
        ShowReport()
        _resetNextStartTime = False
        _changeReport = False

    End Sub

    ''' <summary>
    ''' enable True is edit mode: the details frame and lists are enabled, the title textbox and
    ''' Save/Cancel are shown, and the title combo and report buttons are hidden. False reverses
    ''' every one of these.
    ''' </summary>
    Private Sub EnableReport(Optional enable As Boolean = True)


        EnableMyFrame(Me, fraReportDetails, enable, True)
        fraLists.Enabled = enable

        fraReportButtons.Visible = Not enable
        cmdDest.Visible = Not enable
        txtReportTitle.Visible = enable
        cmbReportTitle.Visible = Not enable
        cmdCancel.Visible = enable
        cmdSave.Visible = enable

    End Sub

    ''' <summary>
    ''' The tab index chooses what to restore: 1 alerts, 2 technical, 3 reports. Each case reloads
    ''' the stored values, leaves edit mode and clears that tab's flags. Any other index only hides
    ''' Save and Cancel.
    ''' </summary>
    Private Sub CancelEdit(tab As Short)
        Select Case tab
            Case 1
                ShowMyAlertsObject(Me, _alertIs)
                EnableFrmAlerts(Me, False)
                _changeGlobal = False
            Case 2
                FillTechTab()
                EnableTech(False)
                _changeTechnical = False
            Case 3
                ' The combo still holds the title from before the edit, so the saved definition is
                ' reloaded and any typed rename is discarded.
                txtReportTitle.Text = cmbReportTitle.Text
                ShowReport()
                EnableReport(False)
                _changeReport = False
                _resetNextStartTime = False
        End Select

        cmdCancel.Visible = False
        cmdSave.Visible = False
    End Sub

    Private Sub cmbTOD_Change() Handles cmbTOD.Change
        _resetNextStartTime = True
        _changeReport = True

    End Sub

    ''' <summary>
    ''' _addReport makes SaveReportDef insert rather than update. Both lists are loaded in full with
    ''' nothing selected, and a warning appears when no destinations exist.
    ''' </summary>
    Private Sub cmdAddReport_Click() Handles cmdAddReport.Click
        _resetNextStartTime = True
        EnableReport(True)
        _addReport = True
        ClearReportTab()
        txtReportTitle.Text = ""
        LoadDestAndLockLists()
        If lstDestinations.ListCount = 0 Then
            ModalMsgInfo("Currently there are no destinations setup; " & vbCrLf & "use the eReport Destination Editor to add destinations")
        End If

        txtReportTitle.SetFocus()
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        CancelEdit(SSTab1.Tab)
    End Sub

    ''' <summary>
    ''' Opening the dashboard is blocked while any tab has an unsaved edit flag. Exceptions are
    ''' logged rather than shown to the user.
    ''' </summary>
    Private Sub cmdDashboard_Click() Handles cmdDashboard.Click
        Try
            If _changeTechnical Or _changeGlobal Or _changeReport Then
                ModalMsgInfo("You must save or cancel your edit of the current record.")
                MyBase.SetFocus()
            Else
                frmDashboard.ShowDialog(Me)
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, looks up the RepID by title and deletes the definition and its lock,
    ''' narc and destination rows. Reloading the combo then selects the first remaining report, or
    ''' clears the tab when none are left.
    ''' </summary>
    Private Sub cmdDeleteReport_Click() Handles cmdDeleteReport.Click
        Dim sql As String
        Dim rst As New ADORecordset


        If cmbReportTitle.Text = "" Then
            ModalMsgInfo("No report to delete.")
            Exit Sub
        End If

        If ModalYesNo("Sure to delete this report?") = DialogResult.Yes Then
            sql = String.Format("SELECT RepID FROM ReportDef WHERE RepTitle='{0}'", cmbReportTitle.Text.Replace("'", "''"))
            rst = db.ExecuteQuery(sql)
            With rst
                If Not .EOF Then
                    db.ExecuteSqlNonQuery("DELETE FROM ReportDef WHERE RepID=" & .Fields("RepID").Value)
                    db.ExecuteSqlNonQuery("DELETE FROM ReportLock WHERE RepID=" & .Fields("RepID").Value)
                    db.ExecuteSqlNonQuery("DELETE FROM ReportNarc WHERE RepID=" & .Fields("RepID").Value)
                    db.ExecuteSqlNonQuery("DELETE FROM ReportDestination WHERE RepID=" & .Fields("RepID").Value)
                    LoadCmbReportTitle()
                End If
            End With
            rst.Close()
        End If
        rst = Nothing
    End Sub


    ''' <summary>
    ''' Show(1) opens the destination editor modally. Afterwards the current report's destinations
    ''' are re-read using the RepID held in ItemData; a ListIndex of -1 means no report is selected
    ''' and skips the refresh.
    ''' </summary>
    Private Sub cmdDest_Click() Handles cmdDest.Click
        frmReportDestinations.Show(1)

        If cmbReportTitle.ListIndex >= 0 Then
            ShowReportDestinations(cmbReportTitle.ItemData(cmbReportTitle.ListIndex))
        End If
    End Sub

    ''' <summary>
    ''' The edit flag is raised on entry, so the dashboard is blocked even before any field changes.
    ''' </summary>
    Private Sub cmdEditGlobal_Click() Handles cmdEditGlobal.Click
        _changeGlobal = True
        EnableFrmAlerts(Me, True)
        cmdSave.Visible = True
        cmdCancel.Visible = True
    End Sub

    Private Sub cmdEditResponder_Click() Handles cmdEditResponder.Click
        EditRecipient()
    End Sub

    Private Sub cmdEditTech_Click() Handles cmdEditTech.Click
        _changeTechnical = True
        EnableTech(True)
        cmdSave.Visible = True
        cmdCancel.Visible = True
    End Sub

    ''' <summary>
    ''' With _addReport False, SaveReportDef updates the row whose title is still shown in the
    ''' combo, which lets the title be renamed. The lists are loaded in full, then this report's
    ''' entries are selected by RepID.
    ''' </summary>
    Private Sub cmdEditReport_Click() Handles cmdEditReport.Click
        If cmbReportTitle.Text = "" Then
            ModalMsgInfo("No report to edit.")
            Exit Sub
        End If

        _addReport = False
        EnableReport(True)

        LoadDestAndLockLists()
        SelectReportDestsAndLocks(cmbReportTitle.ItemData(cmbReportTitle.ListIndex))
    End Sub


    ''' <summary>
    ''' The definition is written first, then the lock, destination and narc rows, then the combo is
    ''' reloaded and the saved title selected by the possibly renamed text. Any failure is reported
    ''' and stops the remaining steps.
    ''' </summary>
    Private Sub SaveReport()
        Try
            txtReportTitle.Visible = False
            cmbReportTitle.Visible = True
            cmdSelectAll.Visible = False
            SaveReportDef()
            SaveReportLockDestNarc()
            LoadCmbReportTitle(txtReportTitle.Text)
        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Builds the encoding ShowReport parses: checked boxes 1 and 4 give "14". The frequency
    ''' decides which day combo supplies TargetDay, and other frequencies store 0.
    ''' </summary>
    Private Sub SaveReportDef()
        Dim repName As String = txtReportTitle.Text
        Dim repTypes As String = ""
        Dim sql As String = ""
        Dim includeAll As Short
        Dim repFreq As Short
        Dim repDay As Short
        Dim repHour As Short


        For i As Short = 0 To chktypeFormat.Count - 1
            If chktypeFormat.Item(i).Checked Then
                repTypes = repTypes & CStr(i)
            End If
        Next i

        If chkIncludeAll.Checked Then
            includeAll = 1
        Else
            includeAll = 0
        End If

        repFreq = GetSelectedOptionIndex(optFreq)
        If repFreq = 1 Then
            repDay = cmbDOW.ListIndex
        ElseIf repFreq = 2 Then
            repDay = cmbDOM.ListIndex
        Else
            repDay = 0
        End If
        repHour = cmbTOD.ListIndex

        ' The local hour is converted to server-clock hours, the reverse of ShowReport. For
        ' example, 9 AM with the server 3 hours ahead stores 12, and 22 + 3 = 25 wraps to 1.
        Dim dbTime As Date = GetServerTime()
        Dim localNow As Date = Now
        Dim tzDiff As Short = CShort(VB6VariantMethods.DateDiff6("h", localNow, dbTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
        repHour = repHour + tzDiff
        If repHour < 0 Then repHour = 24 + repHour
        If repHour > 23 Then repHour = repHour - 24

        If _addReport Then
            sql = "INSERT INTO ReportDef (RepTitle, RepTypesFormats, IncludeAll, RepFreq, TargetDay, TargetTime) " &
                "VALUES('" & repName.Replace("'", "''") & "','" & repTypes & "'," & CStr(includeAll) & "," & CStr(repFreq) &
                "," & CStr(repDay) & "," & CStr(repHour) & ")"
        Else
            ' The row is found by the old title in the combo, because the new title typed in
            ' txtReportTitle may differ from it.
            sql = "UPDATE ReportDef SET RepTitle='" & repName.Replace("'", "''") & "', RepTypesFormats='" & repTypes & "', IncludeAll=" & CStr(includeAll) & ", RepFreq=" & CStr(repFreq) & ", TargetDay=" & CStr(repDay) &
                ", TargetTime=" & CStr(repHour) & " WHERE RepTitle='" & cmbReportTitle.Text.Replace("'", "''") & "'"
        End If
        db.ExecuteSqlNonQuery(sql)
        SetReportDueDate(repName)

    End Sub

    ''' <summary>
    ''' Reads the database server's clock with GETDATE(), so that report hours can be shifted
    ''' between server time and local time.
    ''' </summary>
    Private Function GetServerTime() As Date
        Dim rst As New ADORecordset

        rst.Open("SELECT GETDATE() as dbTime", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
        GetServerTime = rst.Fields("dbTime").Value
        rst.Close()

    End Function

End Class
