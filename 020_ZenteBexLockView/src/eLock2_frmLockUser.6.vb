Imports System.Threading
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary.FileIO
Imports DorteTia.VBLibrary
Imports DorteTia.LightODBC
Imports ZenteBex.JColDLL
Partial Class eLock2_frmLockUser
    Inherits VB6Form

    ''' <summary>
    ''' EnableLockFields
    ''' </summary>
    ''' <param name="enable">optional, default = True</param>
    Private Sub EnableLockFields(Optional ByVal enable As Boolean = True,
                                        Optional ByVal enableButtons As Boolean = True)
        Try


            ' 031312 - added enable buttons, enforce enable consistency

            ' The following variables will be "remembered" between calls
            Static blockCalls As Boolean = True
            Static first As Boolean = True
            Static bLockEditInit As Object

            ' first call: bLockEditInit is still EMPTY
            If VB6VariantMethods.IsEmpty6(bLockEditInit) Then
                bLockEditInit = 0
                blockCalls = True
                first = True
            End If

            ' Controls change only when either argument differs from the last applied pair.
            ' Repeating the same call does nothing, and a first call with True, True also changes
            ' nothing, because that pair is already recorded.
            If (blockCalls <> enable) OrElse (first <> enableButtons) Then
                ' we get here when changing from enabling to disabling or vice versa

                blockCalls = enable
                first = enableButtons

                cmdLatchConfig.Enabled = enableButtons
                cmdBadCred.Enabled = enableButtons
                cmdLanTimes.Enabled = enableButtons
                cmdDoorSwitch.Enabled = enableButtons
                ' The lock-list commands work only while not editing, and only if buttons are
                ' allowed. Editing always disables them.
                cmdView.Enabled = If(enable, False, enableButtons)
                cmdAddLock.Enabled = If(enable, False, enableButtons)
                cmdAddVTC.Enabled = If(enable, False, enableButtons)
                cmdEditLock.Enabled = If(enable, False, enableButtons)
                cmdDeleteLock.Enabled = If(enable, False, enableButtons)
                cmdMsgLock.Enabled = If(enable, False, enableButtons)
                cmdRefresh.Enabled = If(enable, False, enableButtons)
                cmdReSync.Enabled = If(enable, False, enableButtons)
                cmdFindSN.Enabled = If(enable, False, enableButtons)
                cmdNotSync.Enabled = If(enable, False, enableButtons)
                lstLocks.Enabled = Not enable

                cmbTZ.Enabled = enable
                chkAutoDST.Enabled = enable

                lblLockTZ.Enabled = enable
                txtLockLocation.Enabled = enable
                ' OK and Cancel are the reverse: they are usable only while editing, and only if
                ' buttons are allowed.
                cmdLockOK.Enabled = If(enable, enableButtons, False)
                cmdLockCancel.Enabled = If(enable, enableButtons, False)
                chkLockOnShake.Enabled = enable

                EnableMyFrame(Me, fraLockName, enable, False)
                cmdTemp.Enabled = enableButtons
                cmdAlertSetup.Enabled = enableButtons
                txtLockFRC.Visible = False
                lblLockFRC.Visible = False

                ' Manufacturer stays disabled unless a lock is being added, its serial is not an
                ' SSN, and the system is not DortaTro.
                txtManuf.Enabled = False

                If _isAddingLock Then

                    If Not _lvu.IsSsn(txtLockSN.Text) AndAlso Not IsDortaTroSystem Then
                        txtManuf.Enabled = enable
                    End If

                    cmdTemp.Enabled = False
                    cmdAlertSetup.Enabled = False

                    txtLockFRC.Visible = True
                    lblLockFRC.Visible = True

                    EnableMyFrame(Me, fraAccessTypeLock, enable, False)
                Else
                    'If frmMain.fraUserLocks.Visible or if no active LockView session
                    If bfrmLUAddEdit Then
                        EnableMyFrame(Me, fraAccessTypeLock, False, False)
                        txtLockSN.Enabled = False
                    Else
                        EnableMyFrame(Me, fraAccessTypeLock, False, False)
                    End If

                End If

                EnableMyFrame(Me, fraSnapCmb, enable, False)
                EnableMyFrame(Me, fraSOAlarmShake, enable, False)
                EnableMyFrame(Me, fraTimeSpecific, enable, False)
                EnableMyFrame(Me, fraNugentOrSRVSpecific, enable, False)
                EnableMyFrame(Me, fraNoLowPwr, enable, False)
                EnableMyFrame(Me, fraCombo, enable, False)
                EnableMyFrame(Me, fraLockVolt, enable, False)
                ConfigMyVoltageOptionsFrame()
                ' Lets the form repaint the changed enabled states before the caller continues.
                VB6Methods.DoEvents6()
            End If
        Catch ex As Exception

            LogThisIDE(ex)
        End Try
    End Sub

