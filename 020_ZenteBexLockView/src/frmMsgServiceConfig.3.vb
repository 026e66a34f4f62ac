' Runs the eReport, Technical Setup and Alerts tabs of the message-service form: it checks and
' saves report definitions with their lock, narc and destination rows, computes report due times,
' saves SMTP and TeleMessage providers, saves global alert settings and deletes responders. Click
' handlers only set the dirty flags _changeReport, _changeTechnical and _changeGlobal, and
' SaveEdit reads the flag for the current tab to choose validation and save. For eReports,
' SaveEdit sets _resetNextStartTime just before SaveReport and clears it after, so existing start
' times are rewritten only during that save. Every report query finds the ReportDef row by its
' title text, with single quotes doubled.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports IxlaLix.Helper
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Controllers
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Models.Jc
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Helpers

Partial Friend Class frmMsgServiceConfig
    Inherits DorteTia.VB6Library.VB6Form


    ''' <summary>
    ''' Syncs the child rows of the ReportDef row whose title is in txtReportTitle with the form's
    ''' selections; if no row has that title, nothing is written. Each new or reset start time is
    ''' one report period before RepDue, so the first run covers a full period: RepFreq 0 steps back
    ''' 1 day, 1 steps back 7 days, and any other value steps back 1 month.
    ''' </summary>
    Private Sub SaveReportLockDestNarc()
        Try
            Dim locksn As String = ""
            Dim nextStart As String = ""
            'edit an ereport- calc nextstarttime for any added locks or narcs
            Dim sql As String = "SELECT RepID, RepTypesFormats, RepFreq, RepDue FROM ReportDef " +
                                $"WHERE RepTitle='{Replace(txtReportTitle.Text, "'", "''")}'"
            Using rs As ADORecordset = db.ExecuteQuery(sql)
                If Not rs.EOF Then
                    Dim repID As String = rs.Fields!RepID.Value
                    ' Example: RepFreq 0 with RepDue at 08:00 on the 10th gives a nextStart of
                    ' 08:00 on the 9th.
                    If rs.Fields!RepFreq.Value = 0 Then
                        nextStart = SqlDb.DateToStringForDb(DateAdd(DateInterval.Day, -1, rs.Fields!RepDue.Value))
                    ElseIf rs.Fields!RepFreq.Value = 1 Then
                        nextStart = SqlDb.DateToStringForDb(DateAdd(DateInterval.Day, -7, rs.Fields!RepDue.Value))
                    Else
                        nextStart = SqlDb.DateToStringForDb(DateAdd(DateInterval.Month, -1, CDate(rs.Fields!RepDue.Value)))
                    End If

                    ' Walks the lock list from the last item to the first. A selected lock gets a
                    ' row if it has none, or gets its start times rewritten when
                    ' _resetNextStartTime is set. An unselected lock has its row deleted, which
                    ' does nothing if it never had one.
                    Dim idx As Integer = lstLocks.ListCount
                    Do While idx > 0
                        locksn = GetLsnFromName(lstLocks.List(idx - 1))
                        If lstLocks.Selected(idx - 1) Then
                            ' The count check keeps at most one ReportLock row per RepID and
                            ' LockSN pair.
                            If Utility.GetSqlScalar($"SELECT COUNT(RepID) FROM ReportLock WHERE RepID={repID} AND LockSN = '{locksn}'") = 0 Then
                                db.ExecuteSqlNonQuery(
                                    $"INSERT INTO ReportLock (RepID, LockSN, NextStartTimeAudit, NextStartTimeTemp) VALUES({repID},'{locksn}','{nextStart}','{nextStart}')")
                            ElseIf _resetNextStartTime Then
                                'rebuilding reportLock for this repid- so don't need to check for a narc lock
                                db.ExecuteSqlNonQuery(
                                    $"UPDATE ReportLock SET NextStartTimeAudit='{nextStart}', NextStartTimeTemp='{nextStart}'" +
                                    $" WHERE RepID={repID} AND LockSN = '{locksn}'")
                            End If
                        Else
                            db.ExecuteSqlNonQuery($"DELETE FROM ReportLock WHERE RepID = {repID} AND LockSN = '{locksn}'")
                        End If
                        idx -= 1
                    Loop

                    'now narcs-
                    If ReportHasNarcType(rs.Fields!RepTypesFormats.Value) Then
                        ' A report has at most one ReportNarc row, created only when
                        ' RepTypesFormats holds a narc type. ExpirationNotice comes from
                        ' spinDaysNotice.
                        If Utility.GetSqlScalar($"SELECT COUNT(RepID) FROM ReportNarc WHERE RepID={repID}") = 0 Then
                            db.ExecuteSqlNonQuery(
                                $"INSERT INTO ReportNarc (RepID, NextStartTimeUnusualUse, NextStartTimeUnaccountedFor, ExpirationNotice)" +
                                $" VALUES({repID},'{nextStart}','{nextStart}',{spinDaysNotice.Value})")
                        ElseIf _resetNextStartTime Then
                            db.ExecuteSqlNonQuery(
                                $"UPDATE ReportNarc SET NextStartTimeUnusualUse='{nextStart}', NextStartTimeUnaccountedFor='{nextStart}', ExpirationNotice={spinDaysNotice.Value}" +
                                $" WHERE RepID={repID}")
                        End If
                    Else
                        ' If the report no longer has a narc type, its narc row is removed.
                        db.ExecuteSqlNonQuery($"DELETE FROM ReportNarc WHERE RepID = {repID}")
                    End If

                    'now destinations
                    'start by deleting them all, then adding back only those selected
                    db.ExecuteSqlNonQuery($"DELETE FROM ReportDestination WHERE RepID={repID}")
                    ' Destinations keep no start times, so delete-all-then-reinsert loses nothing.
                    ' ItemData of each list entry holds its DestID.
                    idx = lstDestinations.ListCount
                    Do While idx > 0
                        If lstDestinations.Selected(idx - 1) Then
                            db.ExecuteSqlNonQuery(
                                $"INSERT INTO ReportDestination (RepID, DestID) VALUES({repID},{lstDestinations.ItemData(idx - 1)})")
                        End If
                        idx -= 1
                    Loop
                End If
            End Using
        Catch ex As Exception
            ' An error ends the sync part way through. This method opens no transaction, so
            ' statements that already ran are not undone here.
            ex.ModalMsgError()
        End Try
    End Sub

    ''' <summary>
    ''' Treats each character of RepTypesFormats as a digit; any digit above 3 marks a narc type.
    ''' Example: "013" gives False and "25" gives True. An empty string gives False, and a non-digit
    ''' character makes CInt throw, which reaches the caller's Catch.
    ''' </summary>
    Private Function ReportHasNarcType(ByVal str As String) As Boolean
        For Each chr As Char In str
            If CInt(chr.ToString()) > 3 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the next due time into RepDue. It uses the server clock (ServerNow) rather than the
    ''' local clock, plus TargetTime (an hour), RepFreq and TargetDay. Every branch builds a date
    ''' with no time part, and the hour is added at the end.
    ''' </summary>
    Private Sub SetReportDueDate(ByVal title As String)
        Try
            Dim strSQL As String
            Dim asOf As New ADORecordset
            Dim tm1 As Date
            Dim tm2 As Date
            Dim tmHrRep As Short
            Dim tmHrNow As Short
            Dim afterNow As Boolean
            Dim freq As Short
            Dim tmDayOrDOW As Short
            Dim dayFound As Short
            Dim gap As Short
            Dim maxDay As Short

            'Get values out of report
            strSQL = $"SELECT *, {SqlDb.TIMEFUNCTION} AS ServerNow FROM ReportDef WHERE RepTitle='{Replace(title, "'", "''")}'"
            asOf = db.ExecuteQuery(strSQL)
            If Not asOf.EOF Then
                ' DateValue drops the time, so tm1 is midnight of the server's current day.
                tm1 = DateValue(asOf.Fields!ServerNow.Value)               'todays date
                tmHrRep = asOf.Fields!TargetTime.Value                             'hour of report today
                tmHrNow = Hour(asOf.Fields!ServerNow.Value)                        ' hour of day now
                ' The test is inclusive. At 08:30 with TargetTime 8, afterNow is True and today's
                ' slot counts as already gone.
                afterNow = (tmHrNow >= tmHrRep)                                 'is report time after now
                freq = asOf.Fields!RepFreq.Value                         'freq code

                ' Daily: TargetTime 8, at 09:00 the report is due tomorrow at 08:00; at 07:00 it
                ' is due today at 08:00.
                If freq = 0 Then
                    'Daily
                    If afterNow Then
                        'add a day
                        tm2 = CDate(CStr(DateAdd6("d", 1, tm1)))
                    Else
                        'use today
                        tm2 = tm1
                    End If
                ElseIf freq = 1 Then
                    'Weekly
                    'get dow as short
                    dayFound = Weekday6(tm1, FirstDayOfWeek.Sunday)
                    tmDayOrDOW = asOf.Fields!TargetDay.Value + 1        'days are 0 thru 6 - make dow 1 thru 7
                    ' For weekly reports, gap is today minus target, the reverse of the monthly
                    ' formula below.
                    gap = CShort(dayFound - tmDayOrDOW)
                    If gap = 0 Then
                        'due today
                        If afterNow Then
                            'due next week- add 7 days
                            tm2 = CDate(CStr(DateAdd6("d", 7, tm1)))
                        Else
                            'due today
                            tm2 = tm1
                        End If
                    ElseIf gap > 0 Then
                        ' The target weekday is earlier in the week, so wrap forward. Example:
                        ' today is day 5 and the target is day 2, so gap 3 becomes 7 - 3 = 4 days
                        ' ahead.
                        gap = 7 - gap
                        tm2 = DateAdd6("d", gap, tm1)
                    Else
                        ' The target is later this week. Example: today is day 2 and the target is
                        ' day 6, so gap -4 becomes 4 days ahead.
                        gap = -1 * gap
                        tm2 = DateAdd6("d", gap, tm1)
                    End If
                Else
                    ' Monthly
                    tmDayOrDOW = CShort(DateAndTime.Day(tm1)) 'Day of month, 1 thru 31 (or 32 to represent last day of the month)
                    dayFound = asOf.Fields!TargetDay.Value + 1                              'TargetDay: sql 0 thru 31, convert to 1 thru 32
                    ' For monthly reports, gap is target minus today. A gap of 0 means today is
                    ' the target day.
                    gap = CShort(dayFound - tmDayOrDOW)
                    If gap = 0 Then
                        'due today
                        If afterNow Then
                            'due next month.  send to front of the day
                            'so any idiot check will treat this day(without time) as already past
                            tm2 = CDate(CStr(DateAdd6("m", 1, tm1)))
                        Else
                            'due today
                            tm2 = tm1
                        End If
                    ElseIf gap < 0 Then
                        ' The target day has passed this month, so step back to it and then
                        ' forward a month. Example: today is the 20th and the target is the 10th,
                        ' so gap -10 gives the 10th, then the 10th of next month.
                        tm2 = DateAdd6("m", 1, DateAdd6("d", gap, tm1))
                    Else
                        'gap > 0
                        maxDay =
                            DateAndTime.Day(DateSerial(Year(tm1), Month(tm1) + 1, 0)) 'Return last day of targetMonth (or this month, depending on how late you are for the reprt)
                        ' DateSerial with day 0 of the next month gives this month's last day. A
                        ' target past it is clamped to it. Example: in a 30-day month, today the
                        ' 25th and dayFound 32, gap becomes 30 - 25 = 5, giving the 30th.
                        If dayFound > maxDay Then gap = maxDay - tmDayOrDOW
                        ' Example: in a 30-day month, today the 30th, dayFound 32 and the hour
                        ' passed; the clamp made gap 0, so the due date is the last day of next
                        ' month.
                        If gap = 0 AndAlso afterNow Then
                            ' Clamped to today and the hour has passed, so use the target day of
                            ' next month, again clamped to that month's last day.
                            tm2 = DateSerial(Year(tm1), Month(tm1) + 1, Math.Min(dayFound, DateAndTime.Day(DateSerial(Year(tm1), Month(tm1) + 2, 0))))
                        Else
                            tm2 = DateAdd6("d", gap, tm1)
                        End If
                    End If
                End If
                ' Adds the target hour to the midnight date, giving the final due timestamp.
                tm2 = DateAdd6("h", tmHrRep, tm2)

                db.ExecuteSqlNonQuery("UPDATE ReportDef SET RepDue='" + SqlDb.DateToStringForDb(tm2) + "' WHERE RepTitle='" + Replace(title, "'", "''") + "'")
            End If
            ' The recordset is closed on both the found and not-found paths.
            asOf.Close()
            asOf = Nothing
        Catch ex As Exception
            ex.ModalMsgError()
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only for an empty title or a title that another report already uses. Missing
    ''' types, destinations or locks only produce a warning, and the report is still saved.
    ''' </summary>
    Private Function ValidateReport() As Boolean
        If txtReportTitle.Text = "" Then
            FormHelper.ModalMsgError("Please enter a title for this report.")
            Return False
        End If
        ' When editing and the title is unchanged, the only match is the report itself, so the
        ' duplicate check is skipped.
        If _addReport Or
           (Not _addReport And txtReportTitle.Text <> cmbReportTitle.Text) Then
            'explanation of ternary above-
            '1- first clause: if adding, no need to look for the report name in the db.
            '2- second clause: if editing, and you didn't change the report name, then the name in the 
            ' db is the one you're editing. If you DID change the name, look for the existence of the name
            ' in the db.
            If Utility.GetSqlScalar($"SELECT COUNT(RepTitle) FROM ReportDef WHERE RepTitle='{Replace(txtReportTitle.Text, "'", "''")}'") > 0 Then
                FormHelper.ModalMsgError("Please change the report title.")
                Return False
            End If
        End If

        Dim msg As String = ""
        Dim cntTyp As Integer = 0
        Dim cntNarcTyp As Integer = 0
        Dim cntChk As Integer = 0
        ' Checkboxes 0 to 3 are report types that need locks; index 4 and above are narc types.
        ' This is the same split at 3 as in ReportHasNarcType.
        Do While cntChk < chktypeFormat.Count
            If CType(chktypeFormat.Item(cntChk), CheckBox).Checked Then
                If cntChk < 4 Then
                    cntTyp += 1
                Else
                    cntNarcTyp += 1
                End If
            End If
            cntChk += 1
        Loop
        If cntTyp + cntNarcTyp = 0 Then
            msg = "Report Type"
        End If

        Dim nDest As Integer = lstDestinations.SelCount
        If nDest = 0 Then
            If msg = "" Then
                'if already telling someone they need to select a report type, don't tell them they also need to do a destination.
                'the report won't run unless they fix the reportType and select a destination, but telling them twice is
                'confusing.
                msg = "Destination"
            Else
                '15 sep 2020 - msg changed.  Use " or " for testing, change to " and " in the actual msg
                'also, we do NOT need to mention the destination dependency on reportType. If they have no report type, we've
                'already told them they don't have a report type; telling them again that the lack of a report type will prevent
                'the lack of a destination seems like overkill
                msg += " or Destination"
            End If
        End If

        Dim nlk As Integer = lstLocks.SelCount
        ' A missing lock matters only when a lock-based type is checked, because narc reports need
        ' no lock.
        If nlk = 0 AndAlso cntTyp > 0 Then
            '15 sep 2020 - changed the condition to only look for msg="".  If They have one but not the other
            'that's fine.
            If msg = "" Then
                msg = "Lock"
            Else
                msg += " or Lock"
            End If
        End If

        Dim msgCaption As String
        Dim msgText As String
        Dim msgIcon As MessageBoxIcon
        ' Example: with no type and no destination, msg is "Report Type or Destination", so the
        ' caption uses "or" and the second phrase reads "Report Type and Destination".
        If nDest = 0 OrElse cntTyp + cntNarcTyp = 0 OrElse (cntNarcTyp = 0 AndAlso cntTyp > 0 AndAlso nlk = 0) Then
            Dim msgAdd As String = StrHelper.Replace(msg, " or ", " and ")
            msgCaption = "Warning- No " + msg + " Selected"
            msgText = String.Format("This eReport will be saved- BUT...{1}You have not selected a {0} for this report; {1}without at least one {2} selected, a report will not not be generated.", msg, vbCrLf, msgAdd)
            msgIcon = MessageBoxIcon.Exclamation
        ElseIf cntNarcTyp > 0 AndAlso cntTyp > 0 AndAlso nlk = 0 Then
            msgCaption = "Warning- No Locks Selected"
            msgText = String.Format("This eReport will be saved- BUT...{0}You have not selected a Lock for this report; {0}unless you select at least one Lock, only the Narc reports will be generated.", vbCrLf)
            msgIcon = MessageBoxIcon.Exclamation
        Else
            ' Each checked lock type runs once per selected lock, and each narc type runs once.
            ' Example: 3 locks, 2 lock types and 1 narc type give 7 reports, and with 2
            ' destinations 14 documents. With only narc types and no locks, the count is just
            ' cntNarcTyp.
            Dim nrep As Integer = (nlk * cntTyp) + cntNarcTyp
            Dim ndoc As Integer = nrep * nDest
            msgCaption = "eReport Summary"
            msgText = String.Format("This eReport will create {0} different reports.{1}{1}These reports will be sent to {2} destinations.{1}{1}A total of {3} documents will be distributed.", nrep, vbCrLf, nDest, ndoc)
            msgIcon = MessageBoxIcon.Information
        End If
        ' Every branch above sets msgText, so a message box is always shown.
        If Not String.IsNullOrWhiteSpace(msgText) Then
            MessageBox.Show(msgText, msgCaption, MessageBoxButtons.OK, msgIcon)
        End If
        Return True
    End Function


    Private Sub cmdEFIConfiguration_Click() Handles cmdEFIConfiguration.Click
        frmConfigEFI.Show(1, Nothing)
    End Sub

    ''' <summary>
    ''' Changing the selection marks the report dirty, so SaveEdit validates and saves it.
    ''' </summary>
    Private Sub lstDestinations_Click() Handles lstDestinations.Click
        _changeReport = True
    End Sub

    Private Sub lstLocks_Click() Handles lstLocks.Click
        _changeReport = True
    End Sub

    ''' <summary>
    ''' idx 1 shows the day-of-week controls, idx 2 shows the day-of-month controls, and any other
    ''' value leaves both hidden. A new frequency also sets _resetNextStartTime so stored start
    ''' times get rewritten.
    ''' </summary>
    Private Sub optFreq_Click(ByRef idx As Short)
        _resetNextStartTime = True
        _changeReport = True

        cmbDOW.Visible = False
        lblDOW.Visible = False
        cmbDOM.Visible = False
        lblDOM.Visible = False

        If idx = 1 Then
            cmbDOW.Visible = True
            lblDOW.Visible = True
        ElseIf idx = 2 Then
            cmbDOM.Visible = True
            lblDOM.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles the whole list based on the first item: if it is selected, all are cleared,
    ''' otherwise all are selected. A mixed selection becomes uniform.
    ''' </summary>
    Private Sub cmdSelectAll_Click() Handles cmdSelectAll.Click
        _changeReport = True
        Dim i As Integer = lstLocks.ListCount
        If i > 0 Then
            Dim s As Boolean
            If lstLocks.Selected(0) Then
                s = False
            Else
                s = True
            End If
            Do While i > 0
                lstLocks.Selected(i - 1) = s
                i -= 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Any change to the SMTP combos marks the technical tab dirty for SaveEdit.
    ''' </summary>
    Private Sub cmbSmtpAuthMethod_Click() Handles cmbSmtpAuthMethod.Click
        _changeTechnical = True
    End Sub

    Private Sub cmbSmtpEncryption_Click() Handles cmbSmtpEncryption.Click
        _changeTechnical = True
    End Sub


    Private Sub cmbSmtpTimeout_Click() Handles cmbSmtpTimeout.Click
        _changeTechnical = True
    End Sub

    Private Sub cmdAddResponder_Click() Handles cmdAddResponder.Click
        AddRecipient()
    End Sub

    ''' <summary>
    ''' Returns from the advanced SMTP frame to the main server frame; cmdAdv_Click does the
    ''' opposite swap.
    ''' </summary>
    Private Sub cmdAdvOK_Click() Handles cmdAdvOK.Click
        fraServerAdvanced.Visible = False
        fraServer.Visible = True
    End Sub

    Private Sub cmdAssign_Click() Handles cmdAssign.Click
        ' Tag is set before the dialog opens so the recipient form can read the requested mode.
        frmMsgRecipConfig.Tag = "Assign"
        frmMsgRecipConfig.ShowDialog(frmMain)
    End Sub

    Private Sub cmdExit_Click() Handles cmdExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Validation failures are raised as exceptions so they share the Catch that shows the message.
    ''' </summary>
    Private Sub cmdDeleteResponder_Click() Handles cmdDeleteResponder.Click
        Try
            If lstRecipients.ListIndex < 0 Then
                Throw New Exception("Please select a responder to delete")
            Else
                ' The LockView App responder cannot be deleted here; chkLVR_Click turns it on and
                ' off through the Deleted flag.
                If Strings.Left(lstRecipients.Text, 12) = "LockView App" Then
                    Throw New Exception("You cannot delete the LockView App as a responder." +
                                        $"{vbNewLine}{vbNewLine}If you wish to disable the LockView App as a responder" +
                                        $"{vbNewLine}uncheck 'Set LockView as Responder' below.")
                Else
                    If FormHelper.ModalYesNo("Are you sure you want to delete the selected responder?") = DialogResult.Yes Then
                        Dim idRec As Integer = lstRecipients.ItemData(lstRecipients.ListIndex)
                        'ready to delete
                        db.ExecuteSqlNonQuery("DELETE FROM LockRecip WHERE RecipID=" & idRec)
                        db.ExecuteSqlNonQuery($"DELETE FROM Recipients WHERE RecipID={idRec} AND NOT EXISTS(SELECT RecipID FROM NotifiedRecipDevice WHERE RecipID={idRec})") ' Mark recipient as deleted/ inactive
                        db.ExecuteSqlNonQuery($"DELETE FROM RecipDevice WHERE RecipID={idRec} AND NOT EXISTS(SELECT RecipID FROM Recipients WHERE RecipID={idRec})") 'Mark device(s) as deleted/ inactive
                        db.ExecuteSqlNonQuery("UPDATE Recipients SET Deleted=1 WHERE RecipID=" & idRec)
                        db.ExecuteSqlNonQuery("UPDATE RecipDevice SET DeviceActive=0 WHERE RecipID=" & idRec)
                        RefreshRecipList()
                    End If
                End If
            End If
        Catch ex As Exception
            ex.Message.ModalMsgError()
        End Try
    End Sub

    Private Sub cmdSave_Click() Handles cmdSave.Click
        SaveEdit(SSTab1.Tab)
    End Sub

    ''' <summary>
    ''' Save and Cancel are hidden first and shown again only when validation fails on tab 2 or 3.
    ''' </summary>
    Private Sub SaveEdit(ByVal tab As Short)

        cmdCancel.Visible = False
        cmdSave.Visible = False
        Select Case tab
            Case 1 'global alerts
                ' On Alerts, unlike eReports, an unconfigured technical setup stops the save.
                If _changeGlobal And Not _techConfigured Then
                    FormHelper.ModalMsgInfo("The Technical Setup screen must be completed to " + vbNewLine + "enable the Alerts feature.")
                    Return
                ElseIf _changeGlobal Then
                    If ValidateGlobal() Then
                        SaveGlobalAlert()
                        EnableFrmAlerts(Me, False)
                        _changeGlobal = False
                    End If
                End If
            Case 2 'technical setup
                If _changeTechnical Then
                    If ValidateSmtp() Then
                        SaveTechnical()
                        EnableTech(False)
                        _changeTechnical = False
                    Else
                        cmdCancel.Visible = True
                        cmdSave.Visible = True
                    End If
                End If
            Case 3 'ereports
                ' On eReports the warning is informational, and the save still goes ahead.
                If _changeReport And Not _techConfigured Then
                    FormHelper.ModalMsgInfo("FYI - The Technical Setup screen must be completed before" + vbNewLine + "eReports will function.")
                End If
                If _changeReport Then
                    If ValidateReport() Then
                        ' _resetNextStartTime is True only while SaveReport runs, so every save of
                        ' a changed report recomputes start times.
                        _resetNextStartTime = True
                        SaveReport()
                        EnableReport(False)
                        _changeReport = False
                        _resetNextStartTime = False
                    Else
                        cmdCancel.Visible = True
                        cmdSave.Visible = True
                    End If
                Else
                    'changed a destination (which is NOT a reportDef field), but not the other fields in reportDef.
                    'Or haven't changed anything
                    EnableReport(False)
                    ' Nothing in ReportDef was changed, so the form just leaves edit mode and
                    ' clears the reset flag.
                    _resetNextStartTime = False
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Checks the three escalation rows. Val returns 0 for blank or non-numeric text, so those are
    ''' rejected as zero too.
    ''' </summary>
    Private Function ValidateGlobal() As Boolean
        Dim msg As String = ""
        '     NEED to test value of alert escalation values to ensure none are zero
        For i As Short = 0 To 2
            If (Val(txtAlertRepeatTimes(i).Text) = 0) Or (Val(txtAlertRepeatMins(i).Text) = 0) Then
                msg = "You cannot enter zero in an Alert Escalation field."
            End If
        Next
        If msg <> "" Then
            FormHelper.ModalMsgError(msg + " Settings not saved.")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' SMTP fields are checked only when optEmailSvc(1) is chosen. All errors are collected and
    ''' shown together in one message, one per line.
    ''' </summary>
    Private Function ValidateSmtp() As Boolean
        Dim errList As New List(Of String)

        'Port
        If (optEmailSvc(1).Value = True) Then
            ' A blank port gives Val 0 and fails the range check.
            If Val(txtSmtpPort.Text) > 65535 Or Val(txtSmtpPort.Text) < 1 Then
                errList.Add("Valid port numbers run from 1 to 65535.")
            End If

            If ValidationHelper.IsValidEmail(txtFromAddress.Text) = False Then
                errList.Add($"{txtFromAddress.Text} is not a valid email address.")
            End If

            If (chkSMTPReqAuth.Checked) Then
                'username
                If txtSmtpUserName.Text = "" Then
                    errList.Add("You cannot leave the user name blank.")
                End If

                'password
                If txtSmtpPassword.Text = "" Then
                    errList.Add("You cannot leave the password blank.")
                End If
            End If

            ' Host
            If txtSmtpHost.Text = "" Then
                errList.Add("You cannot leave the SMTP Host blank.")
            End If
        End If

        If errList.Count > 0 Then
            FormHelper.ModalMsgError(String.Join(Environment.NewLine, errList))
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' _techConfigured ends True if TeleMessage or SMTP is set up, and False if neither is.
    ''' TeleMessage is turned off unless both its login name and password are filled in.
    ''' </summary>
    Private Sub SaveTechnical()
        Try


            'TELEMessage
            _techConfigured = False
            If txtLoginName.Text <> "" And txtLoginPW.Text <> "" Then
                Dim svcProv As New ServiceProvider() With {.ProviderName = "TeleMessage", .ProviderType = "SMS", .LoginName = txtLoginName.Text, .LoginPW = encodeString(txtLoginPW.Text), .MiscObj = "", .URL = txtURL.Text}
                NotifierController.ServiceProviderUpsert(svcProv)
                _techConfigured = True
            Else
                NotifierController.ServiceProviderTurnOff("TeleMessage")
            End If

            'Email
            If optEmailSvc(1).Value = True Then
                ' Login fields stay blank unless authentication is checked. ShowSmtpSettings
                ' relies on this, treating a non-empty LoginName as meaning authentication is
                ' required.
                Dim svcProv As New ServiceProvider() With {.ProviderName = "SMTP Server", .ProviderType = "SMTP", .LoginName = "", .LoginPW = "", .MiscObj = MakeSmtpObjectString, .URL = ""}

                If chkSMTPReqAuth.Checked Then
                    svcProv.LoginName = txtSmtpUserName.Text
                    ' The password is stored through encodeString; ShowSmtpSettings reverses it
                    ' with decodeString.
                    svcProv.LoginPW = encodeString(txtSmtpPassword.Text)
                End If
                NotifierController.ServiceProviderUpsert(svcProv)
                _techConfigured = True
            Else
                NotifierController.ServiceProviderTurnOff("SMTP Server")

            End If
        Catch ex As Exception
            ex.ModalMsgError()
        End Try
    End Sub

    ''' <summary>
    ''' Serializes the SMTP settings into the MiscObj string. The timeout is taken from ItemData of
    ''' the selected combo entry, not from its text.
    ''' </summary>
    Private Function MakeSmtpObjectString() As String
        Dim smtpSet As New SmtpObject() With {.FromName = txtFromName.Text, .FromAddress = txtFromAddress.Text, .SmtpHost = txtSmtpHost.Text, .SmtpPort = txtSmtpPort.Text, .EncryptType = cmbSmtpEncryption.Text, .AuthMethod = cmbSmtpAuthMethod.Text, .TimeOut = cmbSmtpTimeout.ItemData(cmbSmtpTimeout.ListIndex)}
        Return smtpSet.JcTo().dumpString
    End Function

    ''' <summary>
    ''' Fills the SMTP controls from a provider row: LoginName and the decoded password from the
    ''' columns, everything else from the SmtpObject built from MiscObj.
    ''' </summary>
    Private Sub ShowSmtpSettings(ByVal rs As ADORecordset)

        'decode smtpObj and apply values to text boxes
        Dim SmtpObj As New SmtpObject(rs.Fields("MiscObj"))
        'remember set the name row in the Provider table to "SMTP Server" it must = "SMTP Server" 

        'LoginName, LoginPW
        txtSmtpUserName.Text = rs.Fields!LoginName.Value
        If txtSmtpUserName.Text <> "" Then
            txtSmtpPassword.Text = decodeString(rs.Fields!LoginPW.Value)
            chkSMTPReqAuth.Checked = True
        Else
            txtSmtpPassword.Text = ""
            chkSMTPReqAuth.Checked = False
        End If


        'Rest of Smtp
        txtFromName.Text = SmtpObj.FromName
        txtFromAddress.Text = SmtpObj.FromAddress
        txtSmtpHost.Text = SmtpObj.SmtpHost
        txtSmtpPort.Text = SmtpObj.SmtpPort
        cmbSmtpTimeout.ListIndex = GetTimeoutIndex(SmtpObj.TimeOut)
        cmbSmtpEncryption.Text = SmtpObj.EncryptType
        cmbSmtpAuthMethod.Text = SmtpObj.AuthMethod
    End Sub

    ''' <summary>
    ''' Maps stored seconds to a timeout combo index: 60, 120, 300 and 600 give 1 to 4, and any
    ''' other value gives 0.
    ''' </summary>
    Private Function GetTimeoutIndex(ByVal seconds As Short) As Integer
        Select Case seconds
            Case 60
                Return 1
            Case 120
                Return 2
            Case 300
                Return 3
            Case 600
                Return 4
        End Select

        Return 0
    End Function

    ''' <summary>
    ''' The query string is not interpolated, so the braces and %1 are passed as literal text.
    ''' Errors are logged rather than shown.
    ''' </summary>
    Private Sub UpdateGlobalAlertLocks()
        Try
            ' Get the Array of Locks affected (real time) (We use a real time array because we WILL remove a lock as soon as we get it set.)
            SetUpdateTimeOfAffectedLockSNs("SELECT LockSN FROM Locks WHERE CHARINDEX('{Global=%1}',jcObject) > 0")
        Catch ex As Exception
            LogThisIDE(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds _alertToBe from the form and drops BattAlertArmed before comparing, so that entry
    ''' never affects the diff and is never stored. Settings are saved and locks updated only when
    ''' jcDiff finds a difference from _alertIs. The clone then becomes the new baseline.
    ''' </summary>
    Private Sub SaveGlobalAlert()
        Try
            'Compare our new alert object to our old one to see if anything needs to be initialized
            Dim jcUpd As New lvupdate.clsUpdate
            UpdateMyAlertsObject(Me, _alertToBe)
            _alertToBe.qi("Alerts").removeName("BattAlertArmed")
            If jcUpd.jcDiff(_alertToBe, _alertIs, 3) IsNot Nothing Then
                SettingsHelper.DbSet("GlobalAlert", _alertToBe.dumpString())
                _alertIs = _alertToBe.clone()

                UpdateGlobalAlertLocks()
            End If

        Catch ex As Exception
            ex.ModalMsgError()
        End Try
    End Sub

    ''' <summary>
    ''' Clicks are ignored until _activated is set. A checked box writes Deleted=0 to make the
    ''' LockView App an active responder, and an unchecked box writes 1.
    ''' </summary>
    Private Sub chkLVR_Click() Handles chkLVR.Click
        If Not _activated Then Exit Sub
        Dim val As String = If(chkLVR.Checked, "0", "1")
        db.ExecuteSqlNonQuery($"UPDATE Recipients SET Deleted={val} WHERE RecipName='LockView App'")
        RefreshRecipList()
    End Sub

    Private Sub cmdAdv_Click() Handles cmdAdv.Click
        fraServer.Visible = False
        fraServerAdvanced.Visible = True
    End Sub

End Class
