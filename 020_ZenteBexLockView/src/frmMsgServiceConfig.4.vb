' Sets up the notification service from one form: the alert thresholds, the responders and their
' devices, the outgoing-message provider settings and the reports. FormLoad loads the global alert
' set into _alertToBe and keeps a clone in _alertIs. It also fills the responder list and the
' provider fields. Form_Activate does its one-time setup only while _activated is False: it clears
' the change flags that loading raised and picks the starting tab. Edits set one of three flags
' (_changeTechnical, _changeGlobal, _changeReport), which the tab-switch and unload handlers check
' before the user may leave. The responder test writes its rows under the fixed recipient ID
' 999999999, so later tests can find and delete them.
Option Strict Off
Option Explicit On

Imports DorteTia.VB6Library
Imports DorteTia.VBPowerPack
Imports DorteTia.LightODBC
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate
Imports ZenteBex.LockView.Helpers.FormHelper

Partial Friend Class frmMsgServiceConfig
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Baseline alert set, replaced in FormLoad by a clone of _alertToBe; it is compared with
    ''' _alertToBe to decide whether anything needs saving.
    ''' </summary>
    Private _alertIs As jCollection = New jCollection
    ''' <summary>
    ''' Working alert set that edits go into. FormLoad replaces it with the global alerts object,
    ''' and Form_Activate shows it on the form.
    ''' </summary>
    Private _alertToBe As jCollection = New jCollection
    ''' <summary>
    ''' Tooltip helper that FormLoad creates and Form_Unload releases.
    ''' </summary>
    Private _tooltip As New cTooltip

    ' our process for changing alert parameters: 1) user changes parameter on form and
    '                                            we save it in _alertToBe collection 
    '                                           2) _alertToBe and _alertIs collections are compared when user clicks Ok
    '                                           3) If they are different, we copy _alertToBe into _alertIs and save
    '                                              _alertIs to database
    '
    ' reset NextStartTime if smtp settings change; we reset the next start time for the
    ' message svc because the time may have passed under the prior config but the new
    ' config may permit teh message to send

    Shared Sub New()
        ' Runs once per type, before any instance exists, so the VB6 support library is ready
        ' before InitializeComponents touches its controls.
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponents()
    End Sub

#Region " Squelch alert stuff "
    '--------------------------------------------------------------------------------------
    ' procedure : cmdSquelch_Click
    ' purpose   : displays a list of active MsgSvc alerts and allows user to
    '             squelch alert repeats for those on the list
    '--------------------------------------------------------------------------------------
    Private Sub cmdSquelch_Click() Handles cmdSquelch.Click
        ' A notification is counted as an active alert when its Status begins with REPEAT. With
        ' none, nothing can be squelched, so the dialog is not opened.
        If Utility.GetSqlScalar("SELECT COUNT(*) FROM Notifications WHERE Status LIKE 'REPEAT%'") = 0 Then
            ModalMsgInfo("There are no alerts taking place at this time")
            Exit Sub
        End If

        ' The argument 1 shows the alert list modally, so this handler waits until the user closes
        ' it.
        frmActiveAlerts.Show(1)
    End Sub

#End Region

#Region " Responder test stuff "
    '--------------------------------------------------------------------------------------
    ' procedure : cmdTestDevice_Click
    ' purpose   : generates a test alert
    '--------------------------------------------------------------------------------------
    Private Sub cmdTestDevice_Click() Handles cmdTestDevice.Click
        ' Every failure in the test, including a non-digit in the returned selection that makes
        ' CShort throw, ends in the Catch below as an error box.
        Try
            Dim recipID As Integer
            Dim devIdx As Short
            Dim devType As String = ""
            Dim deviceNumber As String = ""
            Dim subj As String = ""
            Dim bod As String = ""
            Dim sSql As String = ""
            Dim rs As New ADORecordset

            ' ItemData can only be read for a selected row, so an index of -1 stops the test here.
            If lstRecipients.ListIndex < 0 Then
                ModalMsgInfo("Please select a responder for the test message.")
                Exit Sub
            End If

            ' verify that recipient is not LockView App
            If Strings.Left(lstRecipients.Text, 12) = "LockView App" Then
                ' List rows begin with the recipient name (see RefreshRecipList), so checking the
                ' first 12 characters of the row text picks out the app responder row.
                ModalMsgInfo("The responder test does not apply to LockView App.")
                Exit Sub
            End If

            ' verify that another test is not currently running 
            sSql = String.Format("SELECT * FROM RecipDevice WHERE RecipID={0}", "999999999")
            ' Any device row under the test ID means an earlier test has not been cleaned up yet.
            rs = db.ExecuteQuery(sSql)
            If Not rs.EOF() Then
                If ModalYesNo("You cannot start this test while another test notification is pending." & ControlChars.CrLf _
                              & ControlChars.CrLf _
                              & "Do you want to abort the prior test and run this one?" & ControlChars.CrLf _
                              & ControlChars.CrLf _
                              & "FYI, prior test should be completed within the next 20 seconds.") = DialogResult.Yes Then
                    ' get rid of all pending notifications and any devices created for them
                    db.ExecuteSqlNonQuery(String.Format("DELETE FROM Notifications WHERE StatusID={0}", "999999999"))
                    ' The three deletes clear the test notification, the copied device rows, and
                    ' the notified-device rows with status '100', all under the same test ID.
                    db.ExecuteSqlNonQuery(String.Format("DELETE FROM RecipDevice WHERE RecipID={0}", "999999999"))
                    db.ExecuteSqlNonQuery(String.Format("DELETE FROM NotifiedRecipDevice WHERE RecipID={0} AND Msg_Response_STATUS='100'", "999999999"))
                Else
                    ' The recordset is closed on this early exit as well, because the Close after
                    ' the If is skipped here.
                    rs.Close()
                    Exit Sub
                End If
            End If
            rs.Close()

            ' get real recip ID
            recipID = lstRecipients.ItemData(lstRecipients.ListIndex)

            ' get alert selections
            '       bale out if canx button
            '       populate device type list for responder test message
            frmRouteTestMsg.Tag = recipID
            ' The route dialog is modal and receives the recipient ID in its Tag. Only after it
            ' closes is this form's Tag read as the result.
            frmRouteTestMsg.Show(1)
            ' A Tag of "CANX" aborts the test. Any other value is read one character at a time,
            ' with each character taken as a device-type index.
            If Me.Tag = "CANX" Then
                ModalMsgInfo("Test canceled.")
            Else
                ' create notification object
                subj = "This is a Test"
                bod = "This message was sent as a test of the LockView Notification System."
                ' The notification row is written first with RepeatTime a day ahead. It is moved
                ' to the current time only after the device copies exist (below).
                sSql = String.Format("INSERT INTO Notifications (StatusID, FirstSent, Subject, Body, RepeatTime, Status) VALUES({0}, GETDATE(), '{1}', '{2}', GETDATE()+1, 'REPEATL1T0M0L2T0M0L3T1M5')", "999999999", subj, bod)
                db.ExecuteSqlNonQuery(sSql)

                ' create responder object
                For devIdx = 1 To Len6(Me.Tag)
                    ' Example: a Tag of "13" gives two passes, mapping index 1 and then index 3 to
                    ' device types through GetDevTypeFromIdx.
                    devType = GetDevTypeFromIdx(CShort(Mid$(CStr(Me.Tag), devIdx, 1)))

                    ' if responder does not have a device number that matches device type then skip
                    sSql = "SELECT * FROM RecipDevice WHERE RecipID=" & recipID & " AND DeviceType='" & devType.Replace("'", "''") & "'"
                    ' Quotes in the device type are doubled before the SQL is built. Only the
                    ' first matching device of that type is copied.
                    rs = db.ExecuteQuery(sSql)
                    If Not rs.EOF() Then
                        deviceNumber = CStr(rs.Fields.Item("DeviceNumber").Value())
                        ' The chosen responder's device number is copied under the test ID, so the
                        ' test message goes to the real device without touching the responder's
                        ' own rows.
                        sSql = String.Format("INSERT INTO RecipDevice (RecipID, DeviceType, DeviceNumber, DeviceActive) VALUES({0},'{1}','{2}',1)", "999999999", devType.Replace("'", "''"), deviceNumber.Replace("'", "''"))
                        db.ExecuteSqlNonQuery(sSql)
                    End If
                    rs.Close()
                Next devIdx

                ' have to update time as Rst strips away the hrs, mins and secs
                sSql = String.Format("UPDATE Notifications SET RepeatTime = GETDATE() WHERE StatusID={0}", "999999999")
                ' This runs after the loop, so RepeatTime becomes the current time only once every
                ' device copy is in place.
                db.ExecuteSqlNonQuery(sSql)

            End If

            rs = Nothing
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub
#End Region

#Region " Form load and tab change stuff "

    ''' <summary>
    ''' Reads every ServiceProviders row, so the last matching row decides the fields. The email
    ''' option starts at index 0 and moves to 1 only when an "SMTP Server" row exists.
    ''' </summary>
    Private Sub FillTechTab()
        Try
            Dim rs = New ADORecordset

            rs.Open("SELECT * FROM ServiceProviders", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
            optEmailSvc(0).Value = True

            While rs.EOF() = False
                If rs.Fields.Item("ProviderName").Value = "TeleMessage" Then
                    txtURL.Text = CStr(rs.Fields.Item("URL").Value)
                    txtLoginName.Text = CStr(rs.Fields.Item("LoginName").Value)
                    ' The stored login password is encoded and is decoded with decodeString before
                    ' it is shown.
                    txtLoginPW.Text = decodeString(CStr(rs.Fields.Item("LoginPW").Value))
                    ' Set when either the named provider row or the "SMTP Server" row is found.
                    _techConfigured = True
                End If
                If Strings.Left(CStr(rs.Fields.Item("ProviderName").Value), 4) = "SMTP" Then
                    ' Any provider whose name starts with "SMTP" fills the SMTP fields, even when
                    ' it does not switch the option to SMTP.
                    ShowSmtpSettings(rs)
                    If rs.Fields.Item("ProviderName").Value = "SMTP Server" Then
                        optEmailSvc(1).Value = True
                        _techConfigured = True
                    End If
                End If

                rs.MoveNext()
            End While
            rs.Close()

        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    Private Function TabSwitchResponse() As Integer
        ' Returns the raw Yes/No/Cancel choice. SSTab1_Click maps Yes to save, No to discard and
        ' anything else to staying on the old tab.
        Return ModalYesNoCancel("You have not saved your changes." & ControlChars.CrLf _
                                & "Yes - Save and switch tabs." & ControlChars.CrLf _
                                & "No - Lose changes and switch tabs." & ControlChars.CrLf _
                                & "Cancel - Do not switch tabs.")

    End Function

    Private Sub SSTab1_Click(ByRef prevTab As Short) Handles SSTab1.Click
        ' Static guard that survives between calls. It ignores Click events raised while this
        ' handler is running, such as one that setting SSTab1.Tab may raise.
        Static inTabClick As Boolean

        ' Clicks before the first Form_Activate, when tabs are set in code, are ignored.
        If inTabClick Or Not _activated Then Exit Sub
        inTabClick = True

        ' if user changes tabs with unsaved changes, ask whether to save, discard
        '  or stay on the old tab
        If prevTab > 0 Then
            ' Leaving tab 0 never prompts, because the check above needs prevTab > 0.
            If _changeTechnical Or _changeGlobal Or _changeReport Then
                Dim response As Integer = TabSwitchResponse()

                If response = MsgBoxResult.Yes Then
                    SaveEdit(prevTab)
                ElseIf response = MsgBoxResult.No Then
                    CancelEdit(prevTab)
                Else
                    ' On Cancel the control is moved back to the tab the user came from.
                    SSTab1.Tab = prevTab
                End If
            End If
        End If
        inTabClick = False
    End Sub

#End Region

#Region " CancelEdit "

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles Me.QueryUnload
        ' Any of the three edit flags counts as an unsaved change.
        Dim bChange As Boolean = _changeTechnical Or _changeGlobal Or _changeReport

        ' nobody edited anything? get out of town quicklike
        If LoseChangesOk(bChange) = MsgBoxResult.No Then
            ' Setting Cancel to a non-zero value stops the form from closing.
            Cancel = 1
            Exit Sub
        Else
            ' The flags are cleared once the user accepts losing changes, so nothing else asks
            ' about them again during this close.
            _changeReport = False
            _changeTechnical = False
            _changeGlobal = False
        End If
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        _tooltip = Nothing
        ' ZAP is called on both alert collections before their references are dropped.
        _alertIs.ZAP()
        _alertIs = Nothing
        _alertToBe.ZAP()
        _alertToBe = Nothing
        ' Pairs with FormLoad, which sets this flag to True.
        IsFrmMsgSvcConfigOpen = False
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Passes the closed event on to the VB6-style unload, which raises QueryUnload and Unload
        ' above.
        Unload6(Me)
    End Sub

#End Region

#Region " Visual Basic Form Events "

    Private Sub Form_Activate() Handles Me.Activate

        ' Activate fires each time the form gains focus. _activated limits this setup to the first
        ' time, after FormLoad has already filled the controls.
        If _activated = False Then
            ' make sure that variables are reset from last time
            _changeTechnical = False
            ' Filling the controls in FormLoad raised Change events that set these flags, so they
            ' are cleared here to start with no pending edits.
            _changeGlobal = False
            _changeReport = False

            ' LVR (LockView Responder) is a user that allow notifications to appear on screen
            ' rather than spoken or sent elsewhere.
            Dim rs As ADORecordset = New ADORecordset
            ' The app responder row is looked up by name. Its Deleted column drives the checkbox.
            rs.Open("SELECT Deleted FROM Recipients WHERE RecipName='LockView App'", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)

            If Not rs.EOF Then
                If CBool(rs.Fields.Item("Deleted").Value) = True Then
                    chkLVR.Checked = False
                Else
                    chkLVR.Checked = True
                End If
            Else
                ' With no such row yet, one is created as deleted (Deleted = 1), so the checkbox
                ' starts unchecked and later loads find the row.
                ExecuteSqlNonQuery(db, "INSERT INTO Recipients (RecipName, Notes, NotifyOf, Deleted) Values('LockView App','This *responder* can display popups in LockView if alerts occur while the application is open', 'OYTABX(05)UM', 1)")
                chkLVR.Checked = False
            End If
            rs.Close()
            rs = Nothing

            ' recipient tabs (responders and device types) - available to all
            If NonDortaTroExist = False Then
                ' Without this kind of hardware, FormLoad hides tabs 0 and 1, so the form opens on
                ' the technical tab.
                SSTab1.Tab = 3 ' Go straight to technical tab
            Else
                ' only for real CR-8
                ' alert thresholds
                If Constant.NarcIdEnabled Then
                    ' if we want funky cr8 text
                    chkBreakin.Text = "Key Override"
                Else
                    ' The caption of the break-in checkbox depends on Constant.NarcIdEnabled.
                    chkBreakin.Text = "Unauthorized Entry"
                End If

                ' Now that we've set the expected number of repeats for each time, disable the elements
                EnableFrmAlerts(Me, False)
                ' The alert frame is disabled before the values are shown. Tab 0 is selected while
                ' _activated is still False, so SSTab1_Click ignores it.
                SSTab1.Tab = 0 ' Go straight to alerts tab

                ' Writing the alert values into the text boxes raises their Change events, which
                ' is why _changeGlobal is cleared right after.
                ShowMyAlertsObject(Me, _alertToBe)
                _changeGlobal = False
            End If

            ' Starts with no pending reset of the message service's next start time. Per the note
            ' above the class, that reset is tied to SMTP changes.
            _resetNextStartTime = False
            _activated = True

            ' The report details and the technical frames start locked, until editing is turned on
            ' elsewhere.
            EnableMyFrame(Me, fraReportDetails, False, True)
            EnableTech(False)

        End If

    End Sub

    ''' <summary>
    ''' Runs before Form_Activate. It fills _alertToBe and the controls, and Activate relies on
    ''' both.
    ''' </summary>
    Private Sub FormLoad() Handles Me.Load

        Me.CenterToParent()
        ' Marks the form as open until Form_Unload clears the flag.
        IsFrmMsgSvcConfigOpen = True
        _techConfigured = False

        If Constant.NarcIdEnabled Then
            fraNarcAbsent.Visible = True
            fraNarcExpired.Visible = True
            fraNarcUnusualUse.Visible = True
        End If
        ' The temperature frame is shown only when TempLocksExist is true.
        fraChkTemp.Visible = TempLocksExist

        If NonDortaTroExist = False Then
            SSTab1.TabVisible(0) = False
            SSTab1.TabVisible(1) = False

            cmdDashboard.Visible = False
            cmdSquelch.Visible = False
        Else
            ' only for CR-8 alert thresholds!!!
            Dim lvu As clsUpdate = New clsUpdate()
            ' The global alerts object becomes the working set. _alertIs then starts as a clone of
            ' it, giving the baseline for the comparison when the user clicks Ok.
            _alertToBe = lvu.GetGlobalAlertsObject()
            lvu = Nothing

            _alertIs = _alertToBe.clone

            ' The column headers are placed relative to the list's left edge, to line up with the
            ' padded columns that RefreshRecipList builds.
            lblCol2.Left = lstRecipients.Left + 4446
            lblCol3.Left = lblCol2.Left + 2691

            ' Load each of the responders
            RefreshRecipList()

            ' Instructions above the repeats fields
            lblAlertRepInstruct.Caption = "*Enter 'i' in this field to set repetition to infinite"
        End If

        ' these comboboxes do not have default values and are filled here
        cmbSmtpTimeout.ListIndex = 0
        ' The three SMTP combo boxes start on their first entry, because they have no default
        ' selection.
        cmbSmtpEncryption.ListIndex = 0
        cmbSmtpAuthMethod.ListIndex = 0

        ' Start with the technical tab
        FillTechTab()
        ' The technical fields are filled before the date combos and the report tab.
        LoadDateCombos()
        InitReportTab()

        With _tooltip
            .Create(Me)
            .MaxTipWidth = 240
            ' Tooltips stay visible for 10000 ms, which is 10 seconds.
            .DelayTime(ttDelayTimeConstants.ttDelayShow) = 10000
            .AddTool(txtURL, "")
            .AddTool(chkIncludeAll, "")
            .ToolText(txtURL) = "Visit www.telemessage.com to sign up for a messaging account and to obtain your User ID and Password (requires a paid account)."
            .ToolText(chkIncludeAll) = "Check this box to include all historical data in every report sent. If it is desired to receive only the data accumulated since the last report, leave this box unchecked."
        End With

        ' set the Top, Left, Height, Width and borderwidth for the following line shapes based on the
        '  current screen res
        ' Note that the LineShape1.Scale method does not update the last scaleX/Y factors so calling Scale once
        '  for a resize will not mess up subsequent resizes
        Line1.Scale(frmMain.currentScaleFactor)
        ' Each line shape is scaled by the main form's current scale factor.
        Line2.Scale(frmMain.currentScaleFactor)
        Line3.Scale(frmMain.currentScaleFactor)
    End Sub

#End Region

#Region " Enable Tech "

    ''' <summary>
    ''' Sets the enabled state of the provider, SMTP and send-email frames together. Called with no
    ''' argument, it enables them.
    ''' </summary>
    Private Sub EnableTech(Optional enable As Boolean = True)
        EnableMyFrame(Me, fraMsgConfig, enable, False)
        EnableMyFrame(Me, fraSMTP, enable, True)
        EnableMyFrame(Me, fraSendEmail, enable, False)
    End Sub

#End Region

#Region " Manipulate contact list "

    Private Sub RefreshRecipList()
        Try
            Dim rs As New ADORecordset
            Dim rsDev As New ADORecordset
            Dim s As String = ""
            Dim item As String = ""
            Dim devices As New List(Of String)
            Dim notifyof As String = ""

            ' The list is cleared first, so the row counter below stays in step with the list
            ' index used by ItemData.
            lstRecipients.Clear()
            ' Only recipients that are not deleted (Deleted = 0) are listed.
            rs.Open("SELECT RecipID, RecipName, Global, NotifyOf FROM Recipients WHERE Deleted=0", db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)

            If Not rs.EOF() Then
                Dim row As Short = 0

                While Not rs.EOF()
                    item = CStr(rs.Fields.Item("RecipName").Value())
                    If CBool(rs.Fields.Item("Global").Value()) Then item = item + " *Global"
                    ' The name is padded to 40 characters. For example, "Bob *Global" (11
                    ' characters) gets 29 spaces. Names of 40 characters or more get no padding,
                    ' which pushes the later columns to the right.
                    s = item & Space(Math.Max(0, 38 - item.Length + 2))

                    ' A second recordset is opened for each recipient, holding that recipient's
                    ' active device types.
                    rsDev.Open("SELECT DeviceType FROM RecipDevice WHERE DeviceActive=1 AND RecipID=" & rs.Fields.Item("RecipID").Value(), db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
                    devices.Clear()
                    While Not rsDev.EOF
                        devices.Add(CStr(rsDev.Fields.Item("DeviceType").Value))
                        rsDev.MoveNext()
                    End While
                    rsDev.Close()

                    If rs.Fields.Item("RecipName").Value = "LockView App" Then
                        ' LockView App has a local RecipID and a GUID for messaging usage
                        devices.Clear()
                        ' The app responder always shows "Not applicable", whatever device rows it
                        ' has. Any other recipient with no active devices shows "NONE".
                        devices.Add("Not applicable")
                    ElseIf devices.Count = 0 Then
                        devices.Clear()
                        devices.Add("NONE")
                    End If
                    item = String.Join(",", devices)
                    ' Pads the device column so the row reaches 63 characters before the notify
                    ' list. Example: a 40-character name column plus "SMS,Email" (9 characters)
                    ' gives 63 - 49 = 14 spaces.
                    s = s & item & Space(Math.Max(0, 61 - (s.Length + item.Length) + 2))

                    ' first make a string to PRESENT the contact data on the screen                    
                    notifyof = MakeNotifyOfList(CStr(rs.Fields.Item("NotifyOf").Value()))

                    s = s & notifyof

                    lstRecipients.AddItem(s)
                    ' Each row's ItemData holds its RecipID, which the test and edit handlers read
                    ' back by ListIndex.
                    lstRecipients.ItemData(row) = CInt(rs.Fields.Item("RecipID").Value())
                    row = row + 1

                    rs.MoveNext()
                End While
            End If
            rs.Close()
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each known code letter into a short label and skips unknown letters. For example,
    ''' "OYA" becomes "Netw,Batt,Door,", and the trailing comma is then cut off.
    ''' </summary>
    Private Function MakeNotifyOfList(chars As String) As String
        Dim i As Short
        Dim devtype As String
        Dim result As String = ""

        For i = 1 To Len6(chars)
            devtype = Mid$(chars, i, 1)
            Select Case devtype
                Case "O"
                    result = result + "Netw,"
                Case "Y"
                    result = result + "Batt,"
                Case "T"
                    result = result + "Temp,"
                Case "A"
                    result = result + "Door,"
                Case "F"
                    result = result + "EFI,"
                Case "X"
                    result = result + "Expire,"
                Case "U"
                    result = result + "NarcUse,"
                Case "M"
                    result = result + "Missing,"
            End Select
        Next

        ' remove extra comma
        If Len6(result) > 0 Then
            MakeNotifyOfList = Strings.Left(result, Len6(result) - 1)
        Else
            ' An empty string, or one with no known letters, is shown as "NOTHING".
            MakeNotifyOfList = "NOTHING"
        End If

    End Function

    Private Sub lstRecipients_DblClick() Handles lstRecipients.DblClick
        EditRecipient()
    End Sub

    Private Sub EditRecipient()
        If lstRecipients.ListIndex < 0 Then
            ModalMsgInfo("Please select a responder to edit.")
            Exit Sub
        End If

        ' Tag determines whether to add/edit
        frmMsgRecipConfig.Tag = lstRecipients.ItemData(lstRecipients.ListIndex())
        ' The Tag holds the RecipID for an edit. The dialog is modal, so the list is rebuilt only
        ' after it closes, picking up any changes.
        frmMsgRecipConfig.ShowDialog(frmMain)
        RefreshRecipList()
    End Sub

    Private Sub AddRecipient()
        ' Tag determines whether to add/edit
        frmMsgRecipConfig.Tag = "x"
        frmMsgRecipConfig.ShowDialog(frmMain)
        RefreshRecipList()
    End Sub

#End Region

#Region " tech tab "

    Private Sub optEmailSvc_Click(ByRef idx As Short)
        ' Index 0 hides the SMTP frame and any other index shows it. Either choice counts as a
        ' technical change.
        If idx = 0 Then
            fraSMTP.Visible = False
        Else
            fraSMTP.Visible = True
        End If
        _changeTechnical = True
    End Sub

    ''' <summary>
    ''' Each Change handler in this region marks one of three groups as edited: alert-threshold
    ''' boxes set _changeGlobal, provider and SMTP boxes set _changeTechnical, and the report title
    ''' sets _changeReport.
    ''' </summary>
    Private Sub txtAjar_Change() Handles txtAjar.Change
        _changeGlobal = True
    End Sub

    Private Sub txtAjar_KeyPress(ByRef KeyAscii As Short) Handles txtAjar.KeyPress
        ' The KeyPress handlers drop a keystroke by setting its code to 0. Numeric fields use
        ' AscIsNumeric and text fields use AscIsSQLsafe.
        If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtAlertRepeatMins_Change(ByRef Index As Short)
        _changeGlobal = True
    End Sub

    Private Sub txtAlertRepeatMins_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        If Not AscIsNumeric(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtAlertRepeatTimes_Change(ByRef Index As Short)
        _changeGlobal = True
    End Sub

    Private Sub txtAlertRepeatTimes_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        ' zap repeat time for alert if user enters i (for Infinite)
        If Chr(KeyAscii) = "i" Then
            txtAlertRepeatTimes(Index).Text = ""
            Exit Sub
        End If

        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
            Exit Sub
        Else
            ' A digit typed while the box holds "i" replaces it. For example, "i" followed by the
            ' key 3 leaves "3".
            If txtAlertRepeatTimes(Index).Text = "i" Then txtAlertRepeatTimes(Index).Text = ""
        End If
    End Sub

    Private Sub txtFromAddress_Change() Handles txtFromAddress.Change
        _changeTechnical = True
    End Sub

    Private Sub txtFromAddress_KeyPress(ByRef key As Short) Handles txtFromAddress.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

    Private Sub txtFromName_Change() Handles txtFromName.Change
        _changeTechnical = True
    End Sub

    Private Sub txtFromName_KeyPress(ByRef key As Short) Handles txtFromName.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

    Private Sub txtLoginName_Change() Handles txtLoginName.Change
        _changeTechnical = True
    End Sub

    Private Sub txtLoginName_KeyPress(ByRef KeyAscii As Short) Handles txtLoginName.KeyPress
        If Not AscIsSQLsafe(KeyAscii) Then KeyAscii = 0
    End Sub

    Private Sub txtLoginPW_Change() Handles txtLoginPW.Change
        _changeTechnical = True
    End Sub

    Private Sub txtLoginPW_KeyPress(ByRef key As Short) Handles txtLoginPW.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

    Private Sub txtOverdue_Change() Handles txtOverdue.Change
        _changeGlobal = True
    End Sub

    Private Sub txtOverdue_KeyPress(ByRef key As Short) Handles txtOverdue.KeyPress
        If Not AscIsNumeric(key) Then key = 0
    End Sub

    Private Sub txtReportTitle_Change() Handles txtReportTitle.Change
        _changeReport = True
    End Sub

    Private Sub txtReportTitle_KeyPress(ByRef key As Short) Handles txtReportTitle.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

    Private Sub txtSmtpHost_Change() Handles txtSmtpHost.Change
        _changeTechnical = True
    End Sub

    Private Sub txtSmtpHost_KeyPress(ByRef key As Short) Handles txtSmtpHost.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

    Private Sub txtSmtpPassword_Change() Handles txtSmtpPassword.Change
        _changeTechnical = True
    End Sub

    Private Sub txtSmtpPassword_KeyPress(ByRef key As Short) Handles txtSmtpPassword.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

    Private Sub txtSmtpPort_Change() Handles txtSmtpPort.Change
        _changeTechnical = True
    End Sub

    Private Sub txtSmtpPort_KeyPress(ByRef key As Short) Handles txtSmtpPort.KeyPress
        If Not AscIsNumeric(key) Then key = 0
    End Sub

    Private Sub txtSmtpUserName_Change() Handles txtSmtpUserName.Change
        _changeTechnical = True
    End Sub

    Private Sub txtSmtpUserName_KeyPress(ByRef key As Short) Handles txtSmtpUserName.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

    Private Sub txtURL_Change() Handles txtURL.Change
        _changeTechnical = True
    End Sub

    Private Sub txtURL_KeyPress(ByRef key As Short) Handles txtURL.KeyPress
        If Not AscIsSQLsafe(key) Then key = 0
    End Sub

#End Region

End Class
