' Moves lock alert settings between a late-bound form and a nested jCollection, and writes a
' lock's overdue deadline to the database. ShowMyAlertsObject fills the form controls from an
' "Alerts" collection, and UpdateMyAlertsObject writes the controls back into such a collection in
' place. EnableFrmAlerts and ChkEscalate_Clicked keep the escalation level controls enabled in
' step with their checkboxes. GetLockAlertsObject picks a lock's own alerts or the global ones,
' and SetOverdueTime adds those settings to the lock's LAN repeat interval to set OverdueTime on
' the lock's newest LockStatus row.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate
Module modAlerts

    ''' <summary>
    ''' When enabling, level 2 inputs follow chkEscalate(1) and level 3 inputs follow
    ''' chkEscalate(2); when disabling, the level 2 and 3 frames are switched off as whole frames.
    ''' </summary>
    Public Sub EnableFrmAlerts(ByVal frmIn As Object, Optional ByVal bEnable As Boolean = True)

        frmIn.chkAuxAlerts.Enabled = bEnable
        EnableMyFrame(frmIn, frmIn.fraOverdue, bEnable)
        EnableMyFrame(frmIn, frmIn.fraBattery, bEnable)
        EnableMyFrame(frmIn, frmIn.fraTemperature, bEnable)
        EnableMyFrame(frmIn, frmIn.fraAux, bEnable)
        EnableMyFrame(frmIn, frmIn.fraAlertRepeat, bEnable, True)

        If bEnable Then
            frmIn.chkEscalate(1).Enabled = True
            If frmIn.chkEscalate(1).Checked = True Then
                frmIn.chkEscalate(2).Enabled = True
                frmIn.txtAlertRepeatMins(1).Enabled = True
                frmIn.txtAlertRepeatTimes(1).Enabled = True
            Else
                frmIn.chkEscalate(2).Enabled = False
                frmIn.txtAlertRepeatMins(1).Enabled = False
                frmIn.txtAlertRepeatTimes(1).Enabled = False
            End If

            If frmIn.chkEscalate(2).Checked = True Then
                frmIn.txtAlertRepeatMins(2).Enabled = True
                frmIn.txtAlertRepeatTimes(2).Enabled = True
            Else
                frmIn.txtAlertRepeatMins(2).Enabled = False
                frmIn.txtAlertRepeatTimes(2).Enabled = False
            End If
        Else
            EnableMyFrame(frmIn, frmIn.fraAlertRepeat2, False)
            EnableMyFrame(frmIn, frmIn.fraAlertRepeat3, False)
        End If

    End Sub

    ''' <summary>
    ''' Maps a device index from 0 to 5 to its type name; any other index, such as 6 or -1, gives an
    ''' empty string.
    ''' </summary>
    Public Function GetDevTypeFromIdx(ByVal iIdx As Int16) As String
        Select Case iIdx
            Case 0
                GetDevTypeFromIdx = "Email"
            Case 1
                GetDevTypeFromIdx = "SMS"
            Case 2
                GetDevTypeFromIdx = "Vox1"
            Case 3
                GetDevTypeFromIdx = "Vox2"
            Case 4
                GetDevTypeFromIdx = "Fax"
            Case 5
                GetDevTypeFromIdx = "Pager"
            Case Else
                GetDevTypeFromIdx = ""
        End Select
    End Function

    ''' <summary>
    ''' Only ii values of 1 or 2 do anything. Unchecking level 1 also unchecks and disables the
    ''' level 2 checkbox, but leaves the level 2 text boxes as they were.
    ''' </summary>
    Public Sub ChkEscalate_Clicked(ByVal frmIn As Object, ByVal ii As Int16)

        If ii = 1 Then
            If frmIn.chkEscalate(1).Checked = False Then
                frmIn.txtAlertRepeatTimes(1).Enabled = False
                frmIn.txtAlertRepeatMins(1).Enabled = False
                frmIn.chkEscalate(2).Checked = False
                frmIn.chkEscalate(2).Enabled = False
            Else
                frmIn.txtAlertRepeatTimes(1).Enabled = True
                frmIn.txtAlertRepeatMins(1).Enabled = True
                frmIn.chkEscalate(2).Enabled = True
            End If
        ElseIf ii = 2 Then
            If frmIn.chkEscalate(2).Checked = False Then
                frmIn.txtAlertRepeatTimes(2).Enabled = False
                frmIn.txtAlertRepeatMins(2).Enabled = False
            Else
                frmIn.txtAlertRepeatTimes(2).Enabled = True
                frmIn.txtAlertRepeatMins(2).Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Changes jcAlertIn in place and returns nothing; every flag is stored as 1 or 0.
    ''' </summary>
    Public Sub UpdateMyAlertsObject(ByVal inpForm As Object, ByVal jcAlertIn As jCollection)

        Dim jcAltIn2 As New jCollection
        With inpForm

            If .chkTemp.Checked = True Then
                jcAlertIn("Alerts")("TempAlert").i = 1
            Else
                jcAlertIn("Alerts")("TempAlert").i = 0
            End If

            If .chkOverdue.Checked = True Then
                ' Empty or zero text becomes 2. The value is stored times 60, so 3 becomes 180,
                ' and ShowMyAlertsObject integer-divides by 60 to show 3 again.
                If Val(.txtOverdue.Text) = 0 Then .txtOverdue.Text = "2"
                jcAlertIn("Alerts")("Overdue").i = CInt(.txtOverdue.Text) * 60
            Else
                jcAlertIn("Alerts")("Overdue").i = 0
            End If

            If .chkLowBat.Checked = True Then
                ' Combo index 0 is stored as 1, which keeps 0 free to mean off; ShowMyAlertsObject
                ' subtracts the 1 again.
                jcAlertIn("Alerts")("BattAlert").i = .cmbBatteryState.ListIndex + 1
            Else
                jcAlertIn("Alerts")("BattAlert").i = 0
            End If

            ' While the aux checkbox is hidden, both aux alerts are stored as off whatever their
            ' own checkboxes show.
            If Not .chkAuxAlerts.Visible Then
                jcAlertIn("Alerts")("BreakIn").i = 0
                jcAlertIn("Alerts")("Ajar").i = 0
            Else
                If .chkBreakin.Checked = True Then
                    jcAlertIn("Alerts")("BreakIn").i = 1
                Else
                    jcAlertIn("Alerts")("BreakIn").i = 0
                End If

                If .chkAjar.Checked = True Then
                    jcAlertIn("Alerts")("Ajar").i = 1
                Else
                    jcAlertIn("Alerts")("Ajar").i = 0
                End If
            End If

            Dim iLevel As Int16
            Dim iMins As Integer
            Dim iTimes As Integer

            ' Form levels 0 to 2 go to 1-based keys, MinsLevel1 to MinsLevel3 and TimesLevel1 to
            ' TimesLevel3. A times text of "i" is stored as 999, and any other non-numeric text
            ' makes CInt raise an error, which nothing here handles.
            For iLevel = 0 To 2

                If .txtAlertRepeatTimes(iLevel).Text = "i" Then
                    iTimes = 999
                Else
                    iTimes = CInt(.txtAlertRepeatTimes(iLevel).Text)
                End If

                iMins = CInt(.txtAlertRepeatMins(iLevel).Text)

                ' Level 0 is always kept. Unchecked levels store 0 times and 0 minutes, and
                ' ShowMyAlertsObject reads times 0 as an unchecked level.
                If iLevel > 0 Then
                    If .chkEscalate(iLevel).Checked = False Then
                        iTimes = 0
                        iMins = 0
                    End If
                End If

                ' When no AlertRepeats list exists, the six values build up in jcAltIn2, which is
                ' added only after the last level.
                If jcAlertIn("Alerts").Contains("AlertRepeats") Then
                    jcAlertIn("Alerts")("AlertRepeats")("MinsLevel" & iLevel + 1).i = iMins
                    jcAlertIn("Alerts")("AlertRepeats")("TimesLevel" & iLevel + 1).i = iTimes
                Else
                    jcAltIn2.AddInt("MinsLevel" & iLevel + 1, iMins)
                    jcAltIn2.AddInt("TimesLevel" & iLevel + 1, iTimes)
                    If iLevel = 2 Then jcAlertIn("Alerts").AddList("AlertRepeats", jcAltIn2)
                End If
            Next
        End With

        jcAltIn2.ZAP()
        jcAltIn2 = Nothing

    End Sub

    ''' <summary>
    ''' Works on the highest StatusID for the lock whose Status is not 'NARC'. Single quotes in the
    ''' serial number are doubled before it goes into the SQL.
    ''' </summary>
    Public Sub SetOverdueTime(ByVal sSN As String)
        Dim rs As New ADORecordset
        Dim jcOverdue As New jCollection, iOverdueMinutes As Int16
        Dim jcLock As New jCollection
        Dim sSql As String = ""
        Dim iStatusID As Integer
        Dim bRsOpen As Boolean = False

        On Error GoTo HandleErr

        sSql = String.Format("SELECT TOP 1 StatusID FROM LockStatus WHERE LockSN='{0}' AND Status<>'NARC' ORDER BY StatusID DESC", Replace(sSN, "'", "''"))
        rs = db.ExecuteQuery(sSql)
        bRsOpen = True
        If Not rs.EOF Then

            iStatusID = rs.Fields("StatusID").Value

            jcLock = GetJcObjectFromLocksProxy(sSN)

            jcOverdue = GetLockAlertsObject(sSN)

            ' Only network locks with HardNetEnable on and LanTimes present get a real deadline.
            ' It is overdue seconds plus SuccessRepeat seconds, turned into minutes by integer
            ' division: with the defaults, 600 + 86400 = 87000 seconds, which gives 1450 minutes.
            ' Sums of 1,966,080 seconds or more overflow the Int16 and go to HandleErr.
            If jcLock("NetworkLock").ii(1) = 1 AndAlso jcLock("HardNetEnable").ii(1) = 1 AndAlso jcLock.Contains("LanTimes") Then
                iOverdueMinutes = ((jcOverdue("Alerts")("Overdue").ii(600) + jcLock("LanTimes")("SuccessRepeat").ii(86400)) \ 60)
                sSql = "UPDATE LockStatus SET OverdueTime = DATEADD(mi," & iOverdueMinutes & ",InsertDate) WHERE StatusID=" & iStatusID
                Call db.ExecuteSqlNonQuery(sSql)
            Else
                ' Any other lock gets a deadline 25 years after InsertDate.
                sSql = "UPDATE LockStatus SET OverdueTime = DATEADD(yy,25,InsertDate) WHERE StatusID=" & iStatusID
                Call db.ExecuteSqlNonQuery(sSql)
            End If

        End If

        rs.Close()
        bRsOpen = False
        rs = Nothing
        jcLock.ZAP()
        jcLock = Nothing
        jcOverdue.ZAP()
        jcOverdue = Nothing

        Exit Sub

' Errors also write the 25-year deadline. If the error comes before StatusID is read, iStatusID is
' still 0 and the UPDATE uses StatusID=0.
HandleErr:
        LogThisIDE("In SetOverdueTime: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        sSql = "UPDATE LockStatus SET OverdueTime = DATEADD(yy,25,InsertDate) WHERE StatusID=" & iStatusID
        Call db.ExecuteSqlNonQuery(sSql)
        If bRsOpen Then rs.Close()

    End Sub

    ''' <summary>
    ''' The lock's own Alerts are used only when present and Global is not 1, with 1 passed as ii's
    ''' default. Otherwise the global alerts object is used. The caller always gets a clone.
    ''' </summary>
    Public Function GetLockAlertsObject(ByVal sLSN As String) As jCollection

        Dim jcAlert As New jCollection, jcGlobal As New jCollection

        On Error GoTo HandleErr

        Dim clsUp As New clsUpdate

        jcGlobal = GetJcObjectFromLocksProxy(sLSN)

        If jcGlobal.Contains("Alerts") Then
            If jcGlobal("Alerts")("Global").ii(1) = 1 Then
                jcAlert = clsUp.GetGlobalAlertsObject
            Else
                jcAlert.AddList("Alerts", jcGlobal("Alerts").clone)
            End If
        Else
            jcAlert = clsUp.GetGlobalAlertsObject
        End If

        GetLockAlertsObject = jcAlert.clone

        clsUp = Nothing
        jcGlobal.ZAP()
        jcGlobal = Nothing
        jcAlert.ZAP()
        jcAlert = Nothing

        Exit Function

' Returns a clone of whatever jcAlert holds when the error occurs, which may still be the empty
' new collection.
HandleErr:
        LogThisIDE("In GetLockAlertsObject: " & Err.Number & " " & Err.Description, "", True, "ERROR")
        GetLockAlertsObject = jcAlert.clone
        Err.Clear()

    End Function

    ''' <summary>
    ''' Resets the aux checkboxes and hides fraAux first. chkAuxAlerts ends up checked if either
    ''' BreakIn or Ajar is non-zero.
    ''' </summary>
    Public Sub ShowMyAlertsObject(ByVal inpForm As Object, ByVal jcAlert As jCollection)

        With inpForm

            .chkAjar.Checked = False
            .chkBreakin.Checked = False
            .chkAuxAlerts.Checked = False
            .fraAux.Visible = False
            'Temperature
            If jcAlert("Alerts")("TempAlert").ii(0) = 1 Then
                .chkTemp.Checked = True
            Else
                .chkTemp.Checked = False
            End If

            'Overdue

            .txtOverdue.Text = CStr(jcAlert("Alerts")("Overdue").ii(0) \ 60)
            If inpForm.txtOverdue.Text = "0" Then
                .chkOverdue.Checked = False
            Else
                .chkOverdue.Checked = True
            End If

            'Other combo Aux events
            .cmbBatteryState.ListIndex = 2
            If jcAlert("Alerts")("BattAlert").ii(0) = 0 Then
                .chkLowBat.Checked = False
            Else
                ' A stored BattAlert of n selects combo index n-1; 0 leaves the default index 2
                ' with the checkbox cleared.
                .cmbBatteryState.ListIndex = jcAlert("Alerts")("BattAlert").ii(0) - 1
                .chkLowBat.Checked = True
            End If

            If jcAlert("Alerts")("BreakIn").ii(0) = 0 Then
                .chkBreakin.Checked = False
            Else
                .chkAuxAlerts.Checked = True
                .chkBreakin.Checked = True
            End If

            ' The Ajar value is shown as a number, and the checkbox is checked unless the text is
            ' "0".
            .txtAjar.Text = CStr(jcAlert("Alerts")("Ajar").ii(0))
            If inpForm.txtAjar.Text = "0" Then
                .chkAjar.Checked = False
            Else
                .chkAuxAlerts.Checked = True
                .chkAjar.Checked = True
            End If

            Dim iLevel As Int16
            ' Defaults of 10 minutes and 2 times stay for every level when AlertRepeats is
            ' missing, and for each level whose escalation is off.
            For iLevel = 0 To 2
                .txtAlertRepeatMins(iLevel).Text = "10"
                .txtAlertRepeatTimes(iLevel).Text = "2"
            Next

            If jcAlert("Alerts").Contains("AlertRepeats") Then
                Dim iTimes As Integer

                For iLevel = 0 To 2
                    iTimes = jcAlert("Alerts")("AlertRepeats")("TimesLevel" & iLevel + 1).ii(2)

                    ' TimesLevel 0 on level 2 or 3 unchecks that escalation and keeps the
                    ' defaults, while level 1 always shows its stored values. 999 is shown as "i",
                    ' mirroring UpdateMyAlertsObject.
                    If iTimes = 0 And iLevel > 0 Then
                        inpForm.chkEscalate(iLevel).Checked = False
                    Else
                        If iLevel > 0 Then
                            inpForm.chkEscalate(iLevel).Checked = True
                        End If
                        If iTimes = 999 Then
                            .txtAlertRepeatTimes(iLevel).Text = "i"
                        Else
                            .txtAlertRepeatTimes(iLevel).Text = CStr(iTimes)
                        End If
                        .txtAlertRepeatMins(iLevel).Text = jcAlert("Alerts")("AlertRepeats")("MinsLevel" & iLevel + 1).ii(10)
                    End If
                Next
            End If

        End With

    End Sub

End Module
