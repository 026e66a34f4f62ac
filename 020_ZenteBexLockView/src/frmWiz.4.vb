' Builds the wizard's final summary page for either a user or a lock and handles related panel
' chores: showing event buttons, filling panels and returning a latch-dependent bound. The summary
' routines read settings from jcIs and jcLvDbIs and pass each row to AddSummaryLine.
' AddSummaryLine grows the cmdSumEdit/lblSumDescr/lblSumVal control arrays one index at a time,
' using a counter the caller shares by reference. In edit mode, the summary routines first call
' ReconfigurePanelsForEdit, so the shared Panels table already routes edited panels to index 18
' before any summary edit button is used. Which routines run and which panels are rewired depend
' on the form-level WizType and WizMode strings.
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL

Partial Friend Class frmWiz
    Inherits VB6Form

    ''' <summary>
    ''' Rewrites the shared Panels navigation table so each listed panel continues to panel index 18
    ''' instead of its normal successor. The change stays in place on the form once applied, and
    ''' calling it again sets the same values. The two branches touch different panel numbers
    ''' because user panels and lock panels are numbered separately in Panels.
    ''' </summary>
    Private Sub ReconfigurePanelsForEdit()
        'Change navigation to end for edit mode
        If WizType = "User" Then
            ' The user branch applies when WizType is exactly "User"; any other value, including
            ' "Lock", falls to the Else branch.
            Panels(1).NextIdx = 18
            Panels(1).Footer = ""   'Clear the instructions to avoid confusion
            Panels(6).NextIdx = 18
            Panels(7).NextIdx = 18
            Panels(9).NextIdx = 18
            Panels(10).NextIdx = 18
            ' Panels that branch on a choice keep their targets in ControlDefinition entries 0 and
            ' 1, so both entries must be repointed; changing only NextIdx would leave those
            ' choices going to their original panels.
            Panels(11).ControlDefinition(0) = 18 'repoint supervisor
            Panels(11).ControlDefinition(1) = 18 'repoint supervisor
            Panels(13).ControlDefinition(0) = 18
            Panels(13).ControlDefinition(1) = 18
            Panels(14).ControlDefinition(1) = 18
            Panels(15).ControlDefinition(1) = 18
            Panels(16).NextIdx = 18
            Panels(17).NextIdx = 18
        Else
            ' The lock set is larger than the user set. Entries 27 to 33 match panel IDs that
            ' ShowSummaryLock attaches to its rows, such as 29, 30 and 33.
            Panels(1).NextIdx = 18
            Panels(1).Footer = ""   'Clear the instructions to avoid confusion
            Panels(4).NextIdx = 18
            Panels(5).ControlDefinition(1) = 18
            Panels(6).NextIdx = 18
            Panels(7).NextIdx = 18
            Panels(8).ControlDefinition(1) = 18
            Panels(9).NextIdx = 18
            Panels(10).ControlDefinition(1) = 18
            Panels(11).NextIdx = 18
            Panels(13).ControlDefinition(1) = 18
            Panels(14).ControlDefinition(0) = 18
            Panels(14).ControlDefinition(1) = 18
            Panels(15).ControlDefinition(0) = 18
            Panels(15).ControlDefinition(1) = 18
            Panels(16).ControlDefinition(0) = 18
            Panels(16).ControlDefinition(1) = 18
            Panels(17).ControlDefinition(0) = 18
            Panels(17).ControlDefinition(1) = 18
            Panels(27).NextIdx = 18
            Panels(28).NextIdx = 18
            Panels(29).NextIdx = 18
            Panels(30).NextIdx = 18
            Panels(33).NextIdx = 18
        End If
    End Sub


    ''' <summary>
    ''' Lists the user's settings as summary rows in a fixed order. The panel ID passed with each
    ''' row (1, 2, 11, 13, 14, 15) is stored in that row's edit button Tag; in user mode,
    ''' ReconfigurePanelsForEdit repoints panels 11, 13, 14 and 15.
    ''' </summary>
    Private Sub ShowSummaryUser()
        Dim sCardType As String = ""
        Dim sDescr As String = ""
        Dim sVal As String = ""

        Dim iIdx As Short = 0
        Dim bShowCmdEdit As Boolean

        'Initialize
        lblSumRt.Caption = ""

        'Special case for EDIT (which doesn't require a commit)
        If WizMode = "Edit" Then
            ' Edit buttons appear only when WizMode is "Edit"; in any other mode every row is
            ' read-only.
            bShowCmdEdit = True
            ReconfigurePanelsForEdit()
        Else
            bShowCmdEdit = False
        End If

        'User - Generic Info
        sDescr = "User Name"
        ' iIdx starts at 0, so this row reuses the pre-existing index 0 controls, and each
        ' AddSummaryLine call advances the counter for the next row.
        sVal = sThisLUname
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit)

        sDescr = "Full Name"
        sVal = jcLvDbIs.qi("FullName").sst("[None]")
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 1)

        sDescr = "Company"
        sVal = jcLvDbIs.qi("Company").sst("[None]")
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 1)

        sDescr = "Access Type"
        ' The access type is derived from the stored PIN through GetCredTypeFromPin; any code
        ' other than EA, AB, AC, FD or FC is shown as "Unknown".
        sCardType = GetCredTypeFromPin(jcLvDbIs.qi("PIN").sst(""))
        If sCardType = "EA" Then
            sVal = "Pushbutton PIN"
        ElseIf sCardType = "AB" Then
            sVal = "Magstripe"
        ElseIf sCardType = "AC" Or sCardType = "FD" Then
            sVal = "Proxcard / iCLASS"
        ElseIf sCardType = "FC" Then
            sVal = "Facility Code User"
        Else
            sVal = "Unknown"
        End If
        ' False is passed explicitly, so this row never offers an edit button, even in edit mode.
        AddSummaryLine(iIdx, sDescr, sVal, False)

        sDescr = "Credential"
        sVal = "(hidden)"
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 2)

        ' When bProxIsFC is set, the Supervisor and Dual Credential rows are omitted, so the list
        ' is two rows shorter.
        If Not bProxIsFC Then 'no supervisor for fac codes
            sDescr = "Supervisor"
            ' Only an AccessLevel of exactly 9 counts as supervisor. CredLevel is the value given
            ' to ii for this field.
            If jcIs.qi("AccessLevel").ii(CredLevel) = 9 Then sVal = "Yes" Else sVal = "No"
            AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 11)
        End If

        sDescr = "Passage Mode"
        If jcIs.qi("PassageMode").ii(0) = 1 Then sVal = "Yes" Else sVal = "No"
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 13)

        If Not bProxIsFC Then
            sDescr = "Dual Credential"
            ' The second credential is reported only by whether a PIN entry exists in jcIs; its
            ' value is never shown.
            If jcIs.Contains("PIN") Then
                sVal = "(hidden)"
            Else
                sVal = "None"
            End If
            AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 14)
        End If

        sDescr = "Time Based Restrictions"
        ' Either membership in a group (a non-empty sGroupNameIs) or restrictions found by
        ' UserIsRestricted produces the same combined message.
        If sGroupNameIs <> "" Or UserIsRestricted(jcIs) Then
            sVal = "Has time restrictions or group membership"
        Else
            sVal = "No Restrictions"
        End If
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 15)

    End Sub

    ''' <summary>
    ''' Lists the lock's settings as summary rows. Rows appear or disappear depending on the
    ''' LockType letter, hardware flags and the database kind. Each row is tagged with the panel ID
    ''' its edit button refers to.
    ''' </summary>
    Private Sub ShowSummaryLock()
        Dim sDescr As String = ""
        Dim sVal As String = ""

        ' Any runtime error jumps to WhatNow, which reports it and resumes at the statement after
        ' the one that failed, so later rows are still built.
        On Error GoTo WhatNow

        Dim iIdx As Short = 0
        Dim bShowCmdEdit As Boolean

        ' Edit buttons are also shown when the previous panel index is 35 or higher, which the
        ' block below treats as arriving from an upload from the lock.
        If WizMode = "Edit" Or Panels(iCurrPanelIdx).PrevIdx >= 35 Then
            bShowCmdEdit = True
            ReconfigurePanelsForEdit()
        Else
            bShowCmdEdit = False
        End If

        'if we are here on purpose after uploading ("Save" button) then make it clear
        If Panels(iCurrPanelIdx).PrevIdx >= 35 Then
            ' After an upload, the right-hand label is both made visible and given the
            ' explanation; otherwise it is hidden and emptied so no message from an earlier visit
            ' remains.
            lblSumRt.Visible = True
            lblSumRt.Caption = "These are the settings as uploaded from the lock." & vbCrLf & _
                                "These values have already been saved, but you are free to edit them now."
        Else
            lblSumRt.Visible = False
            lblSumRt.Caption = "" 'clear any mode-edit messages
        End If

        'Lock - General Info
        sDescr = "Lock Name"
        sVal = jcLvDbIs.qi("lockname").sst("[None]")
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit)

        sDescr = "Serial Number"
        sVal = jcLvDbIs.qi("LSN").sst("[None]")
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit)

        't1.20.4 Sept 2008 -- added Magnetic Stripe, Proxcard / Prox Key readers
        sDescr = "Reader Type"
        ' MAG is tested before PRX, so a CardAccessType value containing both is shown as a
        ' magstripe reader.
        If jcIs.qi("CardAccessType").Contains("MAG") Then
            sVal = "Magstripe Reader"
        ElseIf jcIs.qi("CardAccessType").Contains("PRX") Then
            sVal = "Proxcard/iCLASS Reader"
        Else
            sVal = "Keypad Only"
        End If
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 99)

        'Lock - Physical Info
        sDescr = "Location"
        sVal = jcLvDbIs.qi("Location").sst("[None]")
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 1)

        'Lock - Lock Info
        If jcLvDbIs.qi("LockType").st = "A" Then
            ' sVal is reset so the feature list is built by appending; if nothing is appended it
            ' becomes "None Active".
            sVal = ""

            sDescr = "Galletec Features"

            ' TimeSpecific is multiplied by 60 before being passed to the seconds-based
            ' formatters. For example, 90 becomes 5400 seconds. A value of 0 shows the fixed text
            ' "24:00", and a negative value adds no AutoLock text at all.
            If jcIs.qi("Galletec").qi("TimeSpecific").i = 0 Then
                sVal = "AutoLock: 24:00"
            ElseIf jcIs.qi("Galletec").qi("TimeSpecific").i > 0 Then
                sVal = "AutoLock: " & GetTxtHHfromSecs(jcIs.qi("Galletec").qi("TimeSpecific").i * 60)
                sVal = sVal & ":" & GetTxtMMfromSecs(jcIs.qi("Galletec").qi("TimeSpecific").i * 60)
            End If

            ' The relock warning is joined to any AutoLock text with "; ". For example, RelockWarn
            ' 10 alone gives "Relock Alarm Warning: 10 seconds".
            If jcIs.qi("Galletec").qi("RelockWarn").i > 0 Then
                If sVal <> "" Then sVal = sVal & "; "
                sVal = sVal & "Relock Alarm Warning: " & jcIs.qi("Galletec").qi("RelockWarn").i & " seconds"
            End If

            If sVal = "" Then sVal = "None Active"

            ' The same row links to panel 33 when LockCheckedIn reports the serial number as
            ' checked in, and to panel 30 otherwise.
            If LockCheckedIn(jcLvDbIs.qi("LSN").sst("[None]")) Then
                AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 33)
            Else
                AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 30)
            End If

        End If

        sDescr = "Voltage"
        sVal = jcIs.qi("Voltage").ii(0) & " volts"

        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 7)

        sDescr = "Open Time"
        ' Any negative LockOpenTime is displayed as "Infinite" rather than as a number of seconds.
        If jcIs.qi("LockOpenTime").ii(0) < 0 Then
            sVal = "Infinite"
        Else
            sVal = jcIs.qi("LockOpenTime").ii(0) & " seconds"
        End If

        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 6)

        ' This row is skipped for type "A" locks and whenever latch 2 is in PINorFIREopen mode.
        If jcIs.qi("LatchFunc").qi("latch2Mode").ii(0) <> PINorFIREopen And jcLvDbIs.qi("LockType").st <> "A" Then

            sDescr = "2nd PIN Not Required"
            If jcIs.qi("NoPinReq").ii(0) Then
                sVal = "True; 2nd PIN is NOT required"
            Else
                sVal = "False; 2nd PIN is required"
            End If

            AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 17)
        End If


        If jcLvDbIs.qi("LockType").st <> "A" Then

            sDescr = "Passage Mode"
            If jcIs.qi("PassageMode").ii(1) Then sVal = "On" Else sVal = "Off"

            AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 16)

        End If


        sDescr = "Lock Out"

        ' A Count of 0 collapses the row to "No Lock Out". Otherwise the row shows count, base
        ' time and penalty separated by backslashes, with both times divided by 60.
        sVal = CStr(jcIs.qi("BadPinPenalties").qi("Count").ii(0))

        If sVal = "0" Then
            sVal = "No Lock Out"
        Else
            ' Example: Count 3, BaseTime 540 (the value passed to ii) and Penalty 1200 give
            ' "3\9\20". Because "/" is floating-point division, 90 would show as "1.5".
            sVal = sVal & "\" & CStr(jcIs.qi("BadPinPenalties").qi("BaseTime").ii(9 * 60) / 60)
            sVal = sVal & "\" & CStr(jcIs.qi("BadPinPenalties").qi("Penalty").ii(9 * 60) / 60)
        End If

        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 10)

        'LAN Times
        If Not IsAccessDb Then
            ' The LAN row appears only when IsAccessDb is false and HardNetEnable is 1.
            ' NetworkLock 0 or a missing LanTimes entry both show "LAN off".
            If jcIs.qi("HardNetEnable").ii(1) = 1 Then
                sDescr = "LAN Times"

                If jcIs.qi("NetworkLock").ii(0) = 0 Then
                    sVal = "LAN off"
                ElseIf jcIs.Contains("LanTimes") Then
                    ' The repeat fields are divided by 60 for display, while RetryCount is shown
                    ' as is. For example, SuccessRepeat 7200, RetryRepeat 300, RetryCount 3 and
                    ' FailureRepeat 3600 give "120\5\3\60".
                    sVal = CStr(jcIs.qi("LanTimes").qi("SuccessRepeat").ii(SRhh * 60 * 60) / 60)
                    sVal = sVal & "\" & CStr(jcIs.qi("LanTimes").qi("RetryRepeat").ii(RRmm * 60) / 60)
                    sVal = sVal & "\" & CStr(jcIs.qi("LanTimes").qi("RetryCount").ii(RCnum))
                    sVal = sVal & "\" & CStr(jcIs.qi("LanTimes").qi("FailureRepeat").ii(FRhh * 60 * 60) / 60&)
                Else
                    sVal = "LAN off"
                End If

                AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 8)
            End If
        End If

        sDescr = "Keypress Volume"

        ' A negative volume is shown as 5, and after the check below a volume of 0 is shown as
        ' "OFF".
        If jcIs.qi("audvolume").ii(5) < 0 Then
            sVal = "5"
        Else
            sVal = jcIs.qi("audvolume").ii(5)
        End If

        If sVal = "0" Then sVal = "OFF"
        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 29)

        sDescr = "Lock Secure Mode"
        ' The value from LowBattProt is tested as a Boolean, so any nonzero value shows "Yes".
        If jcIs.qi("LowBattProt").ii(1) Then sVal = "Yes" Else sVal = "No"

        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 14)

        'Temp Lock
        If jcLvDbIs.qi("LockType").st = "U" Then
            ' The temperature row requires both LockType "U" and HardTempEnable equal to 1.
            If jcIs.qi("HardTempEnable").ii(0) = 1 Then
                sDescr = "Temperature Lock"
                If jcIs.qi("TempLock").ii(0) = 1 Then sVal = "Yes" Else sVal = "No"
                AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 13)
            End If
        End If

        ' Lock types "O" and "B" have no LCD Mode row.
        If jcLvDbIs.qi("LockType").st <> "O" And jcLvDbIs.qi("LockType").st <> "B" Then
            sDescr = "LCD Mode"
            If jcIs.qi("PwrSave").ii(1) Then sVal = "Turn Off When Inactive" Else sVal = "Always On"
            AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 15)
        End If

        'Lock - Latch / Door
        sDescr = "Latch Configuration"

        ' A Multilatch entry overrides the per-latch description, and that row gets no edit
        ' button.
        If jcIs.qi("LatchFunc").Contains("Multilatch") Then
            sVal = "HUB 32"
            AddSummaryLine(iIdx, sDescr, sVal, False)
        Else
            sVal = "1- " & GetLatchDescr(jcIs.qi("LatchFunc").qi("Latch1").ii(1))
            sVal = sVal & ", 2- " & GetLatchDescr(jcIs.qi("LatchFunc").qi("Latch2").ii(0))

            ' The latch 2 mode text is appended only when neither latch description contains
            ' "None". A mode other than the three tested adds nothing.
            If InStr(1, sVal, "None") = 0 Then
                If jcIs.qi("LatchFunc").qi("latch2Mode").ii(0) = PINandFIREopen Then
                    sVal = sVal & " opens w/Latch1"
                ElseIf jcIs.qi("LatchFunc").qi("latch2Mode").ii(0) = PINorFIREopen Then
                    sVal = sVal & " opens w/Dual Cred"
                ElseIf jcIs.qi("LatchFunc").qi("latch2Mode").ii(0) = Independent Then
                    sVal = sVal & " opens independently"
                End If
            End If

            AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 4)
        End If

        sDescr = "Door Switch"
        ' The switch counts as active only when DoorAlarm exists and AuxSwitch is 1. It reports
        ' alarms if BreakIn is 1 or Ajar is greater than 0.
        If jcIs.Contains("DoorAlarm") Then
            If jcIs.qi("DoorAlarm").qi("AuxSwitch").ii(1) = 1 Then
                If jcIs.qi("DoorAlarm").qi("BreakIn").ii(0) = 1 Or jcIs.qi("DoorAlarm").qi("Ajar").ii(0) > 0 Then
                    sVal = "Active with alarms"
                Else
                    sVal = "Active with no alarms"
                End If
            Else
                sVal = "Inactive"
            End If
        Else
            sVal = "Inactive"
        End If

        AddSummaryLine(iIdx, sDescr, sVal, bShowCmdEdit, 5)
        Exit Sub
