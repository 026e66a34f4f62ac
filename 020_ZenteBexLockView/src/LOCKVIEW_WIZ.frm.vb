' Holds the panel tables and event handlers for a step-by-step wizard form that adds, edits and
' deletes locks, and for a smaller connection wizard. Each loader fills the shared Panels array
' with one record per screen: its frame, header, footer, control definitions, event value and the
' index of the panel that follows. Each loader also sets the three wizard-open flags so that only
' its own flag is True. Option clicks pick the route by rewriting NextIdx on the current panel,
' which is found through sCurrPanelName and iCurrPanelIdx. List clicks on the audit panel fetch a
' session ID for later use, and key-press handlers drop typed characters that a field's key-type
' mask does not allow.
Imports System.Windows.Forms

Imports DorteTia.VB6Library
Imports DorteTia.LightODBC

Partial Friend Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Filled by lst_Click on the AuditLock panel with the SessionID of the selected lock's
    ''' unarchived log, or left empty when there is none.
    ''' </summary>
    Private sSessionID As String = ""

    Private jcWas As New ZenteBex.JColDLL.jCollection
    Private jcIs As New ZenteBex.JColDLL.jCollection
    Private jcLvDbIs As New ZenteBex.JColDLL.jCollection
    Private jcLvDbWas As New ZenteBex.JColDLL.jCollection

    Private sGroupNameIs As String = ""
    Private sGroupNameWas As String = ""

    Public bProxIsFC As Boolean = False
    Public bProxIs33B As Boolean = False

    Private sOrigLockName As String = ""

    ''' <summary>
    ''' Runs once, before the first frmWiz is created, so the VB6 support library is initialized
    ''' before any form code uses it.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <DebuggerNonUserCode()> _
    Public Sub New()
        ' The base VB6Form constructor must run before InitializeComponents builds the controls.
        MyBase.New()
        InitializeComponents()
    End Sub

#Region "Panels"

    ''' <summary>
    ''' Builds the lock wizard's screen table. Each panel's NextIdx, or its Y/N entries, holds the
    ''' array index of the following screen. The route is therefore fixed by these numbers and can
    ''' later be changed at run time by opt_Click and GetNextPanelUSB.
    ''' </summary>
    Private Sub LoadLockPanels()

        ' Sizes Panels for indices 0 through 40. Indices this routine never assigns, such as 24,
        ' 26, 31, 34, 36 and 39, are left unconfigured here.
        Call VB6ArrayMethods.Redim6(Panels, 0, 40)

        ' Marks the lock wizard as the open one and clears the other two flags. LoadConnectPanels
        ' does the reverse.
        bUserWizOpen = False
        bLockWizOpen = True
        bConnectWizOpen = False

        ' Start screen. opt_Click replaces NextIdx with 40, 23, 25 or 0 depending on the mode
        ' chosen, so the NextIdx of 1 set here is only the starting value.
        With Panels(0)
            .PanelName = "LockWizMode"
            .FrameName = "fraOpt"
            .Header = "How can the Lock Wizard help you?"
            .Footer = vbCrLf & "Make your selection and click 'Next >>'"

            .ControlQty = 4
            .Events = 5
            .NextIdx = 1

            ' Option entries are a caption followed by a 1 or 0 flag, and only the first option
            ' carries 1.
            .ControlDefinition(0) = "Add a new lock, 1"
            .ControlDefinition(1) = "Edit an existing lock, 0"
            .ControlDefinition(2) = "Delete a lock, 0"
            .ControlDefinition(3) = "Name new locks, 0"
        End With

        ' Reached from the Add choice. opt_Click sets NextIdx to 1 for manual setup, or to 99 with
        ' bAutoMode True for auto setup.
        With Panels(40)
            .PanelName = "AutoManual"
            .FrameName = "fraOpt"
            .Header = "How would you like to add a lock to the system?"
            .Footer = "Auto Configuration:" & vbCrLf & "     The Wizard will show you how to let the lock do the work." & vbCrLf & "Manual Configuration:" & vbCrLf & "     The Wizard will step you through manual lock configuration." & vbCrLf & vbCrLf & "To Auto Configure, a USB connection to the lock is required." & vbCrLf & "In either case, you must know the lock's Serial Number and Setup Code to continue."

            .ControlQty = 2
            .Events = 7
            .NextIdx = 1

            .ControlDefinition(0) = "Auto Configuration,1"
            .ControlDefinition(1) = "Manual Configuration,0"
        End With

        With Panels(38)
            ' A NextIdx of 38 points back at this same panel, so Next keeps the user here unless
            ' another routine, such as GetNextPanelUSB, supplies a different index.
            .PanelName = "PleaseConnectUSB"
            .FrameName = "fraTxt"
            .Header = ""
            .Footer = "Please connect the new lock to the PC with a USB connection, then click 'Next'"
            .ControlQty = 0

            .Events = 7
            .NextIdx = 38
        End With

        With Panels(37)
            .PanelName = "ThisOne"
            .FrameName = "fraYN"
            ' The '?' is a placeholder: GetNextPanelUSB rewrites this header with the serial
            ' number it actually finds.
            .Header = "Lock Serial Number ? is currently connected;" & vbCrLf & vbCrLf & "Is this the lock you wish to add to the system?"
            .Footer = ""

            .Events = 1
            .NextIdx = 35
            ' The two entries are the next panel indices for the two answers, 35 (setup mode) or
            ' 38 (connect USB), following the N/Y order noted on the other fraYN panels.
            .ControlDefinition(0) = "35"
            .ControlDefinition(1) = "38"
        End With

        With Panels(35)
            .PanelName = "ClearSetup"
            .FrameName = "fraTxt"
            .Header = "Place the lock into Setup Mode, " & vbCrLf & "then click 'Next >>'"
            .Footer = "To enter Setup Mode:" & vbCrLf & "Press and Hold 'Clear' until the 'Enter Setup Code' screen appears and" & vbCrLf & "follow the on-screen instructions to put the lock into setup mode."

            .ControlQty = 0
            .Events = 7
            .NextIdx = 32
        End With

        With Panels(32)
            .PanelName = "UsbUpdateFail"
            .FrameName = "fraTxt"
            .Header = "Update FAILED!" & vbCrLf & "     click 'Next' to start over"
            .Footer = "Possible causes of update failure:" & vbCrLf & "The lock was not in Setup Mode, the lock was busy, or the communication cable disconnected"
            .ControlQty = 0
            .Events = 7
            .NextIdx = 38
            .RedirectPrevIdx = 100
        End With

        With Panels(1)
            .PanelName = "LUname"
            .FrameName = "fraTxt"
            .Header = "Enter information that describes the lock:"
            .Footer = "It is best to choose a lock name that clearly identifies this lock"

            .ControlQty = 2
            .Events = 7
            .NextIdx = 2

            ' Text-field entries read as label, hint, length and key-type mask. The mask is
            ' converted with CInt and uses the same ValidKeyType constants that txt_KeyPress
            ' tests.
            .ControlDefinition(0) = "Lock Name:,,14," & CInt(ValidKeyTypeName)
            .ControlDefinition(1) = "Lock Location:,(optional),50," & CInt(ValidKeyTypeName)

        End With

        With Panels(2)
            .PanelName = "EnterSnSetupCode"
            .FrameName = "fraTxt"
            .Header = "Enter the lock's serial number and " & vbCrLf & "the lock's Setup Code, " & vbCrLf & "then click 'Next >>'"
            .Footer = "Obtain these numbers from the sticker set provided with the lock." & vbCrLf & "Be careful entering these numbers! An error here could prevent the lock from connecting to the system database."

            .ControlQty = 2
            .Events = 7
            .NextIdx = 3

            ' The serial number field accepts digits only and allows 16 characters, matching the
            ' hint. The setup code field also allows up to 14 characters, but its numbers are
            ' digits only.
            .ControlDefinition(0) = "Serial Number:,(16 digits),16," & CInt(ValidKeyTypeNum)
            .ControlDefinition(1) = "Setup Code:,(2 to 14 digits),14," & CInt(ValidKeyTypeNum)

        End With

        With Panels(3)
            .PanelName = "ReaderType"
            .FrameName = "fraOpt"
            .Header = "What type of card reader does X$ have?"
            .Footer = ""

            .ControlQty = 3
            .Events = 7
            .NextIdx = 30

            .ControlDefinition(0) = "Pushbutton keypad only,1"
            .ControlDefinition(1) = "Magstripe and keypad, 0"
            .ControlDefinition(2) = "Proxcard\iCLASS and keypad, 0"

        End With

        With Panels(30)
            .PanelName = "SpecialManuf"
            .FrameName = "fraTxt"
            .Header = "Is this lock of special manufacture?" & vbCrLf & "If so, enter the manufacturer below." & vbCrLf & "then click 'Next >>'"
            .Footer = "Provided this lock is a retrofit product, the above field should be left blank." & vbCrLf & "Certain manufacturers have features that are activated by entering the correct information above." & vbCrLf & "If this does not apply, click Next>>"

            .ControlQty = 1
            .Events = 7
            .NextIdx = 33

            ' The mask adds the Alpha and Num bits, so txt_KeyPress accepts both letters and
            ' digits in this field.
            .ControlDefinition(0) = "Manufacturer:,,12," & CInt(ValidKeyTypeAlpha + ValidKeyTypeNum)

        End With

        With Panels(33)  '  Newly Added 2013.02.19
            .PanelName = "GalletecTimes"
            .FrameName = "fraGalletecTimes"
            .Header = "Configure the Time-specific Autolock and Relock Alarm Warning features below"
            .Footer = "These special features are courtesy of Galletec"

            .Events = 7
            .NextIdx = 4

        End With

        With Panels(4)
            .PanelName = "Latches"
            .FrameName = "fraCmb"
            .Header = "What type of latches are in use on X$?" & vbCrLf & " (Standard Latch is typical)"
            .Footer = "If you are using only one latch then configure Latch1; if you have dual latches then check 'Dual Latch' and set up Latch2's behavior as well. "
            .ControlQty = 3

            .Events = 7
            .NextIdx = 5

            ' Combo entries start with the label and list the choices after it, each separated by
            ' a comma.
            .ControlDefinition(0) = "Latch 1 Type:,Standard Latch,Deadbolt Latch,Heavy Duty Strike,Medium Duty Strike,Light Duty Strike"
            .ControlDefinition(1) = "Latch 2 Type:,Standard Latch,Deadbolt Latch,Heavy Duty Strike,Medium Duty Strike,Light Duty Strike"
            .ControlDefinition(2) = "Latch 2 Behavior:,Open with Latch 1,Open with Dual Credential,Independent Latch"

        End With

        With Panels(5)
            .PanelName = "AuxSwitchYN"
            .FrameName = "fraYN"
            .Header = "Does X$ have a door switch? (not common)"
            .Footer = "If the lock is equipped with a door switch the lock can monitor and log door events and can be configured to sound alarms or send alerts"

            .Events = 3
            ' Both indices differ, so the answer on this panel changes the route: one answer goes
            ' to 28 (DoorAlarm) and the other to 6 (OpenTime).
            .ControlDefinition(0) = "28"     '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "6"      '          Next Panelkey if response is "Y"
        End With


        With Panels(28)  '  Newly Added 2013.02.19
            .PanelName = "DoorAlarm"
            .FrameName = "fraDoorAlarm"
            .Header = "Configure the door switch to provide alarms as required"
            .Footer = "You may set X$ to alarm if it detects unauthorized entry and/or if the door is left ajar for a period of time you specify." & vbCrLf & vbCrLf & "You may also modify the alarm volume"

            .Events = 7
            .NextIdx = 6

        End With

        With Panels(6)
            .PanelName = "OpenTime"
            .FrameName = "fraTxt"
            .Header = "Enter the lock open time in seconds"
            .Footer = "The lock will remain open for the designated time; enter zero for infinite."

            .ControlQty = 1
            .Events = 7
            .NextIdx = 7

            .ControlDefinition(0) = "Open Time:,seconds,5," & CInt(ValidKeyTypeNum)
        End With


        With Panels(7)
            .PanelName = "Voltage"
            .FrameName = "fraCmb"
            .Header = "What is the lock's operating voltage?"
            .Footer = ""

            .ControlQty = 1
            .Events = 7

            ' When IsAccessDb is True, the LanYN and LanTimes panels (8 and 9) are skipped and the
            ' wizard goes straight to LockOutYN at 10.
            If IsAccessDb Then
                .NextIdx = 10
            Else
                .NextIdx = 8
            End If

            .ControlDefinition(0) = "Lock Voltage:,6 volts (4 batteries),9 volts (6 batteries),12 volts (8 batteries)"

        End With

        With Panels(8)
            .PanelName = "LanYN"
            .FrameName = "fraYN"
            .Header = "Will X$ communicate with a server through an ethernet or wireless LAN module?"
            .Footer = ""
            .Events = 3
            ' The two answers lead to LanTimes (9) or LockOutYN (10). The LanTimes panel itself
            ' always continues to 10.
            .ControlDefinition(0) = "9"      '     Next Panelkey if response is "N"
            .ControlDefinition(1) = "10"     '     Next Panelkey if response is "Y"
        End With

        With Panels(9)
            .PanelName = "LanTimes"
            .FrameName = "fraLanTimes"
            .Events = 7
            .NextIdx = 10
        End With

        With Panels(10)
            .PanelName = "LockOutYN"
            .FrameName = "fraYN"
            .Header = "Do you want to enable bad credential lock out on X$? (not typical)"
            .Footer = "If enabled, the lock can prevent further attempts if too many invalid credentials are presented too often"

            .Events = 3
            ' The two answers lead to the LockOut values panel (11) or straight to KeyBeep (29).
            ' Panel 11 also continues to 29.
            .ControlDefinition(0) = "11"     '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "29"     '          Next Panelkey if response is "Y"
        End With

        With Panels(11)
            .PanelName = "LockOut"
            .FrameName = "fraTxt"
            .Header = "Enter the lockout values:"
            .Footer = "If the number of failed access attempts takes place within a certain amount of time, the lock will not accept any credentials for the specified period of time."

            .ControlQty = 3
            .Events = 7
            .NextIdx = 29

            .ControlDefinition(0) = "After,bad attempts,2," & CInt(ValidKeyTypeNum)
            .ControlDefinition(1) = "in,minutes,2," & CInt(ValidKeyTypeNum)
            .ControlDefinition(2) = "lock out for,minutes,2," & CInt(ValidKeyTypeNum)

        End With

        With Panels(29)
            .PanelName = "KeyBeep"
            .FrameName = "fraCmb"
            .Header = "What would you like the beep volume for key depressions to be? "
            .Footer = "Set the key depression volume; choose '0' for mute"

            .ControlQty = 1

            .Events = 7
            .NextIdx = 12

            .ControlDefinition(0) = "Key Depression Volume:,0 - OFF,1 - Quiet,2,3,4,5 - Medium,6,7,8,9 - Loud"
        End With

        With Panels(12)
            .PanelName = "SpecialYN"
            .FrameName = "fraYN"
            .Header = "Do you wish to alter the default settings of any special attributes for X$?"
            .Footer = "Special attributes include: " & vbCrLf & "      Lock Secure- Will not unlock with a low battery (default ON)"

            .Events = 3
            .NextIdx = 13
            ' The answers lead either into the attribute questions starting at TempLockYN (13) or
            ' straight to Summary (18). The NextIdx of 13 matches the first entry.
            .ControlDefinition(0) = "13"      '         Next Panelkey if response is "N"
            .ControlDefinition(1) = "18"      '         Next Panelkey if response is "Y"
        End With

        With Panels(13)
            .PanelName = "TempLockYN"
            .FrameName = "fraYN"
            .Header = "Is X$ a temperature lock?"
            .Footer = "If the lock is equipped with a temperature probe it can monitor and log temperature"

            .Events = 3
            ' The two answers lead to TempConfig (27) or to BattProtectYN (14). Panel 27 also
            ' continues to 14.
            .ControlDefinition(0) = "27"     '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "14"     '          Next Panelkey if response is "Y"
        End With

        With Panels(27)
            .PanelName = "TempConfig"
            .FrameName = "fraTempConfig"
            .Header = "Configure lock X$'s temperature monitoring behavior below"
            .Footer = "All times on this form are expressed in minutes"

            .Events = 7
            .NextIdx = 14

        End With

        With Panels(14)
            .PanelName = "BattProtectYN"
            .FrameName = "fraYN"
            .Header = "Will lock operate in Lock Secure mode? (typical)"
            .Footer = "Select 'Yes' to prevent the lock from opening when battery power is low"

            .Events = 3
            ' Both entries are 15, so this answer does not change the route. Panels 15, 16 and 17
            ' are built the same way and end at Summary (18).
            .ControlDefinition(0) = "15"    '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "15"    '          Next Panelkey if response is "Y"
        End With

        With Panels(15)
            .PanelName = "PowerSaveYN"
            .FrameName = "fraYN"
            .Header = "Will the LCD on X$ turn off to conserve battery power during periods of inactivity? (typical)"
            .Footer = "Select 'Yes' to set the LCD to conserve battery power"

            .Events = 3
            .ControlDefinition(0) = "16"    '         Next Panelkey if response is "N"
            .ControlDefinition(1) = "16"    '         Next Panelkey if response is "Y"
        End With

        With Panels(16)
            .PanelName = "PassageYN"
            .FrameName = "fraYN"
            .Header = "Will X$ allow passage mode? (not typical)"
            .Footer = "Passage Mode enabled users have the ability to keep locks open indefinitely, bypassing the lock open time"

            .Events = 3
            .ControlDefinition(0) = "17"    '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "17"    '          Next Panelkey if response is "Y"
        End With

        With Panels(17)
            .PanelName = "NoPinReqYN"
            .FrameName = "fraYN"
            .Header = "Will X$ disregard a second PIN? (not typical)"
            .Footer = "The second PIN will not be required for a dual credential user to access this lock"

            .Events = 3
            .ControlDefinition(0) = "18"    '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "18"    '          Next Panelkey if response is "Y"
        End With

        With Panels(18)
            .PanelName = "Summary"
            .FrameName = "fraSummary"
            ' The events value here is 19, which is unlike the 0 to 7 values used by the other
            ' panels.
            .Events = 19
            .NextIdx = 19
        End With

        With Panels(19)
            .PanelName = "AccessYN"
            .FrameName = "fraYN"
            .Header = "Would you like to assign access rights to lock X$ at this time?"
            .Footer = ""

            .Events = 0
            ' After Summary, the two answers lead to AccessEntry (20) or AnotherYN (21).
            ' AccessEntry also continues to 21.
            .ControlDefinition(0) = "20"    '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "21"    '          Next Panelkey if response is "Y"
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
            .Header = "Would you like to add or edit another lock?"
            .Footer = ""
            .Events = 0
            ' The two answers lead back to the LUname panel (1) or to the WhatNext command panel
            ' (22).
            .ControlDefinition(0) = "1"     '          Next Panelkey if response is "N"
            .ControlDefinition(1) = "22"    '          Next Panelkey if response is "Y"
        End With

        With Panels(22)
            .PanelName = "WhatNext"
            .FrameName = "fraCmd"

            .Header = "What would you like to do next?"
            .ControlQty = 3
            .NextIdx = 1
            .Events = 1

            ' Command entries read as button caption, description and a 1/0 flag, and only the
            ' first entry is flagged here.
            .ControlDefinition(0) = "Add/Edit a Lock, Add or Edit another lock,1"
            .ControlDefinition(1) = "Connection Wizard, Use Connection Wizard to update a connected lock or to view audit trails,0"
            .ControlDefinition(2) = "Wizard Main, Return to the Wizard main screen,0"
        End With

        With Panels(23)
            ' Reached from the Edit choice in LockWizMode. It continues to Summary (18).
            .PanelName = "EditLock"
            .FrameName = "fraLst"
            .Header = "Lock List:"
            .Footer = "Select the lock you'd like to edit, then click 'Next'"
            .Events = 3
            .NextIdx = 18

            .ControlQty = 1

            .ControlDefinition(0) = "Edit Lock"
            ' The definition skips indices 1 and 2 and sets index 3 to "L". DeleteLock and
            ' AuditLock do the same.
            .ControlDefinition(3) = "L"

        End With


        With Panels(25)
            ' Reached from the Delete choice in LockWizMode. Its NextIdx of 0 returns to the start
            ' screen.
            .PanelName = "DeleteLock"
            .FrameName = "fraLst"
            .Header = "Lock List:"
            .Footer = "To delete a lock, select the lock's name and click 'Delete Lock'"

            .ControlQty = 1

            .ControlDefinition(0) = "Delete Lock"
            .ControlDefinition(3) = "L"

            .Events = 3
            .NextIdx = 0
        End With

    End Sub
    ''' <summary>
    ''' Builds the connection wizard's table. Only panels 0 and 1 are filled, and rebuilding Panels
    ''' replaces the lock wizard's table.
    ''' </summary>
    Private Sub LoadConnectPanels()

        ' Sizes Panels for indices 0 through 5. This routine sets only 0 and 1, so indices 2 to 5
        ' stay unconfigured.
        Call VB6ArrayMethods.Redim6(Panels, 0, 5)

        ' Marks the connection wizard as the open one, so the lock and user wizard flags are
        ' cleared.
        bUserWizOpen = False
        bLockWizOpen = False
        bConnectWizOpen = True

        With Panels(0)
            .PanelName = "ConnectWiz"
            .FrameName = "fraCmd"
            .Header = "What would you like to do with the Connection Wizard?"
            .Footer = ""

            .ControlQty = 4
            .NextIdx = 1
            .Events = 1

            ' Unlike the lock wizard's command panel, every command entry here carries the flag 1.
            .ControlDefinition(0) = "Update Lock Now, Update a connected lock,1"
            .ControlDefinition(1) = "Out of Sync List, View list of all locks requiring update,1"
            .ControlDefinition(2) = "View Audit Trails, View the audit trails of any lock,1"
            .ControlDefinition(3) = "Wizard Main, Return to the main Wizard screen,1"
        End With

        ' AuditLock returns to panel 0, and its list clicks are handled by lst_Click.
        With Panels(1)
            .PanelName = "AuditLock"
            .FrameName = "fraLst"
            .Header = "Select a lock and click 'View Current' to view that lock's current audit trail or click 'Show Archives' to select from a list of all archived logs"
            .Footer = ""
            .NextIdx = 0

            .Events = 3
            .ControlQty = 2

            .ControlDefinition(0) = "View Current"
            .ControlDefinition(1) = "Show Archives"
            .ControlDefinition(3) = "L"
        End With


    End Sub