#Region "Set Mylockstypebyte"
    Private Function SetMyLockTypeByte(ByVal [byte] As Byte) As Boolean

        Dim returnBool As Boolean = True

        ' The result is False when any bit of the new byte is already set in LockType. LockType is
        ' overwritten either way.
        If (LockType And [byte]) Then
            returnBool = False 'LockType alread set
        End If

        ' This replaces the whole type; it does not OR the bit in.
        LockType = [byte]

        ' LAN defaults are taken from the new type before the manufacturer text is rewritten.
        SetDefaultLanTimesValues(LockType)
        Select Case LockType
            Case 1, 4
                txtManuf.Text = ""
            Case 2
                txtManuf.Text = "Galletec"
            Case 16
                If IsDortaTroSystem Then
                    txtManuf.Text = "Keypad"
                Else
                    If IsMetro(txtLockSN.Text) Then
                        If _product IsNot Nothing Then txtManuf.Text = _product.NameLockEdit
                    ElseIf IsNarc(txtLockSN.Text) Then
                        txtManuf.Text = "Narc iD"
                    Else
                        txtManuf.Text = "BrasaLor Cab"
                    End If
                End If
            Case 32
                If IsServo(txtLockSN.Text) Then
                    If _product IsNot Nothing Then txtManuf.Text = _product.NameLockEdit
                Else
                    If IsMetro(txtLockSN.Text) Then
                        If _product IsNot Nothing Then txtManuf.Text = _product.NameLockEdit
                    Else
                        txtManuf.Text = "e150"
                    End If
                End If
            Case 8
                ' shouldn't be here if not nugent!
                If IsMetro(txtLockSN.Text) Then
                    If _product IsNot Nothing Then txtManuf.Text = _product.NameLockEdit
                End If

            Case Else
                txtManuf.Text = ""
        End Select

        Return returnBool
    End Function