WhatNow:
        ' The error is both shown to the user and logged with an "ERROR" level. Resume Next then
        ' continues with the statement after the failing one.
        MsgBox6(Err().Number & " " & Err().Description, MsgBoxStyle.OkOnly, "ShowSummaryLock")
        LogThisIDE("In ShowSummaryLock: " & Err().Number & " " & Err().Description, "", True, "ERROR")
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the row at iIdx and advances iIdx by reference, so consecutive calls stack rows
    ''' downward. Index 0 uses the controls already on the form, and each later index is loaded into
    ''' the control arrays.
    ''' </summary>
    Private Sub AddSummaryLine(ByRef iIdx As Short, ByVal sDescr As String, ByVal sVal As String, ByVal bShowCmdEdit As Boolean, Optional ByVal iPanelID As Short = 99)
        ' With Resume Next, an error in any step, such as loading an index that is already loaded,
        ' skips only that step and the remaining property assignments still run.
        On Error Resume Next

        Dim iSum As Short
        ' Row spacing is 270 for lock summaries and 350 otherwise. Each new row's Top is the
        ' previous row's Top plus this amount.
        If WizType = "Lock" Then iSum = 270 Else iSum = 350

        If iIdx > 0 Then
            ' A loaded element copies its template, so its Top and visibility are set explicitly.
            ' Index 0 keeps whatever label visibility it already has.
            cmdSumEdit.Load(iIdx)
            lblSumDescr.Load(iIdx)
            lblSumVal.Load(iIdx)

            cmdSumEdit(iIdx).Top = cmdSumEdit(iIdx - 1).Top + iSum
            lblSumDescr(iIdx).Top = lblSumDescr(iIdx - 1).Top + iSum
            lblSumVal(iIdx).Top = lblSumVal(iIdx - 1).Top + iSum

            lblSumDescr(iIdx).Visible = True
            lblSumVal(iIdx).Visible = True
        End If

        ' The edit button's visibility is set on every row, including row 0, so a row in read-only
        ' mode never shows a leftover edit button.
        If bShowCmdEdit Then cmdSumEdit(iIdx).Visible = True Else cmdSumEdit(iIdx).Visible = False

        lblSumDescr(iIdx).Caption = sDescr & ":"
        lblSumVal(iIdx).Caption = sVal

        ' The Tag holds the panel ID as text, defaulting to "99" when the caller supplies none.
        cmdSumEdit(iIdx).Tag = CStr(iPanelID)
        iIdx += 1
    End Sub

    ''' <summary>
    ''' Treats byEvents as bit flags: 1 shows cmdEvent(0), 2 shows cmdEvent(1), 4 shows cmdEvent(2),
    ''' 8 shows cmdFraTxt and 16 shows cmdEvent(3). For example, byEvents = 20 shows cmdEvent(2) and
    ''' cmdEvent(3) and makes cmdEvent(2) the default.
    ''' </summary>
    Private Sub ShowEventButtons(ByVal byEvents As Byte, ByVal sDefaultCmd As String)
        'This routine flags which events will be displayed and get set to default
        cmdFraTxt.Visible = ((byEvents And 8) > 0)
        cmdEvent(2).Visible = ((byEvents And 4) > 0) 'the Yellow button
        cmdEvent(3).Visible = ((byEvents And 16) > 0)
        cmdEvent(0).Visible = ((byEvents And 1) > 0)
        cmdEvent(1).Visible = ((byEvents And 2) > 0)
        If sCurrPanelName = "CredEnterProx1" Then
            cmdFraTxt.Caption = "Proxcard / iCLASS Translator"
        End If

        'Choose which command to set as default from the default that was passed in
        'First, clear the decks so none is default
        cmdEvent(0).Default = False
        ' Clearing all six Default flags first ensures at most one button ends up as the default.
        cmdEvent(1).Default = False
        cmdEvent(2).Default = False
        cmdEvent(3).Default = False
        cmdYN(0).Default = False
        cmdYN(1).Default = False

        'second, if a button is visible, it will be set as the default button
        'preference goes to the yellow button first (forward)
        If cmdEvent(2).Visible Then cmdEvent(2).Default = True : Exit Sub
        ' Precedence is: a visible cmdEvent(2), then a "Yes" or "No" request (which also takes
        ' focus), then a visible cmdEvent(3). If none applies, no button is default.
        If sDefaultCmd = "Yes" Then cmdYN(0).Default = True : cmdYN(0).SetFocus() : Exit Sub
        If sDefaultCmd = "No" Then cmdYN(1).Default = True : cmdYN(1).SetFocus() : Exit Sub
        If cmdEvent(3).Visible Then cmdEvent(3).Default = True 'default advance button

    End Sub

    ''' <summary>
    ''' Dispatches on WizType to the user or lock filler. For any other WizType, the footer copies
    ''' the rich text of frmMain's status box.
    ''' </summary>
    Private Sub PopulatePanel()
        'This routine is going to substitute values into the text that is entered as the header rich text
        'In the Excel data file, you can use, for example, "Is a %useeadoor% user? " within the "Body" column
        'It will convert to the combination that you ask for as Yes No or Unknown

        If WizType = "User" Then
            PopulatePanelUser()
        ElseIf WizType = "Lock" Then
            PopulatePanelLock()
        Else
            rtbCmdFoot.Rtf = My.Forms.frmMain.rtbStatus.Rtf
        End If

        'Select text in first visible text box
        If txt(0).Visible And txt(0).Enabled Then
            ' Only the first visible, enabled box of txt(0) and txt(1) gets its text selected;
            ' txt(0) wins when both qualify.
            SelectText(txt(0))
            Exit Sub
        End If

        If txt(1).Visible And txt(1).Enabled Then
            SelectText(txt(1))
        End If

    End Sub

    ''' <summary>
    ''' Returns 2 when either latch index equals MCL or SecureMode, and 3 otherwise. The latch
    ''' indices are read with 1 given to ii for Latch1 and 0 for Latch2.
    ''' </summary>
    Private Function GetVoltBound() As Short
        Dim iL1Idx As Short
        Dim iL2Idx As Short
        Dim iLatch As Short

        iL1Idx = jcIs.qi("LatchFunc").qi("Latch1").ii(1)
        iL2Idx = jcIs.qi("LatchFunc").qi("Latch2").ii(0)

        ' MCL and SecureMode give the same result. They are tested separately, but either one on
        ' either latch is enough.
        If iL1Idx = MCL Or iL2Idx = MCL Then
            iLatch = 2
        ElseIf iL1Idx = SecureMode Or iL2Idx = SecureMode Then
            iLatch = 2
        Else
            iLatch = 3
        End If

        GetVoltBound = iLatch

    End Function

End Class
