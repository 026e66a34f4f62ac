#Region "Imports"
Option Explicit On
Option Strict On
Imports System.Linq
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL
Imports VB = DorteTia.VB6Library.CompatibilityMethods
#End Region

Partial Friend Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    '==================================================================================================
    '|  I N I T    S E C T I O N  -  I N I T   I N I T   S E C T I O N  -   I N I T   I N I T   I N I T |
    '==================================================================================================

#Region "Init"

#End Region




    Private Sub SavePanelLock()

        '================================================================================================================================
        '|  L O C K   O B J E C T   S A V I N G    L O C K   O B J E C T   S A V I N G    L O C K   O B J E C T   S A V I N G   |
        '|  (This Sub saves a frame of wizard data to the jcIs object when a lock is being configured)                                  |
        '================================================================================================================================


        '* Add new jCollection to store added data
        Dim jcLocal As New jCollection


        Select Case sCurrPanelName

            Case "LUname"

                ' sThisLUname must be set before InsertNameToPanels, because that sub reads it to
                ' fill the "X$" placeholders.
                sThisLUname = txt(0).Text '* The user's name

                '* Replace the dummy name ("X$") with sThisLuName
                InsertNameToPanels()


                jcLvDbIs.qi("lockname").st = txt(0).Text
                jcLvDbIs.qi("Location").st = txt(1).Text

            Case "EnterSnSetupCode"
                jcLvDbIs.qi("LSN").st = txt(0).Text
                ' The setup code is stored only in encrypted form.
                jcLvDbIs.qi("SetupCode").st = EncryptCredType(txt(1).Text, "EA") '* Setup code is encrypted
            Case "ReaderType"
                ' Keypad is always present. At most one reader type is added alongside it, and
                ' opt(0) leaves keypad only.
                jcLocal.AddString("KBD", "Keypad") '* User types their credential into a keypad
                If opt(1).Value = True Then
                    jcLocal.AddString("MAG", "Magstripe Reader") '* User swipes a card's magstripe
                ElseIf opt(2).Value Then
                    jcLocal.AddString("PRX", "Proxcard Reader") '* User presents a proximity card to the lock's reader
                End If
                ' jcLocal is ZAPped and set to Nothing at the end of this sub, so the list is
                ' added from jcLocal.clone() rather than from jcLocal itself.
                jcIs.AddList("CardAccessType", jcLocal.clone())


            Case "SpecialManuf"


                ' The manufacturer match ignores case. Galletec sets lock type "A", jumps to
                ' panel 33 and loads the second set of default LAN times.
                If UCase(txt(0).Text) = "GALLETEC" Then

                    jcLvDbIs.qi("LockType").st = "A"
                    Panels(iCurrPanelIdx).NextIdx = 33
                    SetDefaultLanTimesValues(2)


                Else

                    '* This enables us to adjust for Galletec if it's turned ON, then OFF
                    If jcLvDbIs.qi("LockType").sst("A") = "A" Then
                        jcLvDbIs.qi("LockType").st = "U"

                    End If

                    jcIs.removeName("Galletec")
                    SetDefaultLanTimesValues(1)


                    ' Setting NextIdx on the current panel stays in effect if the user comes back
                    ' to this page. The Galletec branch sends it to 33, so any other manufacturer
                    ' resets it to 4. A route already set to 18 is left as it is.
                    If Panels(iCurrPanelIdx).NextIdx <> 18 Then
                        Panels(iCurrPanelIdx).NextIdx = 4
                    End If

                End If


            Case "GalletecTimes"


                SaveFraGalletec(Me, jcIs)


            Case "Latches"

                ' ListIndex is -1 when a combo has no selection, and that value is passed on
                ' unchanged.
                SetMyStdLatchFunc(jcIs, CShort(cmb(0).ListIndex), CShort(cmb(1).ListIndex), CShort(cmb(2).ListIndex))

                '* NoPinReq is turned off for entry latch modes 0 (secure) and 2 (unlocked)
                If jcIs.qi("LatchFunc").qi("latch2Mode").ii(0) = 0 Or jcIs.qi("LatchFunc").qi("latch2Mode").ii(0) = 2 Then
                    jcIs.qi("NoPinReq").i = 0
                End If

                '*  RequireCanOpen is turned On when the Entry Door latch mode is 3
                If jcIs.qi("LatchFunc").qi("latch2Mode").ii(0) = 3 Then ' RequireCanOpen
                    jcIs.qi("RequireCanOpen").i = 1 'On
                Else 'otherwise
                    jcIs.qi("RequireCanOpen").i = 0  'Off
                End If


                ' ConfigVoltage runs only after the latch settings above have been stored.
                ConfigVoltage()

            Case "AuxSwitchYN"
                If bYesClicked Then
                    jcIs.qi("DoorAlarm").qi("AuxSwitch").i = 1 '* User elects to have an AUX Switch installed with the lock

                Else
                    jcIs.qi("DoorAlarm").qi("AuxSwitch").i = 0 '* No Aux Switch
                    jcIs.qi("DoorAlarm").qi("BreakIn").i = 0
                    jcIs.qi("DoorAlarm").qi("Ajar").i = 0
                    jcIs.qi("DoorAlarm").qi("DoorVolume").i = 1
                End If

            Case "DoorAlarm"
                If chkBreakin.Checked Then
                    jcIs.qi("DoorAlarm").qi("BreakIn").i = 1
                Else
                    jcIs.qi("DoorAlarm").qi("BreakIn").i = 0

                End If
                If chkAjar.Checked Then
                    ' txtAjar must hold a number whenever chkAjar is checked. CInt of empty or
                    ' non-numeric text raises an error here.
                    jcIs.qi("DoorAlarm").qi("Ajar").i = CInt(txtAjar.Text)
                Else
                    jcIs.qi("DoorAlarm").qi("Ajar").i = 0
                End If


                jcIs.qi("DoorAlarm").qi("DoorVolume").i = cmbDoorVolume.ListIndex

            Case "OpenTime"
                ' Val returns 0 for empty or non-numeric text. A blank field is therefore stored
                ' as -1 (passage mode), just like an entry of 0.
                If Val(txt(0).Text) = 0 Then
                    jcIs.qi("LockOpenTime").i = -1 ' -1 means passage mode

                Else
                    ' CInt rounds the Val result, so "12.7" is stored as 13.
                    jcIs.qi("LockOpenTime").i = CInt(Val(txt(0).Text))
                End If
            Case "Voltage"
                ' ListIndex 0 gives 6 and 1 gives 9. Every other index gives 12, including -1 when
                ' nothing is selected.
                If cmb(0).ListIndex = 0 Then
                    jcIs.qi("Voltage").i = 6
                ElseIf cmb(0).ListIndex = 1 Then
                    jcIs.qi("Voltage").i = 9
                Else
                    jcIs.qi("Voltage").i = 12
                End If

                If IsAccessDb = False Then
                    ' A nonzero HardNetEnable keeps the LAN times already stored. Exit Select
                    ' still falls through to the jcLocal cleanup below.
                    If jcIs.qi("HardNetEnable").ii(1) <> 0 Then

                        Exit Select 'Good to Go
                    Else
                        ' The argument order follows the LanTimes case: enabled flag, time in
                        ' seconds, time in seconds, count in minutes, time in seconds. These
                        ' defaults are 21600 s = 6 h, 600 s = 10 min, 3 min and 120 s = 2 min,
                        ' with LAN timers disabled.
                        SetObjectLanTimes(jcIs, False, 21600, 600, 3, 120)
                        bNetOn = False
                    End If


                Else  '* IsAccessDB = True

                    SetObjectLanTimes(jcIs, False, 21600, 600, 3, 120) 'Lantimes are off by default for AccessDbs
                    bNetOn = False

                End If


            Case "LanYN"

                If bYesClicked Then 'bNetOn=True,which means lan timers will be set
                    'do nothing
                Else 'bNetOn=false
                    SetObjectLanTimes(jcIs, False, 21600, 600, 3, 120)
                    bNetOn = False

                End If

            Case "LanTimes"
                bNetOn = True
                ' Each time in seconds is MM*60 + HH*3600, so 1 h 30 min gives 30*60 + 1*3600 =
                ' 5400. Index 2 uses only its minutes box, and any hours box for it is ignored.
                SetObjectLanTimes(jcIs, True,
                                          (CInt(Val(txtLanTimeMM(0).Text)) * 60 + (CInt(Val(txtLanTimeHH(0).Text)) * 3600)),
                                          (CInt(Val(txtLanTimeMM(1).Text)) * 60 + (CInt(Val(txtLanTimeHH(1).Text)) * 3600)),
                                          CInt(Val(txtLanTimeMM(2).Text)), '* lan open in consecutive is measured in min, not sec
                                          (CInt(Val(txtLanTimeMM(3).Text)) * 60 + (CInt(Val(txtLanTimeHH(3).Text)) * 3600)))



            Case "LockOutYN"


                If bYesClicked = False Then
                    Utility.SetObjectLockout(jcIs, 0, 0, 0)

                End If

            Case "LockOut"


                ' Each value passes through CShort, so entries must fit in a Short (up to 32767).
                ' Blank fields become 0.
                Utility.SetObjectLockout(jcIs, CShort(Val(txt(0).Text)), CShort(Val(txt(1).Text)), CShort(Val(txt(2).Text)))


            Case "SpecialYN"
                ' Declining special attributes writes the defaults for all five flags at once,
                ' because the per-attribute pages that would set them are skipped.
                If bYesClicked = False Then '* user does not wish to configure any special attributes for this user
                    jcIs.qi("TempLock").i = 0 '* default No for temp lock
                    jcIs.qi("LowBattProt").i = 1 '* default Yes for BattProt
                    jcIs.qi("PassageMode").i = 0 '* default No for passage mode
                    jcIs.qi("NoPinReq").i = 0 '* default No for NoPinReq
                    jcIs.qi("PwrSave").i = 1  '* default Yes for PwrSave

                    Exit Select

                Else '* user would like to configure some special attributes for this user

                    'do nothing
                End If
            Case "TempLockYN"

                If bYesClicked Then '* TempLockYN = YES

                    jcIs.qi("TempLock").i = 1

                Else  '* TempLockYN = NO

                    jcIs.qi("TempLock").i = 0
                    ' iVal defaults to 0, so this writes 0 to TempAlert. If TempAlert was not
                    ' already 0, Alerts.Global is also cleared.
                    SetObjectAlertStatus(jcLvDbIs, "TempAlert") '* Removes temp lock from global alerts if it is there


                End If
            Case "TempConfig"
                SaveFrmTempConfigToLockObject(Me, jcIs)
            Case "BattProtectYN"


                If bYesClicked Then '* ThisAnswer=YES
                    jcIs.qi("LowBattProt").i = 1

                Else '* ThisAnswer=NO
                    jcIs.qi("LowBattProt").i = 0


                End If
            Case "PowerSaveYN"

                If bYesClicked Then '* ThisAnswer=YES
                    jcIs.qi("PwrSave").i = 1
                Else '* ThisAnswer=NO
                    jcIs.qi("PwrSave").i = 0
                End If

            Case "PassageYN"

                If bYesClicked Then '* ThisAnswer=YES
                    jcIs.qi("PassageMode").i = 1
                Else '* ThisAnswer=NO
                    jcIs.qi("PassageMode").i = 0
                End If

            Case "NoPinReqYN"
                If bYesClicked Then '* ThisAnswer=YES
                    jcIs.qi("NoPinReq").i = 1
                Else '* ThisAnswer=NO
                    jcIs.qi("NoPinReq").i = 0
                End If

            Case "KeyBeep"

                ' With nothing selected (ListIndex -1) the volume defaults to 5.
                If cmb(0).ListIndex < 0 Then

                    jcIs.qi("audvolume").i = 5
                Else
                    jcIs.qi("audvolume").i = cmb(0).ListIndex
                End If

        End Select

        '* Garbage Collection
        '* Bye-Bye jcLocal
        jcLocal.ZAP()
        jcLocal = Nothing

    End Sub

    ''' <summary>
    ''' jcIn is ByRef because it may be replaced by the union with the global alerts object, and the
    ''' caller must see the new object.
    ''' </summary>
    Private Sub SetObjectAlertStatus(ByRef jcIn As jCollection, Optional sParam As String = "", Optional iVal As Integer = 0)
        '* Manage general alerts object
        Dim jcAlert As New jCollection

        If jcIn.Contains("Alerts") = False Then
            Dim lvUpd As New lvupdate.clsUpdate
            jcAlert = lvUpd.GetGlobalAlertsObject
            jcIn = lvUpd.jcUnion(jcAlert, jcIn)
            lvUpd = Nothing
        End If


        ' With an empty sParam this sub only makes sure jcIn has an "Alerts" entry.
        If sParam <> "" Then 'Only assigns an object's alert status if it is not set to null.

            ' Global is cleared only when the stored value actually changes. Writing the same
            ' value again leaves Global as it was.
            If (VB6SpecialMethods.AutoNew6(jcIn).qi("Alerts").qi(sParam).i <> iVal) Then jcIn.qi("Alerts").qi("Global").i = 0
            jcIn.qi("Alerts").qi(sParam).i = iVal
        End If

        'Bye-Bye jcAlert
        jcAlert.ZAP()
        jcAlert = Nothing

    End Sub


    Private Sub SaveTimeRestObject()


        Dim iDayIdx As Short, iGroupIdx As Short
        ' When several group nodes are checked, the last one wins. When none is checked,
        ' sGroupNameIs stays empty.
        sGroupNameIs = "" '* Clear group name before loading it from the lstGroups list box
        ' TreeView nodes are indexed from 1, not 0.
        For iGroupIdx = 1 To CShort(lstGroups.Nodes.Count)
            If lstGroups.Nodes(iGroupIdx).Checked Then sGroupNameIs = lstGroups.Nodes(iGroupIdx).Text
        Next iGroupIdx


        For iDayIdx = 0 To 6

            ' All Day takes priority over Set Time. With neither box checked, the day gets
            ' "00000000". In "00001440", 1440 is 24*60, the number of minutes in a day. Keys run
            ' from D0 to D6.
            If chkAllDay(iDayIdx).Checked Then
                jcIs.qi("TimeRest").qi("D" & CStr(iDayIdx)).st = "00001440"
            ElseIf chkSetTime(iDayIdx).Checked = False Then
                jcIs.qi("TimeRest").qi("D" & CStr(iDayIdx)).st = "00000000"
            Else
                jcIs.qi("TimeRest").qi("D" & CStr(iDayIdx)).st = MakeAccessString(txtFromTime(iDayIdx).Text, txtToTime(iDayIdx).Text)

            End If


        Next iDayIdx


    End Sub

    Private Sub InsertNameToPanels()
        ' An error is logged and ends the loop, so panels after the failing one keep "X$".
        On Error GoTo ErrHandler


        Dim i As Short, nPnlCount As Short

        If WizType = "Lock" Then

            ' The loop is inclusive, so the upper bound must equal the top index of Panels.
            ' LoadUserPanels redims Panels to 0..26, which matches 26 for the user wizard.
            nPnlCount = 40 'nPnlCount is used to set the max iteration for the following for loop

        Else
            nPnlCount = 26 '* Adjust nPnlCount if you delete or add panels

        End If

        For i = 0 To nPnlCount
            '* Each Panel's Header and Footer is searched for "X$" (the dummy name stored there by default)
            '* and every occurrence is replaced with the selected wizard name
            Panels(i).Header = Strings.Replace(Panels(i).Header, "X$", sThisLUname, 1, -1)
            Panels(i).Footer = Strings.Replace(Panels(i).Footer, "X$", sThisLUname, 1, -1)
        Next i

        Exit Sub
