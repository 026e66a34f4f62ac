' Validates and stores the wizard's current panel, chosen by sCurrPanelName. ValidatedPanelUser
' and ValidatedPanelLock check the txt fields, show a message box and select the offending text on
' failure. SavePanel then routes by WizType, and SavePanelUser writes the values into jcIs and
' jcLvDbIs. The save routines do not trim, so they depend on validation having already trimmed the
' text boxes. sThisLUname, stored when the LUname panel is saved, is passed to the credential
' uniqueness checks on later panels.
Imports DorteTia.VB6Library.VB6Methods

Partial Friend Class frmWiz
    Inherits DorteTia.VB6Library.VB6Form

    ''' <summary>
    ''' Returns True when the current user panel passes. A panel with no case here always passes
    ''' because bFailed stays False.
    ''' </summary>
    Private Function ValidatedPanelUser() As Boolean
        'error checks each LockView User screen; return true (if OK) if panel is ok, return false and select text if there's an error
        Dim bFailed As Boolean = False
        Select Case sCurrPanelName
            Case "LUname"
                txt(0).Text = Trim(txt(0).Text)
                txt(1).Text = Trim(txt(1).Text)
                txt(2).Text = Trim(txt(2).Text)
                Debug.WriteLine("<<entered LUname; checking duplicate user name")
                ' The duplicate-name check runs only in Add mode. In other modes the trimmed name
                ' is accepted as is.
                If WizMode = "Add" And bFailed = False Then
                    bFailed = Not ValidateUserName(txt(0).Text, True, False)
                    If bFailed Then Debug.WriteLine("<<ended LUname")
                End If
            Case "CredEnterProx1"
                txt(0).Text = Trim(txt(0).Text)
                Debug.WriteLine("<<entered CredEnterProx1")
                ' The credential type is picked in a fixed order: FC if bProxIsFC, else FD if
                ' bProxIs33B, else AC. SavePanelUser uses the same order, so the stored value is
                ' encrypted with the same type code that was checked.
                If bProxIsFC Then
                    If CredIsUnique(EncryptCredType(txt(0).Text, "FC"), sThisLUname) = False Then
                        bFailed = True
                        Debug.WriteLine("<<ended CredEnterProx1 failed: FC not unique")
                    End If
                ElseIf bProxIs33B Then
                    If CredIsUnique(EncryptCredType(txt(0).Text, "FD"), sThisLUname) = False Then
                        bFailed = True
                        Debug.WriteLine("<<ended CredEnterProx1 failed: FD not unique")
                    End If
                Else
                    ' Only the AC branch runs ValidCred before the uniqueness check. FC and FD are
                    ' checked for uniqueness alone.
                    If ValidCred(txt(0).Text, "AC", False) Then
                        If CredIsUnique(EncryptCredType(txt(0).Text, "AC"), sThisLUname) = False Then bFailed = True
                    Else
                        bFailed = True
                    End If
                    If bFailed Then Debug.WriteLine("<<ended CredEnterProx1: AC not unique")
                End If
            Case "CredEnterMag"
                txt(0).Text = Trim(txt(0).Text)
                Debug.WriteLine("<<entered CredEnterMag")
                ' VB's Or does not short-circuit, so CredIsUnique is still called when ValidCred
                ' fails. The panel fails if either test fails.
                bFailed = Not ValidCred(txt(0).Text, "AB", False) Or CredIsUnique(EncryptCredType(txt(0).Text, "AB"), sThisLUname) = False
                If bFailed Then Debug.WriteLine("<<ended CredEnterMag: AB not unique")
            Case "CredEnterPINManual"
                txt(0).Text = Trim(txt(0).Text)
                txt(1).Text = Trim(txt(1).Text)
                Debug.WriteLine("<<entered CredEnterPINManual")
                ' The PIN-match test below runs only after format and uniqueness pass, so at most
                ' one problem is reported at a time.
                bFailed = Not ValidCred(txt(0).Text, "EA", False) Or CredIsUnique(EncryptCredType(txt(0).Text, "EA"), sThisLUname) = False
                If bFailed Then
                    Debug.WriteLine("<<ended CredEnterPINManual EA not unique")
                ElseIf Not txt(0).Text = txt(1).Text Then
                    'EA=PIN; the 2nd PIN is just an error check
                    MsgBox6("The two PIN fields do not match.", vbOKOnly, "Please Re-enter PINs")
                    bFailed = True
                    Debug.WriteLine("<<ended CredEnterPINManual confirm PIN mismatch")
                End If
            Case "PINWizLen"
                ' Val returns 0 for empty or non-numeric text, which fails the lower bound. Val
                ' reads only the leading number, so "12abc" is taken as 12 and passes.
                If Val(txt(0).Text) < 4 Or Val(txt(0).Text) > 14 Then
                    MsgBox6("Pushbutton Pin length must be a value from 4 to 14 inclusive!", vbOKOnly, "Invalid Entry")
                    bFailed = True
                End If
            Case "DualEntry"
                txt(0).Text = Trim(txt(0).Text)
                txt(1).Text = Trim(txt(1).Text)
                If Not txt(0).Text = txt(1).Text Then
                    MsgBox6("The two PIN fields do not match.", vbOKOnly, "Please Re-enter PINs")
                    bFailed = True
                Else
                    ' The Dual PIN is encrypted as EA and compared with the primary credential
                    ' stored in jcLvDbIs "PIN".
                    If jcLvDbIs.qi("PIN").st = EncryptCredType(txt(0).Text, "EA") Then
                        MsgBox6("The Dual PIN cannot match the user's primary PIN.", vbOKOnly, "Enter Another Dual PIN")
                        bFailed = True
                    Else
                        ' The check against other users' dual PINs runs only when IsUniqueDual is
                        ' set.
                        If IsUniqueDual Then
                            If DualIsUnique(EncryptCredType(txt(0).Text, "EA"), sThisLUname, True) = False Then bFailed = True
                        End If
                    End If
                End If
            Case "TBRentry"
                ' Returning here skips the SelectText step below.
                Return ValidatePRIRALIX() 'special cases where there may be more than one panel to process go to separate function
        End Select

        ' Every user-panel failure selects txt(0), whichever field caused it.
        If bFailed Then
            SelectText(txt(0))
            ValidatedPanelUser = False
        Else
            ValidatedPanelUser = True
        End If

    End Function
    ''' <summary>
    ''' Unlike the user version, each failing branch selects its own field. The Galletec, LAN and
    ''' temperature panels delegate to helpers that receive the form.
    ''' </summary>
    Private Function ValidatedPanelLock() As Boolean
        'error checks each LockChips screen; return true (if OK) if panel is ok, return false and select text if there's an error
        Dim bPanelOK As Boolean = True
        Select Case sCurrPanelName
            Case "LUname"
                ' The second argument is True only when the entered name differs from
                ' sOrigLockName. An unchanged name is checked with False.
                If Not ValidateLockName(txt(0).Text, txt(0).Text <> sOrigLockName, False) Then
                    SelectText(txt(0))
                    bPanelOK = False
                End If
            Case "EnterSnSetupCode"
                ' The serial length must be exactly 16 per Len6, and the setup code must be at
                ' least 2. The serial is checked first, so only one message appears.
                If Len6(txt(0).Text) <> 16 Then
                    MsgBox6("Serial Numbers must be 16 digits in length", vbExclamation, "Invalid Serial Number")
                    SelectText(txt(0))
                    bPanelOK = False
                ElseIf Len6(txt(1).Text) < 2 Then
                    MsgBox6("Setup Codes must be from 2 to 14 digits in length", vbExclamation, "Invalid Setup Code")
                    SelectText(txt(1))
                    bPanelOK = False
                End If
            Case "OpenTime"
                ' Only an upper limit is applied. Empty text gives 0 and passes.
                If Val(txt(0).Text) > 64800 Then
                    MsgBox6("Lock Open Time value cannot exceed 64800 seconds.", vbExclamation, "Invalid Open Time")
                    SelectText(txt(0))
                    bPanelOK = False
                End If
            Case "GalletecTimes"
                bPanelOK = ValidateFraGalletec(Me) 'moved checking to a separate function
            Case "LanTimes"
                ' LAN times are validated only when Yes was clicked. Otherwise the panel passes.
                If bYesClicked Then
                    bPanelOK = ValidateLanTimes(Me)
                End If
            Case "LockOut"
                ' The product is zero when any of the three values is zero or non-numeric, e.g. 3
                ' * 0 * 5 = 0 fails. The focus still goes to txt(0).
                If Val(txt(0).Text) * Val(txt(1).Text) * Val(txt(2).Text) = 0 Then
                    MsgBox6("You asked to turn Lock Out ON but set a Lock Out value to zero; " & vbCrLf & _
                    "please correct the value or turn Lock Out off.", vbExclamation, "Invalid Lock Out Value")
                    SelectText(txt(0))
                    bPanelOK = False
                End If
            Case "TempConfig"
                If Not ValidateTemp(Me) Then
                    bPanelOK = False
                End If
            Case "DoorAlarm"
                ' With the ajar alarm on, the time must be from 1 to 59940. With it off, txtAjar
                ' is ignored.
                If chkAjar.Checked Then
                    If Val(txtAjar.Text) < 1 Then
                        MsgBox6("You set the Door Ajar alarm on, but did not set the time." & vbCrLf & _
                            "Please set the time greater than zero, or turn off the Door Ajar alarm.", vbExclamation, "Invalid Door Ajar Setting")
                        SelectText(txtAjar)
                        bPanelOK = False
                    ElseIf Val(txtAjar.Text) > 59940 Then
                        MsgBox6("The maximum allowable Door Ajar time is 59940 seconds." & vbCrLf & "Please correct the Door Ajar time.", vbExclamation, "Invalid Door Ajar Setting")
                        SelectText(txtAjar)
                        bPanelOK = False
                    End If
                End If
        End Select
        Return bPanelOK
    End Function
    ''' <summary>
    ''' A WizType other than "Lock" or "User" saves nothing.
    ''' </summary>
    Private Sub SavePanel()
        'the settings in the current Panel are narrow in scope; extract them to variables or object settings for later application
        'this sub passes on to separate procedures based on panel type (Lock, User, or Group)

        If WizType = "Lock" Then
            SavePanelLock()
        ElseIf WizType = "User" Then
            SavePanelUser()
        End If
    End Sub
    Private Sub SavePanelUser()
        'the settings in the current Panel are narrow in scope; extract them to variables or object settings for later application
        Dim i As Short
        Select Case sCurrPanelName
            Case "PINWizLen"
                ' Val yields a Double, which is converted on assignment to iPinLen. Validation has
                ' already limited it to 4 through 14.
                iPinLen = Val(txt(0).Text)
            Case "LUname"
                ' Must be set before the credential panels, whose uniqueness checks receive
                ' sThisLUname.
                sThisLUname = txt(0).Text
                ' Called before the name is stored in jcIs, so it uses only the text box value.
                InsertNameToPanels()
                jcIs.qi("NameText").st = (txt(0).Text)
                jcLvDbIs.qi("FullName").st = txt(1).Text
                jcLvDbIs.qi("Company").st = txt(2).Text
            Case "CredEnterProx1"
                If bProxIsFC Then
                    ' The primary credential always goes to jcLvDbIs "PIN". The Dual PIN goes to
                    ' jcIs "PIN" instead.
                    jcLvDbIs.qi("PIN").st = EncryptCredType(txt(0).Text, "FC")
                ElseIf bProxIs33B Then
                    jcLvDbIs.qi("PIN").st = EncryptCredType(txt(0).Text, "FD")
                Else
                    jcLvDbIs.qi("PIN").st = EncryptCredType(txt(0).Text, "AC")
                End If
            Case "CredEnterMag"
                jcLvDbIs.qi("PIN").st = EncryptCredType(txt(0).Text, "AB")
            Case "CredEnterPINManual"
                jcLvDbIs.qi("PIN").st = EncryptCredType(txt(0).Text, "EA")
            Case "SuperYN"
                If bYesClicked Then
                    ' Yes gives the fixed access level 9. No falls back to CredLevel.
                    jcIs.qi("AccessLevel").i = 9
                Else
                    jcIs.qi("AccessLevel").i = CredLevel
                End If
            Case "SpecialYN"
                ' Answering No resets PassageMode to 0 and removes the jcIs "PIN" entry. The
                ' primary credential in jcLvDbIs is not affected.
                If Not bYesClicked Then
                    jcIs.qi("PassageMode").i = 0
                    jcIs.removeName("PIN")
                End If
            Case "PassageYN"
                If bYesClicked Then
                    jcIs.qi("PassageMode").i = 1
                Else
                    jcIs.qi("PassageMode").i = 0
                End If
            Case "NoPinReqYN"
                ' Only the jcIs "PIN" entry is removed. Answering Yes leaves whatever was stored.
                If Not bYesClicked Then
                    jcIs.removeName("PIN")
                End If
            Case "DualEntry"
                jcIs.qi("PIN").st = EncryptCredType(txt(0).Text, "EA")
            Case "TBRentry"
                ' SaveTimeRestObject handles the saving for this panel.
                SaveTimeRestObject()
                'pages with collections of objects with no unique indexes will be identified by the calling procedure on TBRentry
            Case "TimeRestYN"
                If Not bYesClicked Then
                    ' Each of the seven day entries, D0 through D6, is overwritten with the same
                    ' fixed string.
                    For i = 0 To 6
                        jcIs.qi("TimeRest").qi("D" & i).st = "00001440"
                    Next
                    sGroupNameIs = "" 'Do Not Save Time Rest List, if user clicked No to setting time restrictions
                End If
            Case Else
                ' An unmatched panel name is only logged, and nothing is saved.
                Debug.WriteLine("Can't find panel: " & sCurrPanelName)
        End Select
    End Sub
    Private Sub ConfigVoltage()
        'Only 4-Cell or 2-cell(with External Charger Connected)
        If GetVoltBound() = 2 And jcIs.qi("Voltage").ii(6) = 12 Then
            jcIs.qi("Voltage").i = 6
        End If
    End Sub
End Class
