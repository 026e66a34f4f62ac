' Fills the current wizard panel's controls from stored lock or user settings, picking the branch
' by modWiz.sCurrPanelName. Two collections supply the values: jcIs and jcLvDbIs. Stored
' credentials are decrypted through a clsCrypt instance made fresh on each call. Some Yes/No
' panels write a status sentence under the panel footer, and others move on by calling
' cmdYN_Click(1) when they don't fit the lock type. LoadPanels and ValidatedPanel send work to the
' lock, user or connect routines according to WizType.
Imports ZenteBex.lvCred

Partial Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

#Region " Populate Panels"
    ''' <summary>
    ''' Runs once for whichever lock panel is current; a panel name with no Case leaves every
    ''' control as it is.
    ''' </summary>
    Private Sub PopulatePanelLock()
        Dim sIs As String = ""
        Dim objCrypt As New lvCred.clsCrypt

        Select Case modWiz.sCurrPanelName
            Case "LUname"
                txt(0).Text = jcLvDbIs.get_qi("lockname").sst("")
                ' Keeps the name as it was loaded, before the user edits it.
                sOrigLockName = txt(0).Text
                txt(1).Text = jcLvDbIs.get_qi("Location").sst("")
            Case "EnterSnSetupCode"
                txt(1).PasswordChar = "*"
                txt(2).PasswordChar = "*"
                txt(0).Text = jcLvDbIs.get_qi("LSN").sst("")
                txt(1).Text = jcLvDbIs.get_qi("SetupCode").sst("")
                ' The setup code is stored encrypted and is decrypted only when something is
                ' stored; the copy into txt(2) makes the confirmation field match from the start.
                If txt(1).Text <> "" Then txt(1).Text = objCrypt.DecryptCred(txt(1).Text)
                txt(2).Text = txt(1).Text
            Case "ReaderType"
                ' Option 0 is the default, and it is replaced only when CardAccessType contains
                ' PRX or MAG; PRX is tested first, so it wins if both appear.
                opt(0).Value = True
                If jcIs.Contains("CardAccessType") Then
                    If jcIs.get_qi("CardAccessType").Contains("PRX") Then
                        opt(2).Value = True
                    ElseIf jcIs.get_qi("CardAccessType").Contains("MAG") Then
                        opt(1).Value = True
                    End If
                End If
            ' Resets the combos first so a lock with no LatchFunc still shows a defined state,
            ' with the second latch unselected at -1.
            Case "Latches"
                cmb(0).ListIndex = 0
                cmb(1).ListIndex = -1
                cmb(2).ListIndex = 0

                If jcIs.Contains("LatchFunc") Then
                    cmb(0).ListIndex = jcIs.get_qi("LatchFunc").get_qi("Latch1").ii(1) - 1

                    ' The stored latch number is one more than the list position. A Latch2 of 0
                    ' therefore gives ListIndex -1, which leaves no selection and unchecks dual
                    ' latch.
                    cmb(1).ListIndex = jcIs.get_qi("LatchFunc").get_qi("Latch2").ii(0) - 1

                    If cmb(1).ListIndex >= 0 Then
                        chkDualLatch.Checked = True
                        ' For lock type B the second latch mode is forced to the first entry and
                        ' the stored latch2Mode is ignored.
                        If jcLvDbIs.get_qi("LockType").sst("U") = "B" Then
                            cmb(2).ListIndex = 0
                        Else
                            cmb(2).ListIndex = jcIs.get_qi("LatchFunc").get_qi("latch2Mode").ii(0) - 1
                        End If
                    Else
                        chkDualLatch.Checked = False
                    End If
                End If
            Case "AuxSwitchYN"
                If jcIs.get_qi("DoorAlarm").get_qi("AuxSwitch").ii(0) = 1 Then
                    sIs = sThisLUname & " currently has a door switch"
                Else
                    sIs = sThisLUname & " does not currently have a door switch"
                End If
                ' Rebuilt from the panel's base Footer rather than appended, so returning to the
                ' panel doesn't stack status lines.
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "OpenTime"
                ' A negative reading shows as 0. Otherwise lock type A reads LockOpenTime with 60
                ' where the other types use 5.
                If jcIs.get_qi("LockOpenTime").ii(5) < 0 Then
                    txt(0).Text = "0"
                ElseIf jcLvDbIs.get_qi("LockType").sst("U") = "A" Then
                    txt(0).Text = jcIs.get_qi("LockOpenTime").ii(60)
                Else
                    txt(0).Text = jcIs.get_qi("LockOpenTime").ii(5)
                End If
            Case "Voltage"
                ' Case check: if ii(6) gives 6, index 0 is chosen. If .i is 9, or the list holds
                ' fewer than 3 entries, index 1 is chosen, which keeps the index inside a short
                ' list. Anything else gives index 2. Or evaluates both sides.
                If jcIs.get_qi("Voltage").ii(6) = 6 Then
                    cmb(0).ListIndex = 0
                ElseIf jcIs.get_qi("Voltage").i = 9 Or cmb(0).ListCount < 3 Then
                    cmb(0).ListIndex = 1
                Else
                    cmb(0).ListIndex = 2
                End If
                ' When HardNetEnable is 0, Next is sent to panel index 10 instead of the panel's
                ' usual next index.
                If jcIs.get_qi("HardNetEnable").ii(1) = 0 Then Panels(iCurrPanelIdx).NextIdx = 10
            Case "LanYN"
                If jcIs.get_qi("NetworkLock").ii(0) = 0 Then
                    sIs = "Networking is not currently enabled"
                Else
                    sIs = "Networking is currently enabled"
                End If
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "LanTimes"
                If jcIs.Contains("LanTimes") Then
                    ShowLanTimes(Me, jcIs)
                Else
                    InitLanFields(Me)
                End If
                ' Puts focus and selection in the first LAN hour box, whether the times came from
                ' stored data or from InitLanFields.
                SelectText(txtLanTimeHH(0))
            Case "LockOutYN"
                ' A missing BadPinPenalties and a Count of 0 both report lock out as not enabled.
                If jcIs.Contains("BadPinPenalties") Then
                    If jcIs.get_qi("BadPinPenalties").get_qi("Count").ii(0) = 0 Then
                        sIs = "Lock Out is not enabled on " & sThisLUname
                    Else
                        sIs = "Lock Out is enabled on " & sThisLUname
                    End If
                Else
                    sIs = "Lock Out is not enabled on " & sThisLUname
                End If
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "LockOut"
                If jcIs.Contains("BadPinPenalties") Then
                    txt(0).Text = jcIs.get_qi("BadPinPenalties").get_qi("Count").ii(5)
                    ' The times are stored in seconds and shown in whole minutes with integer
                    ' division. For example 300 shows 5, and 330 also shows 5.
                    txt(1).Text = jcIs.get_qi("BadPinPenalties").get_qi("BaseTime").ii(300) \ 60
                    txt(2).Text = jcIs.get_qi("BadPinPenalties").get_qi("Penalty").ii(300) \ 60
                Else
                    txt(0).Text = "5"
                    txt(1).Text = "5"
                    txt(2).Text = "5"
                End If
            Case "SpecialYN"
                ' Each feature line is appended to the existing footer text and depends on
                ' LockType; each lock type gets only the feature lines whose tests it passes.
                If jcLvDbIs.get_qi("LockType").sst("U") <> "A" Then
                    rtbFoot.Text = rtbFoot.Text & vbCrLf & "      Passage Mode- Enabled users may keep the lock open indefinitely (default OFF)"
                End If
                If jcLvDbIs.get_qi("LockType").sst("U") <> "O" AndAlso jcLvDbIs.get_qi("LockType").st <> "B" Then
                    rtbFoot.Text = rtbFoot.Text & vbCrLf & "      LCD Mode- Blank display after inactivity period to conserve power (default ON)"
                End If
                ' For types other than U, or when HardTempEnable is 0, the temperature line is
                ' left out and the first control definition is rewritten to 14.
                If jcLvDbIs.get_qi("LockType").sst("U") <> "U" Or jcIs.get_qi("HardTempEnable").ii(1) = 0 Then
                    Panels(iCurrPanelIdx).ControlDefinition(0) = 14
                Else
                    rtbFoot.Text = rtbFoot.Text & vbCrLf & "      Temperature- The lock can monitor and log temperature (default OFF)"
                End If
                ' Uses And, not AndAlso, so both the latch2Mode and the LockType reads happen on
                ' every call.
                If Not (jcIs.get_qi("LatchFunc").get_qi("latch2Mode").ii(0) = PINorFIREopen) And jcLvDbIs.get_qi("LockType").st <> "A" Then
                    rtbFoot.Text = rtbFoot.Text & vbCrLf & "      Dual Credential Not Required- A second PIN is not required to open this lock (default FALSE)"
                End If
            Case "TempLockYN"
                If jcIs.get_qi("TempLock").ii(0) = 1 Then
                    sIs = sThisLUname & " is currently a temperature lock"
                Else
                    sIs = sThisLUname & " is not currently a temperature lock"
                End If
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "TempConfig"
                ShowTempLockParams(Me, jcIs)
                SelectText(txtLogfInHH)
            Case "BattProtectYN"
                If jcIs.get_qi("LowBattProt").ii(1) = 1 Then
                    sIs = "Lock Secure is currently enabled"
                Else
                    sIs = "Lock Secure is not currently enabled"
                End If
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "PowerSaveYN"
                ' Types O and B skip this question: the flag is set before the handler is called
                ' so the step is not taken for a user click.
                If jcLvDbIs.get_qi("LockType").sst("U") = "O" OrElse jcLvDbIs.get_qi("LockType").st = "B" Then
                    bAutoClicked = True
                    cmdYN_Click(1)
                    'clicks Next
                Else
                    If jcIs.get_qi("PwrSave").ii(1) = 1 Then
                        sIs = "LCD Mode is currently 'Turn Off When Inactive'"
                    Else
                        sIs = "LCD Mode is currently 'Always On'"
                    End If
                    rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
                End If
            Case "PassageYN"
                If jcLvDbIs.get_qi("LockType").sst("U") = "A" Then
                    bAutoClicked = True
                    cmdYN_Click(1)
                    'clicks Next
                Else
                    If jcIs.get_qi("PassageMode").ii(0) = 1 Then
                        sIs = "Passage Mode is currently enabled"
                    Else
                        sIs = "Passage Mode is not currently enabled"
                    End If
                    rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
                End If
            Case "NoPinReqYN"
                ' Skipped when the second latch is in PINorFIREopen mode or the lock is type A.
                ' These are the same two conditions that leave the dual-credential line out of the
                ' SpecialYN footer.
                If jcIs.get_qi("LatchFunc").get_qi("latch2Mode").ii(0) = PINorFIREopen Or jcLvDbIs.get_qi("LockType").st = "A" Then
                    bAutoClicked = True
                    cmdYN_Click(1)
                    'clicks Next
                Else
                    If jcIs.get_qi("NoPinReq").ii(0) = 1 Then
                        sIs = "Dual Pin users are not currently required to present their second pin"
                    Else
                        sIs = "Dual Pin users are currently required to present their second pin"
                    End If
                    rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
                End If
            Case "AccessEntry"
                lblGroup1.Visible = True
                ' The same access panel serves locks and users; only the captions and the group
                ' label change before DoShowAccess fills the lists.
                lblHasAccess.Caption = "Users with access to " & sThisLUname & ":"
                lblNoAccess.Caption = "Users WITHOUT access to " & sThisLUname & ":"
                DoShowAccess()
            Case "SpecialManuf"
                If jcLvDbIs.get_qi("LockType").sst("U") = "A" Then
                    txt(0).Text = "Galletec"
                Else
                    txt(0).Text = ""
                End If
            Case "GalletecTimes"
                FillFraGalletec(Me, jcIs)
            Case "DoorAlarm"
                If jcIs.Contains("DoorAlarm") Then
                    ' An Ajar value above zero ticks the box and shows the raw value; zero or
                    ' below clears the box and blanks the text.
                    If jcIs.get_qi("DoorAlarm").get_qi("Ajar").ii(0) > 0 Then
                        chkAjar.Checked = True
                        txtAjar.Text = jcIs.get_qi("DoorAlarm").get_qi("Ajar").i
                    Else
                        chkAjar.Checked = False
                        txtAjar.Text = ""
                    End If
                    If jcIs.get_qi("DoorAlarm").get_qi("BreakIn").ii(0) = 1 Then
                        chkBreakin.Checked = True
                    Else
                        chkBreakin.Checked = False
                    End If
                    ' Values above 3 are clamped to the last list entry, index 3. Lower values are
                    ' used directly as the index.
                    If jcIs.get_qi("DoorAlarm").get_qi("DoorVolume").ii(2) > 3 Then
                        cmbDoorVolume.ListIndex = 3
                    Else
                        cmbDoorVolume.ListIndex = jcIs.get_qi("DoorAlarm").get_qi("DoorVolume").ii(2)
                    End If
                Else
                    ' The break-in checkbox label is chosen from the LSN only when no DoorAlarm
                    ' settings exist; otherwise the label stays as it was.
                    If IsNarc(jcLvDbIs.get_qi("LSN").st) Then
                        chkBreakin.Text = "Key Override"
                    Else
                        chkBreakin.Text = "Unauthorized Entry"
                    End If
                    chkBreakin.Checked = False
                    chkAjar.Checked = False
                    txtAjar.Text = "0"
                    cmbDoorVolume.ListIndex = 1
                End If
            Case "KeyBeep"
                ' The stored audvolume is used directly as the list index, with no clamping as
                ' DoorVolume has.
                cmb(0).ListIndex = jcIs.get_qi("audvolume").ii(5)
            Case "WhatNext"
                If WizMode = "Edit" Then
                    sIs = "edited a lock."
                Else
                    sIs = "added a lock."
                End If
                rtbHead.Text = "You have successfully " & sIs & vbCrLf & "   What would you like to do next?"
        End Select
        ' Releases the crypt object made at entry, even when no branch used it.
        objCrypt = Nothing
    End Sub

    ''' <summary>
    ''' The user version of the panel filler, reading the same two collections and using the same
    ''' footer status pattern as the lock version.
    ''' </summary>
    Private Sub PopulatePanelUser()
        Dim sIs As String = ""
        Dim objCrypt As New lvCred.clsCrypt

        Select Case modWiz.sCurrPanelName
            Case "LUname"
                ' In Edit mode the name is shown but can't be changed.
                If WizMode = "Edit" Then txt(0).Enabled = False
                txt(0).Text = jcIs.get_qi("NameText").sst("")
                txt(2).Text = jcLvDbIs.get_qi("Company").sst("")
                txt(1).Text = jcLvDbIs.get_qi("FullName").sst("")
            Case "CredEnterPINManual"
                txt(0).Text = ""
                txt(1).Text = ""
                If jcLvDbIs.Contains("PIN") Then
                    ' The stored PIN is decrypted only when its credential type code is EA; any
                    ' other type leaves both fields blank.
                    If GetCredTypeFromPin(jcLvDbIs.get_qi("PIN").st) = "EA" Then
                        txt(0).Text = objCrypt.DecryptCred(jcLvDbIs.get_qi("PIN").st)
                        txt(1).Text = txt(0).Text
                    End If
                End If
                ' On arrival with PrevIdx 4, a new PIN of iPinLen length is generated and shown
                ' unmasked but locked. PrevIdx is rewritten to 5, so this branch runs only once;
                ' later visits take the masked path.
                If Panels(iCurrPanelIdx).PrevIdx = 4 Then
                    Panels(iCurrPanelIdx).PrevIdx = 5
                    rtbHead.Text = "Make note of this PIN! It is the only time it will be shown to you."

                    txt(0).PasswordChar = ""
                    txt(0).Locked = True
                    txt(1).Visible = False
                    lblLt(1).Visible = False
                    txt(0).Text = CreatePin(iPinLen)
                    ' The hidden confirmation field still gets the same value, so the two entries
                    ' match.
                    txt(1).Text = txt(0).Text
                Else
                    txt(0).PasswordChar = "*"
                End If
                txt(1).PasswordChar = "*"
            Case "CredEnterMag"
                txt(0).PasswordChar = "*"
                txt(0).Locked = True
                txt(0).Text = ""
                If jcLvDbIs.Contains("PIN") Then
                    ' A mag credential is filled in only for type code AB; the field is locked, so
                    ' it can't be typed into.
                    If GetCredTypeFromPin(jcLvDbIs.get_qi("PIN").st) = "AB" Then
                        txt(0).Text = objCrypt.DecryptCred(jcLvDbIs.get_qi("PIN").st)
                    End If
                End If
            Case "CredEnterProx1"

                txt(0).PasswordChar = "*"
                txt(0).Locked = True
                txt(0).Text = ""
                If jcLvDbIs.Contains("PIN") Then
                    Dim sCredType As String = GetCredTypeFromPin(jcLvDbIs.get_qi("PIN").st)
                    Select Case sCredType
                        ' Types AC, FC and FD are decrypted into the field. The two flags below
                        ' record which of these it is. With no stored PIN, both flags keep their
                        ' earlier values.
                        Case "AC", "FC", "FD"
                            txt(0).Text = objCrypt.DecryptCred(jcLvDbIs.get_qi("PIN").st)
                    End Select
                    If sCredType = "FC" Then
                        bProxIsFC = True
                    Else
                        bProxIsFC = False
                    End If
                    If sCredType = "FD" Then
                        bProxIs33B = True
                    Else
                        bProxIs33B = False
                    End If
                End If

            Case "SuperYN"
                ' An AccessLevel of 9 counts as supervisor; CredLevel is the value passed to ii.
                If jcIs.get_qi("AccessLevel").ii(CredLevel) = 9 Then
                    sIs = sThisLUname & " is currently set as a supervisor"
                Else
                    sIs = sThisLUname & " is not currently set as a supervisor"
                End If
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "SpecialYN" '1.0.4 removed
            Case "PassageYN"
                If jcIs.get_qi("PassageMode").ii(0) = 1 Then
                    sIs = sThisLUname & " can currently utilize Passage Mode"
                Else
                    sIs = sThisLUname & " cannot currently utilize Passage Mode"
                End If
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "NoPinReqYN"
                ' Only the presence of a PIN entry in jcIs is checked, not its value.
                If jcIs.Contains("PIN") Then
                    sIs = sThisLUname & " currently has a Dual PIN"
                Else
                    sIs = sThisLUname & " does not currently have a Dual PIN"
                End If
                rtbFoot.Text = Panels(iCurrPanelIdx).Footer & vbCrLf & sIs
            Case "DualEntry"
                txt(0).PasswordChar = "*"
                txt(1).PasswordChar = "*"
                If jcIs.Contains("PIN") Then
                    ' Both fields get the decrypted dual PIN so the confirmation matches.
                    txt(0).Text = objCrypt.DecryptCred(jcIs.get_qi("PIN").st)
                    txt(1).Text = txt(0).Text
                Else
                    txt(0).Text = ""
                    txt(1).Text = ""
                End If
            Case "TimeRestYN"
                '5.6.17
                If UserIsRestricted(jcIs) Then
                    ' Unlike the other status panels, this replaces the footer text rather than
                    ' adding to the panel's base Footer.
                    rtbFoot.Text = sThisLUname & " currently has Time Restrictions or Group membership"
                Else
                    rtbFoot.Text = sThisLUname & " does not currently have Time Restrictions"
                End If
            Case "AccessEntry"
                lblGroup1.Visible = False
                lblHasAccess.Caption = "Locks " & sThisLUname & " has access to:"
                lblNoAccess.Caption = "Locks " & sThisLUname & " DOES NOT have access to:"
                DoShowAccess()
            Case "TBRentry"
                InitFraPRIRALIX()

        End Select
        objCrypt = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when any TimeRest leaf's last four characters are not 1440. For example,
    ''' 08001700 ends in 1700 and counts as restricted, while 00001440 does not. With no TimeRest,
    ''' or no differing leaf, the result stays False.
    ''' </summary>
    Private Function UserIsRestricted(ByVal jc As ZenteBex.JColDLL.jCollection) As Boolean
        If jc.Contains("TimeRest") Then
            For Each kvp As ZenteBex.JColDLL.jCollection In jc.get_qi("TimeRest").Leaves
                ' The loop doesn't exit on the first match; later leaves can't reset the result to
                ' False.
                If Strings.Right(kvp.sst("00001440"), 4) <> "1440" Then UserIsRestricted = True
            Next
        End If
    End Function

    ''' <summary>
    ''' Any WizType other than User or Lock loads the connect panels.
    ''' </summary>
    Private Sub LoadPanels()
        '1.0.0
        If WizType = "User" Then
            LoadUserPanels()
        ElseIf WizType = "Lock" Then
            LoadLockPanels()
        Else
            LoadConnectPanels()
        End If
    End Sub

    ''' <summary>
    ''' Only the lock and user wizards validate; any other WizType always passes.
    ''' </summary>
    Private Function ValidatedPanel() As Boolean
        '1.0.0
        If WizType = "Lock" Then
            ValidatedPanel = ValidatedPanelLock()
        ElseIf WizType = "User" Then
            ValidatedPanel = ValidatedPanelUser()
        Else
            ValidatedPanel = True
        End If
    End Function

#End Region

End Class