ErrHandler:
        LogThisIDE("In InsertNameToPanels: " & Err.Number & " " & Err.Description, "", True, "ERROR")

    End Sub
    '* Same method as Insert, but in reverse
    Private Sub UnInsertNamefromPanels()
        '* This sub removes the name and replaces the dummy name
        Dim i As Short, j As Short

        If WizType = "Lock" Then

            j = 40 'j is used to set the max iteration for the following for loop

        Else
            j = 26  '* Adjust j if you delete or add panels

        End If

        For i = 0 To j

            ' Every occurrence of the current name is turned back into "X$", not only the ones
            ' InsertNameToPanels put there. sThisLUname must still hold the name that was
            ' inserted.
            Panels(i).Header = Strings.Replace(Panels(i).Header, sThisLUname, "X$", 1, -1)
            Panels(i).Footer = Strings.Replace(Panels(i).Footer, sThisLUname, "X$", 1, -1)

        Next i

    End Sub

    Private Sub LoadUserPanels()

        ' Indexes 3, 8, 10 and 26 are allocated but not filled here, and no NextIdx or
        ' ControlDefinition target below points to them.
        VB6ArrayMethods.Redim6(Panels, 0, 26)
        ' Only the user-wizard flag is set, so the other wizard flags must be cleared together
        ' with it.
        bUserWizOpen = True   '* True if user wizard
        bLockWizOpen = False
        bConnectWizOpen = False

        With Panels(0)
            .PanelName = "UserWizMode"
            .FrameName = "fraOpt"
            .Header = "How can the User Wizard help you?"
            .Footer = vbCrLf & "Make your selection and click 'Next >>'"
            .ControlQty = 5
            .Events = 5
            .NextIdx = 1
            .ControlDefinition(0) = "Add a new user,1"
            .ControlDefinition(1) = "Edit an existing user, 0"
            .ControlDefinition(2) = "Delete a user, 0"
            .ControlDefinition(3) = "View Recycle Bin, 0"
            .ControlDefinition(4) = "Name new users, 0"
        End With

        With Panels(1)
            .PanelName = "LUname"
            .FrameName = "fraTxt"
            .Header = "Enter information that describes the user:"
            .Footer = "Choose a user name that makes it quite clear who this user is..."
            .ControlQty = 3
            .Events = 7
            .NextIdx = 2


            .ControlDefinition(0) = "User Name:,,14," & 16

            .ControlDefinition(1) = "Full Name:,(optional),50," & 16

            .ControlDefinition(2) = "Company:,(optional),50," & 16

        End With

        With Panels(2)
            .PanelName = "CredType"
            .FrameName = "fraOpt"
            ' "X$" must stay literal in headers and footers, because InsertNameToPanels and
            ' UnInsertNamefromPanels search for exactly this text.
            .Header = "What type of credential will X$ use?"
            .Footer = ""
            .ControlQty = 3
            .Events = 7
            .NextIdx = 5
            .ControlDefinition(0) = "Pushbutton PIN,1"
            .ControlDefinition(1) = "Magstripe, 0"
            .ControlDefinition(2) = "Proxcard/iCLASS, 0"
        End With


        With Panels(4)
            .PanelName = "PINWizLen"
            .FrameName = "fraTxt"
            .Header = "Enter the length of the PIN you wish the Wizard to create," & vbCr & vbLf & "then click 'Next >>'"
            .Footer = "Valid PIN lengths are from 4 to 14 digits."
            .ControlQty = 1
            .Events = 7
            .NextIdx = 9
            .ControlDefinition(0) = "PIN Length:,digits,2," & 1

        End With

        With Panels(5)
            .PanelName = "CredEnterPIN1"
            .FrameName = "fraOpt"
            .Header = "Do you want to enter X$'s PIN or let the wizard create one?"
            .Footer = ""

            .ControlQty = 2
            .Events = 7
            .NextIdx = 9
            .ControlDefinition(0) = "I want to manually enter the PIN, 1"
            .ControlDefinition(1) = "I want the wizard to create one for me, 0"
        End With


        With Panels(6)
            .PanelName = "CredEnterMag"
            .FrameName = "fraTxt"
            .Header = "Swipe X$'s Magstripe card through a connected lock," & vbCr & vbLf & "then click 'Next >>'"
            .Footer = ""

            .ControlQty = 1
            .Events = 7
            .NextIdx = 11
            .ControlDefinition(0) = "Access Code:,,16," & 1

        End With

        With Panels(7)
            .PanelName = "CredEnterProx1"
            .FrameName = "fraTxt"
            .Header = "To enter a Proxcard/iCLASS code you may: " & vbCrLf & " A) Wave X$'s card at a USB connected lock, or" & vbCrLf & " B) Use the Proxcard Entry form"
            .Footer = ""
            .ControlQty = 1
            .Events = 15
            .NextIdx = 11
            .ControlDefinition(0) = "Access Code:,,16," & 1

        End With


        With Panels(9)
            .PanelName = "CredEnterPINManual"
            .FrameName = "fraTxt"
            .Header = "Type and re-type X$'s PIN # in the fields, " & vbCrLf & "then click 'Next >>'"
            .Footer = ""
            .ControlQty = 2
            .Events = 7
            .NextIdx = 11
            .ControlDefinition(0) = "Access Code:,,14," & 1
            .ControlDefinition(1) = "Re-enter:,,14," & 1

        End With


        With Panels(11)
            .PanelName = "SuperYN"
            .FrameName = "fraYN"
            .Header = "Is X$ a supervisor?"
            .Footer = "Supervisors have access to many special features available at the lock"
            .Events = 3
            .NextIdx = 12
            ' On fraYN panels, ControlDefinition(0) and (1) hold the panel indexes reached from
            ' the two answers. Panels without a NextIdx rely on these alone.
            .ControlDefinition(0) = "12"
            .ControlDefinition(1) = "12"

        End With

        With Panels(12)
            .PanelName = "SpecialYN"
            .FrameName = "fraYN"
            .Header = "Do you wish to configure any special attributes for X$? (not typical)"
            .Footer = "Special attributes may include: " & vbCrLf & _
                      "      Passage Mode- The user may keep locks open indefinitely" & vbCrLf & _
                          "      Dual Credential- A second PIN is required to gain access" & vbCrLf & _
                        "      Time Based Restrictions- Access is restricted to specific times"
            .Events = 3
            .NextIdx = 13

            ' 13 continues into the special attributes and 18 skips straight to Summary.
            .ControlDefinition(0) = "13"
            .ControlDefinition(1) = "18"

        End With


        With Panels(13)
            .PanelName = "PassageYN"
            .FrameName = "fraYN"
            .Header = "Can X$ activate passage mode? (not typical)"
            .Footer = " Passage Mode- The user has the ability to keep locks open " & _
                "indefinitely, bypassing the lock open time"
            .Events = 3
            .ControlDefinition(0) = "14"
            .ControlDefinition(1) = "14"
        End With


        With Panels(14)
            .PanelName = "NoPinReqYN"
            .FrameName = "fraYN"
            .Header = "Will X$ need a second PIN for special access? (not typical)"
            .Footer = " Dual Credential- A second PIN is required only if X$ needs access to locks configured for dual credential"
            .Events = 3
            ' 16 leads to DualEntry, whose NextIdx of 15 rejoins the path that 15 takes directly.
            .ControlDefinition(0) = "16"
            .ControlDefinition(1) = "15"
        End With

        With Panels(15)
            .PanelName = "TimeRestYN"
            .FrameName = "fraYN"
            .Header = "Will X$ have time-based restrictions or be a member of a group?"
            .Footer = " Time-based restrictions would limit X$'s access rights to specific times on specific days" & vbCrLf & _
        " If added to a group, this user's access rights are determined by the group's settings"
            .Events = 3
            .ControlDefinition(0) = "17"
            .ControlDefinition(1) = "18"


        End With


        With Panels(16)
            .PanelName = "DualEntry"
            .FrameName = "fraTxt"
            .Header = "Type and re-type X$'s Dual PIN # in the fields, " & vbCrLf & "then click 'Next >>'"
            .Footer = ""
            .ControlQty = 2
            .Events = 7
            .NextIdx = 15
            .ControlDefinition(0) = "Dual PIN:,,14," & 1
            .ControlDefinition(1) = "Re-enter:,,14," & 1

        End With


        With Panels(17)
            .PanelName = "TBRentry"
            .FrameName = "fraPRIRALIX"
            .Events = 7
            .NextIdx = 18

        End With


        With Panels(18)
            .PanelName = "Summary"
            .FrameName = "fraSummary"
            .Events = 19
            .NextIdx = 19
        End With


        With Panels(19)
            .PanelName = "AccessYN"
            .FrameName = "fraYN"
            .Header = "Would you like to assign X$ access to locks at this time?"
            .Footer = ""
            .Events = 0
            .ControlDefinition(0) = "20"
            .ControlDefinition(1) = "21"

        End With


        With Panels(20)
            .PanelName = "AccessEntry"
            .FrameName = "fraAccess"
            .Events = 4
            .NextIdx = 21

        End With


        With Panels(21)
            .PanelName = "AnotherYN"
            .FrameName = "fraYN"
            .Header = "Would you like to add/edit another user?"
            .Footer = ""
            .Events = 0
            ' 1 loops back to LUname for another user, and 22 goes to WhatNext.
            .ControlDefinition(0) = "1"
            .ControlDefinition(1) = "22"

        End With


        With Panels(22)
            .PanelName = "WhatNext"
            .FrameName = "fraCmd"
            .Header = "What would you like to do next?"
            .ControlQty = 3
            .NextIdx = 1
            .Events = 1
            .ControlDefinition(0) = "User Wizard, Return to the User Wizard,1"
            .ControlDefinition(1) = "Connection Wizard, Use Connection Wizard to update a connected lock or to view audit trails,1"
            .ControlDefinition(2) = "Wizard Main, Return to the Wizards main screen,1"

        End With


        With Panels(23)
            .PanelName = "EditUser"
            .FrameName = "fraLst"
            .Header = "User List:"
            .Footer = "Select the user you'd like to edit, then click 'Edit User'"
            .Events = 3
            .ControlQty = 1

            .ControlDefinition(0) = "Edit User"
            .ControlDefinition(3) = "U"
            .NextIdx = 18

        End With

        With Panels(24)
            .PanelName = "RecycleBin"
            .FrameName = "fraRB"
            .Events = 3
            .NextIdx = 0

        End With


        With Panels(25)
            .PanelName = "DeleteUser"
            .FrameName = "fraLst"
            .Header = "User List:"
            .Footer = "To delete a user, select the user's name and click 'Delete User'"
            .Events = 3
            .ControlQty = 1
            .ControlDefinition(0) = "Delete User"
            .ControlDefinition(3) = "U"
            .NextIdx = 0

        End With

    End Sub

End Class