#End Region

    Private Sub DoTxtManufChanged()

        Dim lastByteSet As Boolean
        Dim newByte As Byte = 1
        ' Uppercased so the manufacturer names below match regardless of case.
        Dim matchThis As String = UCase(txtManuf.Text)

        ' manuf.text was changed and has been validated; ensure control shows lock params for the manufacturer in text
        ' ignore changes for SSN locks; always disabled
        If _lvu.IsSsn(txtLockSN.Text) Then Exit Sub

        '===============================================================DORTATRO 

        If Not IsDortaTroSystem Then
            ' dortatro disabled
            If matchThis = "GALLETEC" Then
                ' Galletec, Keypad/VTC and e150 switch only when their bit is not already set.
                ' The cab names below always reapply type 16.
                If (LockType And 2) = 0 Then ' not already galletec
                    newByte = 2
                    lastByteSet = True
                End If
            ElseIf matchThis = "COMPXCAB" Or matchThis = "BRASALOR CAB" Then
                ' Donardo or Metro
                newByte = 16
                lastByteSet = True
            Else
                ' And binds tighter than Or here, so any other text resets an Galletec (2) or cab
                ' (16) lock back to type 1.
                If (LockType And 2 Or LockType And 16) Then
                    newByte = 1
                    lastByteSet = True
                End If
            End If
            '---------------------------------------------------------------
        Else ' IsDortaTroSystem = yes
            If matchThis = "VTC" OrElse matchThis = "KEYPAD" Then

                ' VTC
                If (LockType And 16) = 0 Then ' not already vtc
                    newByte = 16
                    lastByteSet = True
                End If
            Else

                ' e150
                ' also standard for no lock type
                If (LockType And 4) = 0 Then
                    newByte = 4
                    lastByteSet = True
                End If
            End If

        End If

        ' reset lock tab objects to defaults for new lock type
        If lastByteSet = True Then
            ' manuf.text was changed and has been validated
            SetMyLockTypeByte(newByte)

            'this code section moved from cmdeditlock_click
            RefreshLockTab()

            ' Runs after SetMyLockTypeByte because SetObjectLanToDefaults reads LockType.
            SetObjectLanToDefaults(jcLanToBe)
        End If

    End Sub
    Private Sub txtManuf_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtManuf.Validated
        DoTxtManufChanged()
    End Sub

    Private Sub PresetLockEditorControls()

        ' same as FillFromjco, use defaults instead of jco settings
        ' specify everything here that is different from FillFrmJco(jco_blank)

        ' 060301

        Try
            ' 021104 add frame name
            txtLockName.Text = ""
            txtLockSN.Text = ""

            txtManuf.Text = ""
            txtLockLocation.Text = ""
            txtLockFRC.Text = ""

            lblSyncYN.Text = ""
            optPBlock.Value = True

            chkCACLock.Checked = False
            ' Index 3 is "3 - Default" as built by FillCmbAudioList. That list must already be
            ' filled.
            cmbVolume.ListIndex = 3
            ' Index 0 is "0 - Off" in FillCmbTilt.
            cmbTilt.ListIndex = 0
            opt9V.Value = True
            ' 071301
            chkTempLock.Checked = False
            chkNoLowBatUnlk.Checked = False

            ' 080101

            cmbPwrSave.ListIndex = 1
            cmbBeepVolume.ListIndex = 5

            txtTSALhrs.Text = "0"
            txtTSALmins.Text = "0"
            txtRelockWarn.Text = "0"

            cmbAMPM.ListIndex = 0
            chkAutoDST.Checked = True

            ' 102704
            txtTiltAlarmTime.Text = "10"

            ' 102704 (A)
            lblLockMsgTotal.Caption = ""

            chkLockOnShake.Checked = False
            chkDrawerAlarm.Checked = False

        Catch ex As Exception

            LogThisIDE(ex)
        End Try

    End Sub

    Private Sub InitMyLockObjects()


        ' local templock and netlock jc objects initialized to lock defaults
        ' any utility panel functions will update to be with respect to the current lock
        If (LockType And 4) Then
            LatchIs = _lvu.GetDefaultLFMLParams(LockType)
        Else
            LatchIs = _lvu.GetDefaultStdLF(LockType)
        End If

        ' The ToBe objects are clones, so edits to them leave the Is baseline available for
        ' comparison or cancel.
        LatchToBe.ZAP() : LatchToBe = LatchIs.clone()


        DoorAlarmIs.ZAP() : SetObjectDoorAlarmToDefaults(DoorAlarmIs, False) : DoorAlarmToBe = DoorAlarmIs.clone()

        jcLanIs.ZAP() : SetObjectLanToDefaults(jcLanIs) : jcLanToBe = jcLanIs.clone()

        jcBadCredIs.ZAP()
        ' Galletec (bit 2) gets a lockout of 5, 5, 5. Every other type has lockout off.
        If (LockType And 2) Then
            Utility.SetObjectLockout(jcBadCredIs, 5, 5, 5)
        Else
            Utility.SetObjectLockout(jcBadCredIs, 0, 0, 0)
        End If
        jcBadCredToBe = jcBadCredIs.clone()

    End Sub

    Private Sub MakeGroupControls()

        ' set up cmbToTime, cmbFromTime objects on frmGroupDetails 
        Dim ampm As String
        Dim timedw, idw As Short
        ' Row spacing between weekday rows is 480 units; day 3, for example, sits 1440 below row
        ' 0.
        Dim TimeFactor As Short = 24 * 20
        Dim y As Integer
        Dim timeStrList() As String
        Dim listNum As Short
        ampm = ""
        timeStrList = VB6Methods.Split6("12:00,12:30,01:00,01:30,02:00,02:30,03:00,03:30,04:00,04:30,05:00,05:30,06:00,06:30,07:00,07:30,08:00,08:30,09:00,09:30,10:00,10:30,11:00,11:30", ",")

        LinePRIRALIX(0).Scale(frmMain.currentScaleFactor)

        For timedw = 1 To 6
            y = (timedw * TimeFactor)
            chkSetTime.Load(timedw)
            chkSetTime(timedw).Top = (chkSetTime(0).Top + y)
            chkSetTime(timedw).Left = chkSetTime(0).Left
            ' Row 0 is the designer row. Rows 1 to 6 take WeekdayName(2..7) with Sunday first,
            ' which is Monday through Saturday.
            chkSetTime(timedw).Caption = WeekdayName(timedw + 1, False, FirstDayOfWeek.Sunday)
            chkSetTime(timedw).Visible = True

            'Change DST UI 6.4.2
            txtFromTime.Load(timedw)
            txtFromTime(timedw).Top = (txtFromTime(0).Top + y)
            txtFromTime(timedw).Left = txtFromTime(0).Left
            txtFromTime(timedw).Visible = True
            txtFromTime(timedw).HideSelection = False

            cmbFromTime.Load(timedw)
            cmbFromTime(timedw).Top = cmbFromTime(0).Top + y
            cmbFromTime(timedw).Left = cmbFromTime(0).Left
            cmbFromTime(timedw).Visible = True

            txtToTime.Load(timedw)
            txtToTime(timedw).Top = (txtToTime(0).Top + y)
            txtToTime(timedw).Left = txtToTime(0).Left
            txtToTime(timedw).Visible = True
            txtToTime(timedw).HideSelection = False

            cmbToTime.Load(timedw)
            cmbToTime(timedw).Top = (cmbToTime(0).Top + y)
            cmbToTime(timedw).Left = (cmbToTime(0).Left)
            cmbToTime(timedw).Visible = True

            'lblNotAvail
            lblNotAvail.Load(timedw)
            lblNotAvail(timedw).Top = (lblNotAvail(0).Top + y)
            lblNotAvail(timedw).Left = (lblNotAvail(0).Left)
            lblNotAvail(timedw).Visible = True

            'DST change 6.4.2
            lblDayAfter.Load(timedw)
            lblDayAfter(timedw).Top = (lblDayAfter(0).Top + y)
            lblDayAfter(timedw).Left = (lblDayAfter(0).Left)
            ' With Tuesday as first day, index timedw names the day after row timedw. Row 1
            ' (Monday) gets "(TUE)".
            lblDayAfter(timedw).Caption = "(" + UCase(Strings.Left(WeekdayName(timedw, False, FirstDayOfWeek.Tuesday), 3)) + ")"

            ' allDay chk box
            chkAllDay.Load(timedw)
            chkAllDay(timedw).Top = (chkAllDay(0).Top + y)
            chkAllDay(timedw).Left = (chkAllDay(0).Left)
            chkAllDay(timedw).Visible = True

            ' Only five extra separators are made, one between each pair of adjacent rows. The -15
            ' offset puts each one just above its row.
            If timedw < 6 Then
                LinePRIRALIX.Load(timedw)
                LinePRIRALIX(timedw).X1 = (LinePRIRALIX(0).X1)
                LinePRIRALIX(timedw).X2 = (LinePRIRALIX(0).X2)
                LinePRIRALIX(timedw).Y1 = LinePRIRALIX(0).Y1 + y - 15
                LinePRIRALIX(timedw).Y2 = LinePRIRALIX(timedw).Y1
                LinePRIRALIX(timedw).Visible = True
            End If


            ' There are 48 half-hour entries, so list index = idw - 1. Index 0 is "12:00 mid",
            ' index 24 is "12:00 noon", index 1 is "12:30 AM".
            For idw = 1 To 48

                'ampm
                If idw > 25 Then
                    ampm = " PM"
                ElseIf idw > 1 And idw < 25 Then
                    ampm = " AM"
                ElseIf idw = 25 Then
                    ampm = " noon"
                Else
                    ampm = " mid"
                End If

                listNum = idw
                ' Wraps to the 24-entry string list: idw 30 becomes 6, which gives "02:30 PM".
                If listNum > 24 Then listNum = listNum - 24
                cmbToTime(timedw).AddItem(timeStrList(listNum - 1) + ampm)
                cmbFromTime(timedw).AddItem(timeStrList(listNum - 1) + ampm)

            Next idw
        Next timedw

    End Sub
    Private Sub lblSyncYN_Change() Handles lblSyncYN.Change
        'only enabled when not NO
        If lblSyncYN.Caption = "No" Then
            ' View is enabled only for the exact caption "No". Any other text, including empty,
            ' disables it.
            cmdView.Enabled = True
        Else
            cmdView.Enabled = False
        End If
    End Sub

    Private Sub lstGroupEdit_Click() Handles lstGroupEdit.Click

        Dim groupid, UserCount As Integer

        groupid = GetGroupIDFromName(lstGroupEdit.Text)

        'Refresh the display for this group.
        txtGroupname.Text = lstGroupEdit.Text

        'Refresh the group details.
        cmdPrintGroupUsers.Visible = True
        cmdPrintGroupUsers.Enabled = True

        ' Restriction fields are reset first, so a group with no matching DTR row shows the
        ' defaults.
        ResetFraAvail(Me)

        ' groupid is an Integer, so formatting it into the SQL yields only a number.
        Dim sql As String = String.Format("SELECT * FROM DayTimeRestrictions AS DTR, GroupDef AS G WHERE DTR.DTRID = G.DTRID AND GroupID = {0}", groupid)
        Using rs As ADORecordset = db.ExecuteQuery(sql)
            'Make sure we got a recordset.
            If Not rs.EOF Then
                ShowDbRestrictSettings(rs, Me)
            End If
        End Using

        'Check the assigned users to decide if we can print them or not.
        sql = "SELECT COUNT(*) FROM UserGroup WHERE GroupID = " & groupid
        UserCount = Utility.GetSqlScalar(sql)

        cmdShowGroupUsers.Visible = True

        If UserCount = 1 Then
            lblUsers.Caption = "There is 1 user assigned to this group"
            cmdShowGroupUsers.Enabled = True
        ElseIf UserCount = 0 Then
            lblUsers.Caption = "There are 0 users assigned to this group"
            cmdShowGroupUsers.Enabled = False
        Else
            lblUsers.Caption = "There are " & UserCount & " users assigned to this group"
            cmdShowGroupUsers.Enabled = True
        End If

    End Sub

    Private Sub lstGroupEdit_DblClick() Handles lstGroupEdit.DblClick
        cmdEditGroup_Click()
    End Sub
    Private Sub FillFromJCO(ByVal jco As String)
        Dim b As Boolean
        Dim tzInt As Short
        Dim j As New jCollection
        Dim timeZoneName As String = ""
        Dim foundTz As Boolean
        Try

            ' 032402

            cmbTZ.ListIndex = 0
            chkAutoDST.Checked = True

            txtTiltAlarmTime.Text = ""

            If jco <> "" Then

                j.importString(jco)

                jcBadCredIs.ZAP()
                ' BaseTime and Penalty are stored in seconds and shown in minutes. Integer
                ' division truncates, so 300 gives 5 and 330 also gives 5. Missing values default
                ' to a count of 5 and 300 seconds.
                Utility.SetObjectLockout(jcBadCredIs, CShort(j.qi("BadPinPenalties").qi("Count").ii(5)), j.qi("BadPinPenalties").qi("BaseTime").ii(300) \ 60, j.qi("BadPinPenalties").qi("Penalty").ii(300) \ 60)

                jcBadCredToBe = jcBadCredIs.clone()

                ' lans and doorlatch
                ' LanTimes, Doorswitch, NetworkLock, and droplines are not read from jco
                ' these fields live outside of jco in Locks and Droplines SQL tables
                If j.Contains("LanTimes") Then
                    jcLanIs.ZAP()
                    jcLanIs.AddList("LanTimes", j.qi("LanTimes").clone())
                    ' Only non-bit-4 locks carry NetworkLock; it defaults to 1 when absent.
                    If (LockType And 4) = 0 Then
                        If Not j.Contains("NetworkLock") Then
                            ' this should never happen, unless we have some jco with our serviceman-specific case on the networklock parameter
                            LogThisIDE("Missing NetworkLock param in FillFromJCO!", "", True, "WARNING")
                        End If

                        jcLanIs.AddInt("NetworkLock", j.qi("NetworkLock").ii(1))
                    End If
                    jcLanToBe = jcLanIs.clone()
                Else
                    ' this should never happen; trap it
                    LogThisIDE("jcObject missing LanTimes in FillFromJCO; will be set to Default", "", True, "WARNING")
                    ' jcLanIs keeps whatever it held before (normally the InitMyLockObjects
                    ' defaults). That is copied to ToBe and then merged into the lock's stored
                    ' object.
                    jcLanToBe = jcLanIs.clone()
                    SetUpdateTime(txtLockSN.Text)
                    UnionToJcObjectSN(jcLanIs, txtLockSN.Text)
                End If


                ' latch
                DoorAlarmIs.ZAP()
                If j.Contains("DoorAlarm") Then
                    DoorAlarmIs.AddList("DoorAlarm", j.qi("DoorAlarm").clone())
                Else
                    ' this should never happen, trap it
                    SetObjectDoorAlarmToDefaults(DoorAlarmIs, IsNarc(txtLockSN.Text))
                End If
                DoorAlarmToBe = DoorAlarmIs.clone()

                ' Bit 4 locks read tilt and shake settings. All others read the Galletec,
                ' battery, power-save and template fields.
                If (LockType And 4) Then

                    txtTiltAlarmTime.Text = CStr(j.qi("TiltAlarmTime").ii(10))
                    If j.qi("LockOnShake").ii(0) = 1 Then
                        chkLockOnShake.Checked = True
                    Else
                        chkLockOnShake.Checked = False
                    End If

                Else

                    ' galletec
                    FillFraGalletec(Me, j)

                    txtNugentOrSRVRelockWarning.Text = j.FindFirst("Galletec.RelockWarn", "20")

                    If j.qi("LowBattProt").ii(1) = 0 Then
                        chkNoLowBatUnlk.Checked = False
                    Else
                        chkNoLowBatUnlk.Checked = True
                    End If

                    ' The stored PwrSave value is used directly as the list index.
                    cmbPwrSave.ListIndex = j.qi("PwrSave").ii(1)
                    ' load template lock
                    If j.qi("TempLock").ii(0) = 1 Then

                        chkTempLock.Checked = True
                        cmdTemp.Visible = True
                    Else
                        chkTempLock.Checked = False
                        cmdTemp.Visible = False
                    End If
                End If

                ' 022405
                If j.Contains("Time") Then

                    If j.qi("Time").qi("UseDST").ii(1) = 0 Then
                        chkAutoDST.Checked = False
                    Else
                        chkAutoDST.Checked = True
                    End If

                    b = False

                    ' 032402
                    timeZoneName = j.qi("Time").qi("TimezoneName").sst(GetDefaultTzName)
                    ' If no numeric zone is stored, the bias derived from the name is used.
                    tzInt = CShort(j.qi("Time").qi("Timezone").ii(GetTZbiasFromName(timeZoneName)))

                    ' if the string was erased, set it based on the time zone ptr
                    ' 013106 also reset it if it is not a standard tz "winNT,win98,win95" name
                    If timeZoneName = "" Or InStr(1, timeZoneName, "Changed") > 0 Then
                        timeZoneName = GetTzNameFromBias(tzInt)
                        b = True
                    End If

                    foundTz = SetCmbTZIndexFromStringMatch(cmbTZ, timeZoneName)

                    If Not foundTz Then

                        b = True
                        ' in case it was not due to BIAS changes but to tz name changes
                        timeZoneName = cmbTZ.List(cmbTZ.ListIndex)
                    End If

                    ' now, ensure the tzint matches the timezone name in the cmbtz
                    If b Then
                        ' we had to do this because timezone
                        ' was not set OR was an old 12.1711 style tzIndex value in timezone
                        j.qi("Time").qi("TimezoneName").st = timeZoneName
                        SetUpdateTime(txtLockSN.Text)
                        db.ExecuteSqlNonQuery("UPDATE Locks SET JcObject='" & j.dumpString().Replace("'", "''") & "' WHERE LockSN='" & txtLockSN.Text.Replace("'", "''") & "'")
                    End If

                End If

            Else
                ' this should never happen, trap it
                LogThisIDE("EMPTY jcObject in FillFromJCO!", "", True, "WARNING")

            End If
        Catch ex As Exception

            LogThisIDE(ex)
        End Try
    End Sub
    Private Function SetCmbTZIndexFromStringMatch(ByRef ctrl As VB6ComboBox, ByVal match As String) As Boolean

        ' 032402
        ' implemented so that the default or off state for autodst is incorrect
        ' ON so tznames are height biased (GMT)
        ' we should see minus values for them and plus values for the west (MST, est)
        ' use the name to set up the parallel list in location "cmbtz"

        ' given a lock jco with tzint and tzname
        ' this routine makes sure that if autodst or (by roll over) gmt/utc an ok tzint value
        ' exists so that the list and tzint agree, even if the name has been set US EWT-GMT reverse compatibilty
        Dim returnBool As Boolean = True
        ' Tries an exact match first, then the same name with UTC and GMT swapped, then the name
        ' for that name's bias. For example, "(UTC-05:00) Eastern" is retried as "(GMT-05:00)
        ' Eastern".
        If Not SetComboIndexFromStringMatch(ctrl, match) Then
            Dim replacement As String = match
            If InStr(1, replacement, "UTC") > 0 Then
                replacement = StrHelper.Replace(replacement, "UTC", "GMT")
            Else
                replacement = StrHelper.Replace(replacement, "GMT", "UTC")
            End If
            If Not SetComboIndexFromStringMatch(ctrl, replacement) Then
                ' set cmbtz to default
                SetComboIndexFromStringMatch(ctrl, GetTzNameFromBias(GetTZbiasFromName(replacement)))
                ' False means the bias fallback was used, whether or not that fallback found an
                ' entry.
                Return False
            End If
        End If
        Return returnBool

    End Function
    Private Sub FillCmbTiltList()
        Dim i As Short
        Dim s As String

        i = 0
        s = ""

        cmbTilt.Clear()

        ' This builds 9 entries, 0 to 8, so the list index equals the sensitivity value.
        Do Until i > 8

            If i = 0 Then
                s = "0 - Off"

            ElseIf i = 8 Then
                s = i & " - Most Sensitive"

            Else
                s = i

            End If

            cmbTilt.AddItem(s)

            i = i + 1
        Loop

    End Sub

    Private Sub FillCmbAudioList()

        Dim i As Short
        Dim s As String

        i = 0
        s = ""

        cmbVolume.Clear()

        ' This builds 10 entries, 0 to 9, so the list index equals the volume value.
        Do Until i > 9

            If i = 0 Then
                s = "0 - Off"

            ElseIf i = 3 Then
                s = "3 - Default"

            ElseIf i = 9 Then
                s = i & " - Loudest"

            Else
                s = i

            End If

            cmbVolume.AddItem(s)

            i = i + 1
        Loop
    End Sub
    Private Sub UpdateLockMsgQty(ByVal lsn As String)

        Dim qty As Integer
        ' For an empty serial the caption is left as it was.
        If lsn <> "" Then
            qty = Utility.GetSqlScalar(String.Format("SELECT Count(*) FROM LockUserReminders WHERE LockSN = '{0}'", lsn.Replace("'", "''")))

            If qty = 0 Then
                lblLockMsgTotal.Caption = lsn & " has no messages"
            ElseIf qty = 1 Then
                lblLockMsgTotal.Caption = lsn & " has 1 message"
            Else
                lblLockMsgTotal.Caption = lsn & " has " & qty & " messages"
            End If
        End If

    End Sub

    Private Sub SetObjectLanToDefaults(ByVal jc As jCollection)

        If Not jc.Contains("LanTimes") Then

            ' Creates the list when it is missing so the indexed assignments below have a target.
            jc.AddList("LanTimes", New jCollection())
        End If

        If (LockType And 4) Then
            If IsAccessDb Then
                jc("LanTimes")("SuccessRepeat").i = -60
            Else
                jc("LanTimes")("SuccessRepeat").i = SRhh * 3600
            End If
        Else
            jc("LanTimes")("SuccessRepeat").i = SRhh * 3600
        End If

        ' Minutes are stored as seconds: an RRmm of 5 gives 300.
        jc("LanTimes")("RetryRepeat").i = RRmm * 60

        jc("LanTimes")("RetryCount").i = RCnum

        ' Hours are stored as seconds: an FRhh of 2 gives 7200.
        jc("LanTimes")("FailureRepeat").i = FRhh * 3600

        ' NetworkLock is 1 only when adding a lock, the net state is manual (2), and the database
        ' is not Access.
        If _isAddingLock AndAlso (_stateNet = 2) AndAlso Not IsAccessDb Then

            jc("NetworkLock").i = 1
        Else
            jc("NetworkLock").i = 0
        End If
    End Sub

    Private Sub SetHardwareStateVariables(ByVal lsn As String)

        ' LockType must be set here, before InitMyLockObjects and RefreshLockTab read it below.
        SetMyLockTypeByte(Utility.GetByteLockTypeFromSN(lsn))

        Dim j As jCollection = _lvu.GetJcObjectFromLocks(lsn)

        ' determine net, temp state
        ' Temp and net lock are never available together  on an dortatro e-lock-norm
        ' If connected to one the other is always disabled

        If _lvu.IsSsn(lsn) Then
            Dim state As Byte = GetHwStateByteFromSSN(lsn)
            ' Set new auto/manual variables to match current lock state as read from hw (not stored in db)
            ' same logic if dortatro or nugent; logic from my java app
            If (state And 2) = 0 Then
                _stateNet = 0 ' net = disabled
            ElseIf j.Contains("NetworkLock") Then
                If j.qi("NetworkLock").ii(0) = 0 Then
                    _stateNet = 1 ' net = automatic
                Else ' 1
                    _stateNet = 2 ' net = manual
                End If
            Else
                ' networklock not found
                ' lights on and netenable is true; must be manual
                If (state And 8) Then
                    _stateNet = 2
                Else
                    _stateNet = 1
                End If
            End If
            ' Is there a TEMPLOCK or a NETLOCK parameter in the jco?  
            ' If so, the jco key will control auto/manual/disabled weight against the lights.  You can alter this below.
            ' MANUAL is: TempLock = On (1)  automatic is TempLock = Off (0) when disabled is determined by the hardware
            If (state And 1) = 0 Then
                _stateTemp = 0 ' temp = disabled
            ElseIf j.Contains("TempLock") Then
                If j.qi("TempLock").ii(0) = 0 Then
                    _stateTemp = 1 ' temp = automatic
                Else ' 1
                    _stateTemp = 2  ' temp = manual
                End If
            Else
                ' TempLock variable not found
                ' lights on and TempEnable is true; must be manual
                If (state And 4) Then
                    _stateTemp = 2
                Else
                    _stateTemp = 1
                End If
            End If
        Else ' 2 locks are different
            If (LockType And 4) Then
                _stateTemp = 0
                ' Any SuccessRepeat of 0 or more means manual net. A missing entry defaults to
                ' -60, which means automatic.
                If j.Contains("LanTimes") AndAlso j("LanTimes")("SuccessRepeat").ii(-60) >= 0 Then
                    ' for hand held locks, lan times are always a jcollection
                    _stateNet = 2
                Else
                    _stateNet = 1
                End If
            Else
                ' state variables now set to match jco values
                If j("HardTempEnable").ii(1) = 0 Then
                    _stateTemp = 0
                ElseIf j("TempLock").ii(0) = 0 Then
                    _stateTemp = 1
                Else
                    _stateTemp = 2
                End If


                If j("HardNetEnable").ii(1) = 0 Then
                    _stateNet = 0
                ElseIf j("NetworkLock").ii(0) = 0 Then
                    _stateNet = 1
                Else
                    _stateNet = 2
                End If
            End If

        End If

        ' Runs after both states and LockType are final; it overwrites all Is and ToBe objects
        ' with defaults.
        InitMyLockObjects() ' this resets all lock params to default
        RefreshLockTab() ' show lock type specific items
        j.ZAP()
        j = Nothing

    End Sub

    Private Sub InitHardwareStateVariables(ByVal [type] As Byte)

        ' Bit 4 types never have temp. For other types, temp is automatic only with bit 1, and net
        ' is disabled only with bit 32.
        If ([type] And 4) Then
            _stateTemp = 0
            _stateNet = 1 ' may be set with jco and lanTimes
        Else
            _stateTemp = If(([type] And 1), 1, 0)
            _stateNet = If(([type] And 32), 0, 1)
        End If
    End Sub


End Class