#End Region

    ''' <summary>
    ''' Acts only while the AuditLock panel is showing, and list clicks on any other panel do
    ''' nothing.
    ''' </summary>
    Private Sub lst_Click() Handles lst.Click

        Dim iRs As New ADORecordset()
        Dim sLsn As String = ""

        If sCurrPanelName = "AuditLock" Then    '    pull the session
            ' Cleared first, so a lock with no unarchived log leaves sSessionID empty rather than
            ' keeping the previous lock's value.
            sSessionID = ""
            sLsn = GetLsnFromName(lst.Text)
            ' Converts the displayed lock name to its serial number, then reads from
            ' EntryLogHistory. Single quotes are doubled so the value stays inside the SQL
            ' literal; for example, a value such as 12'34 becomes 12''34.
            iRs.Open(String.Format("SELECT SessionID FROM EntryLogHistory WHERE LockSN = '{0}' AND Archived=0", Replace(sLsn, "'", "''")), db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)
            ' Only the first matching row is used. If several unarchived rows share the serial
            ' number, the rest are ignored.
            If Not iRs.EOF Then sSessionID = iRs.Fields("SessionID").Value
            iRs.Close()
            iRs = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fills the read-only user fields from the UserDef row whose UserName matches the selected
    ''' list text. When no row matches, the text boxes keep their earlier contents.
    ''' </summary>
    Private Sub lstUserEditRB_Click() Handles lstUserEditRB.Click
        ' This routine would simply show the relationship between a user and a particular lock
        ' more for information purposes...Technicaly, there are no attributes for this kind of relationship

        Dim ors As New ADORecordset()

        ' The user name is quoted the same way as in lst_Click, with each single quote doubled.
        ors.Open(String.Format("SELECT * FROM UserDef WHERE UserName = '{0}'", Replace(lstUserEditRB.Text, "'", "''")), db, ADOCursorTypeEnum.adOpenStatic, ADOLockTypeEnum.adLockReadOnly)

        If Not ors.EOF Then
            With ors
                txtUserNameRB.Text = .Fields("UserName").Value

                ' Null columns become empty strings, so a user with no stored full name or company
                ' clears those boxes.
                If VB6VariantMethods.IsNull6(.Fields("Fullname").Value) = True Then
                    txtFullNameRB.Text = ""
                Else
                    txtFullNameRB.Text = .Fields("Fullname").Value
                End If

                If VB6VariantMethods.IsNull6(.Fields("Company").Value) = True Then
                    txtCompanyRB.Text = ""
                Else
                    txtCompanyRB.Text = .Fields("Company").Value
                End If

                ' The credential description comes from matching the PINType code against
                ' ProductHelper.AccessTypes. If PINType is Null or no code matches, txtCredType
                ' keeps its previous text.
                If Not VB6VariantMethods.IsNull6(.Fields("PINType").Value) Then
                    Dim at As IxlaLix.Helper.AccessType = IxlaLix.Helper.ProductHelper.AccessTypes.FirstOrDefault(Function(e) e.Code = CStr(.Fields("PINType").Value))
                    If at IsNot Nothing Then txtCredType.Text = at.Description
                End If

            End With
        End If

        ' The recordset is closed whether or not a row was found.
        ors.Close()
    End Sub

    ''' <summary>
    ''' Routes the wizard by rewriting NextIdx on the current panel, so the option just clicked
    ''' decides where Next goes. Panel names or indices not matched below leave NextIdx unchanged.
    ''' </summary>
    Private Sub opt_Click(ByRef Index As Short)
        Select Case sCurrPanelName

            Case "CredEnterPIN1"
                Select Case Index
                    Case 1 : Panels(iCurrPanelIdx).NextIdx = 4   '    the id number Pointer
                    Case 0 : Panels(iCurrPanelIdx).NextIdx = 9
                End Select

            Case "LockWizMode"
                Select Case Index
                    Case 0
                        ' Only the Add choice resets the lock objects, with an empty argument,
                        ' before the wizard moves to AutoManual (40).
                        Call InitializeLockObjects("")
                        Panels(iCurrPanelIdx).NextIdx = 40
                        WizMode = "Add"
                    Case 1
                        Panels(iCurrPanelIdx).NextIdx = 23 '        Edit Lock
                        WizMode = "Edit"
                    Case 2
                        Panels(iCurrPanelIdx).NextIdx = 25 '        Delete Lock
                        WizMode = "Delete"
                    Case 3
                        ' NameNew sends NextIdx back to 0, the start panel itself.
                        Panels(iCurrPanelIdx).NextIdx = 0
                        WizMode = "NameNew"
                End Select

            Case "AutoManual"

                Select Case Index
                    Case 0
                        bAutoMode = True
                        ' Auto mode sets NextIdx to 99, which lies beyond the table's 0 to 40
                        ' range. Manual mode goes to LUname (1).
                        Panels(iCurrPanelIdx).NextIdx = 99
                    Case 1
                        bAutoMode = False
                        Panels(iCurrPanelIdx).NextIdx = 1
                End Select

            Case "UserWizMode"      '           figure out what the user wants to do with the wizard
                Select Case Index
                    Case 0
                        Call InitializeUserObjects("")
                        Panels(iCurrPanelIdx).NextIdx = 1
                        WizMode = "Add"
                    Case 1
                        Panels(iCurrPanelIdx).NextIdx = 23
                        WizMode = "Edit"
                    Case 2
                        Panels(iCurrPanelIdx).NextIdx = 25
                        WizMode = "Delete"
                    Case 3                                '        Recycle
                        Panels(iCurrPanelIdx).NextIdx = 24
                        WizMode = "Recycle"
                    ' Any index above 3 falls here, so any extra option beyond the first four
                    ' selects NameNew.
                    Case Else                             '        Name New Users it is!
                        Panels(iCurrPanelIdx).NextIdx = 0
                        WizMode = "NameNew"
                End Select

            Case "CredType"   '   decide what credential to assign to enroll
                Select Case Index
                    Case 0 : Panels(iCurrPanelIdx).NextIdx = 5   '    Mag Card
                    Case 1 : Panels(iCurrPanelIdx).NextIdx = 6   '    iCLASS
                    ' Any index of 2 or higher selects this branch.
                    Case Else : Panels(iCurrPanelIdx).NextIdx = 7  '  HID Prox
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Picks the next USB panel. With no connected serial number it returns 38 (PleaseConnectUSB).
    ''' Otherwise it puts the number into panel 37's header and returns 37.
    ''' </summary>
    Private Function GetNextPanelUSB() As Short

        '   figures out which panel to go to based on whether or not a lock
        '   having an SN equal to something other than Null

        Dim sCurrLsnFound As String = ModTCP.GetConnectedLsn("Multiple locks are connected.", True)

        ' An empty serial number means no lock was found, so the wizard stays on the connect
        ' screen.
        If sCurrLsnFound = "" Then
            Return 38
        Else
            ' Both branches of the GetLockName test set the same header text and return 37.
            If GetLockName(sCurrLsnFound, True) = "" Then
                ' For a serial number such as 1234567890123456, the header becomes "Lock Serial
                ' Number 1234567890123456 is currently connected;" followed by the question.
                Panels(37).Header = "Lock Serial Number " & sCurrLsnFound & _
                              " is currently connected;" & vbCrLf & vbCrLf & _
                              "Is this the lock you wish to add to the system?"
                Return 37
            Else
                Panels(37).Header = "Lock Serial Number " & sCurrLsnFound & _
                    " is currently connected;" & vbCrLf & vbCrLf & _
                    "Is this the lock you wish to add to the system?"
                Return 37
            End If
        End If

    End Function

    ''' <summary>
    ''' Keeps a key if any character class enabled in the field's mask matches it. For example, with
    ''' only the Num bit set, '5' passes the first test and is kept, while 'A' fails every test and
    ''' is zeroed.
    ''' </summary>
    Private Sub txt_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)

        ' Each level is entered only when its class is either disabled in the mask or does not
        ' match the key. Reaching the innermost level therefore means no enabled class accepted
        ' the character.
        If (ValidKeyType(Index) And ValidKeyTypeNum) = 0 OrElse Not AscIsNumeric(KeyAscii) Then
            If (ValidKeyType(Index) And ValidKeyTypeAlpha) = 0 OrElse Not AscIsAlpha(KeyAscii) Then
                If (ValidKeyType(Index) And ValidKeyTypeBC) = 0 OrElse Not AscIsBarCode(KeyAscii) Then
                    If (ValidKeyType(Index) And ValidKeyTypeHex) = 0 OrElse Not AscIsHex(KeyAscii) Then
                        ' Fields with the Name bit get a final pass through FilterKeyPressForName,
                        ' which decides the key's value. All other fields have the key set to 0,
                        ' which cancels it.
                        If (ValidKeyType(Index) And ValidKeyTypeName) <> 0 Then
                            KeyAscii = FilterKeyPressForName(KeyAscii)
                        Else
                            KeyAscii = 0
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The time-specific autolock minutes box accepts only characters that AscIsNumeric approves,
    ''' and every other key is zeroed.
    ''' </summary>
    Private Sub txtTSALmins_KeyPress(ByRef KeyAscii As Short) Handles txtTSALmins.KeyPress
        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
        End If
    End Sub

    ''' <summary>
    ''' The hours box uses the same digit-only rule as the minutes box.
    ''' </summary>
    Private Sub txtTSALhrs_KeyPress(ByRef KeyAscii As Short) Handles txtTSALhrs.KeyPress
        If Not AscIsNumeric(KeyAscii) Then
            KeyAscii = 0
        End If
    End Sub

End Class
