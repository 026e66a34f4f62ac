' Drives a license registration dialog: it shows the machine's site code, turns integer result
' codes from the licensing calls into status text, and offers online activation, a trial, site-key
' validation and license return. Each button handler disables the controls with
' EnableControls(False), calls one licensing routine, then either hands the returned code to
' DisplayRegStatus or calls RefreshRTB with a chosen state number. DisplayRegStatus resets the
' buttons, updates the status label and the shared bCkAuthorized flag, and fills the instruction
' box through RefreshRTB. On activation the form reads its Tag as a result code and closes itself
' when DisplayRegStatus returns False for that code.
Option Strict On
Option Explicit On

Imports DorteTia.VB6Library
Partial Friend Class frmRegister

    ''' <summary>
    ''' Toggles the cursor and the interactive controls around a licensing call; cmdValidateKey is
    ''' only ever switched off here, and turning it back on is left to txtSiteKey_Change so Validate
    ''' stays disabled until the site key text changes.
    ''' </summary>
    Private Sub EnableControls(Optional ByVal enable As Boolean = True)
        If enable = True Then Cursor = Cursors.Default Else Cursor = Cursors.WaitCursor
        cmdReturn.Enabled = enable
        cmdTrial.Enabled = enable
        If enable = False Then cmdValidateKey.Enabled = False
        cmdCasper.Enabled = enable
        txtSiteKey.Enabled = enable
    End Sub

    Private Sub cmdClose_Click() Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears and unlocks the key field first, because a successful license return leaves it locked
    ''' and showing the confirmation code under a different label.
    ''' </summary>
    Private Sub cmdCasper_Click() Handles cmdCasper.Click
        EnableControls(False)
        Label1(1).Caption = "Site Key:"
        txtSiteKey.Text = ""
        txtSiteKey.Locked = False
        ' The returned code is read with the meanings given in the case comments below; the
        ' controls are re-enabled before any branch runs.
        Dim iResult As Integer = CallCasper()
        EnableControls()
        Select Case iResult
            Case 2                          'Internet was successful
                cmdCasper.Enabled = False
                Call LogThisIDE("Internet registration successful", "CrypKey", True, "ERROR")
                ' A False return from DisplayRegStatus replaces the status text it set with this
                ' error message.
                If Not DisplayRegStatus(GetAuthorization2(0)) Then lblRegStatus.Caption = "GetAuthorization2() generated an error"
            Case 1                          'Email was successful
                cmdCasper.Enabled = False
                Call LogThisIDE("eMail to Casper successful", "CrypKey", True, "ERROR")
                ' After an email request the key arrives later, so state -56 tells the user to
                ' type it in and click Validate.
                RefreshRTB(-56)
            Case 0                          'User cancelled
                Call LogThisIDE("User cancelled electronic registration", "CrypKey", True, "ERROR")
                ' State -57 prepends a notice to whatever instruction text is already shown
                ' instead of replacing it.
                RefreshRTB(-57)
            Case -10006                     'No licenses remain!
                RefreshRTB(-59)
            Case Else                       'Who knows? treat as error...
                Call LogThisIDE("CasperWizard returned an unexpected error", "CrypKey", True, "ERROR")
                lblRegStatus.Caption = "Registration attempt generated an error"
                RefreshRTB(-99)
        End Select
    End Sub

    Private Sub cmdReturn_Click() Handles cmdReturn.Click
        ' Fixed 32-character buffer passed to KillLicense; its Value is then shown and logged as
        ' the confirmation code.
        Dim ccode As VB6FixedString = New VB6FixedString(32)
        Dim reply As MsgBoxResult
        Dim lErr As Integer

        ' Controls are disabled before the confirmation prompt, and the EnableControls call after
        ' End If runs for both Yes and No.
        EnableControls(False)
        reply = MsgBox6("If you proceed the license will be returned, this installation will be disabled and you will need to contact support to re-install this product." + vbNewLine + vbNewLine _
                + "Do you want to return this license now?", MsgBoxStyle.YesNo, "Are You Sure?")
        If reply = MsgBoxResult.Yes Then
            ' Only 0 counts as success; any other code is logged with context 10 and the form's
            ' layout is left unchanged.
            lErr = KillLicense(ccode.Value)
            Select Case lErr
                Case 0
                    bCkAuthorized = False
                    lblRegStatus.Caption = "License return successful"
                    ' The key field is relabelled and locked to display the confirmation code,
                    ' Return is hidden and cmdCasper is shown so the product can be activated
                    ' again.
                    Label1(1).Caption = "Confirmation Code:"
                    txtSiteKey.Text = ccode.Value
                    txtSiteKey.Locked = True
                    cmdReturn.Visible = False
                    cmdCasper.Visible = True
                    RefreshRTB(-58)
                    ' The site code is read again so the field reflects the machine's state after
                    ' the license return.
                    RefreshSiteCode()
                    Call LogThisIDE("License killed- Confirmation code: " + ccode.Value, "CrypKey", True, "ERROR")
                Case Else
                    lblRegStatus.Caption = "License return FAILED"
                    Call LogCkErrMsg(10, lErr, "")
            End Select
        End If
        EnableControls()
    End Sub

    Private Sub cmdTrial_Click() Handles cmdTrial.Click
        EnableControls(False)
        Call LogThisIDE("User asked for Trial", "CrypKey", True, "ERROR")
        ' Result 0 continues to an authorization check, -19 is handled as an ended trial, and
        ' every other code is logged with context 9.
        Dim iResult As Integer = ReadyToTryDays(2, 30, 55, -1)
        Select Case iResult
            Case 0 'Success, now get GetAuthorization
                If Not DisplayRegStatus(GetAuthorization2(1)) Then
                    Call LogThisIDE("ReadyToTry succeeded, but GetAuthorization2 unexpectedly failed!", "CrypKey", True, "ERROR")
                    MsgBox6("ReadyToTry succeeded, but GetAuthorization2 unexpectedly failed!" + vbNewLine + _
                            "Please contact support:" + vbNewLine + vbNewLine + _
                            "* Sample Vendor Support *" + vbNewLine + _
                            "phone: 555.010.0199 (Mon-Fri 8am to 5pm US Central)" + vbNewLine + _
                            "email: support@vendor.example" + vbNewLine + _
                            "web:   www.vendor.example", MsgBoxStyle.OkOnly, "Error Requesting Trial")
                End If
            ' Here -19 comes from ReadyToTryDays and means the trial is over; in DisplayRegStatus
            ' the same number is handled as a remote-connection refusal.
            Case -19 'Trial is finished
                Call LogCkErrMsg(9, iResult, "")
                MsgBox6("This program has completed its trial run.", MsgBoxStyle.OkOnly, "Trial Period Has Expired")
                cmdTrial.Visible = False
            Case Else
                Call LogCkErrMsg(9, iResult, "")
                MsgBox6("ReadyToTry failure; please contact support:" + vbNewLine + vbNewLine + _
                            "* Sample Vendor Support *" + vbNewLine + _
                            "phone: 555.010.0199 (Mon-Fri 8am to 5pm US Central)" + vbNewLine + _
                            "email: support@vendor.example" + vbNewLine + _
                            "web:   www.vendor.example", MsgBoxStyle.OkOnly, "Error Requesting Trial")
        End Select
        EnableControls()
    End Sub

    ''' <summary>
    ''' Saves the typed key and re-checks authorization; the empty-text branch only shows a prompt.
    ''' </summary>
    Private Sub cmdValidateKey_Click() Handles cmdValidateKey.Click
        EnableControls(False)
        If txtSiteKey.Text <> "" Then
            SaveThisSiteKey(txtSiteKey.Text)
            ' The Boolean result is ignored, since DisplayRegStatus has already set the label and
            ' instruction text for every code.
            DisplayRegStatus(GetAuthorization2(1))
        Else
            MsgBox6("A Site Key is required to perform license validation", MsgBoxStyle.OkOnly, "Enter Site Key")
        End If
        EnableControls()
    End Sub

    Private Sub Form_Activate() Handles Me.Activate
        ' Precondition: whoever opens the form must set Tag to an integer result code, because
        ' CInt raises an error on text that is not numeric.
        If Not DisplayRegStatus(CInt(Me.Tag)) Then Me.Close()
    End Sub

    Private Sub Form_Load() Handles Me.Load
        RefreshSiteCode()
    End Sub
    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub
    Private Sub RefreshSiteCode()
        ' Fixed 64-character buffer passed to GetSiteCode.
        Dim lErr As Integer, cCode As VB6FixedString = New VB6FixedString(64)

        lErr = GetSiteCode(cCode.Value)
        ' The buffer is shown even when GetSiteCode fails; only the logging below depends on lErr.
        txtSiteCode.Text = cCode.Value

        ' The success branch does nothing; only a nonzero code is logged, with context 2.
        If lErr = 0 Then
        Else
            Call LogCkErrMsg(2, lErr, "")
        End If
    End Sub

    ''' <summary>
    ''' Maps a state number to instruction text; -4, -5 and -10 to -12 arrive from DisplayRegStatus
    ''' unchanged, while -55 to -59, -98 and -99 are picked by the callers.
    ''' </summary>
    Private Sub RefreshRTB(iState As Integer)
        Select Case iState
            Case -4
                rtbInstruct.Text = String.Format("Please register this copy of LockView. Your options:{0}{0}" + _
                        "* Click 'Online Activation' above{0}Use the internet or email to register. " + _
                        "The Crypkey number from the sticker on the USB drive will be needed.{0}{0}" + _
                        "* Contact Support (8 a.m. to 5 p.m. Central Mon-Fri){0}+1.{1} USA | Email: support@vendor.example{0}{0}" + _
                        "If you have any issues or questions with registration please contact support.{0}" + _
                        "The Crypkey number from the sticker on the USB drive will be needed.", vbNewLine, "555.010.0199")
            Case -12, -11, -10
                rtbInstruct.Text = "You must register this copy of LockView now to continue." + vbNewLine + vbNewLine + _
                                "Your options:" + vbNewLine + _
                                "* Click 'Online Activation' above" + vbNewLine + _
                                "    Use the internet or email to register in moments" + vbNewLine + _
                                "* Contact Support (8 a.m. to 5 p.m. Central Mon-Fri)" + vbNewLine + _
                                "    Call 555.010.0199 to obtain a Site Key"
            Case -55
                rtbInstruct.Text = "You need to register this copy of LockView soon..." + vbNewLine + vbNewLine + _
                                "Your options:" + vbNewLine + _
                                "* Click 'Online Activation' above" + vbNewLine + _
                                "    Use the internet or email to register in moments" + vbNewLine + _
                                "* Contact Support (8 a.m. to 5 p.m. Central Mon-Fri)" + vbNewLine + _
                                "    Call 555.010.0199 to obtain a Site Key"
            Case -56
                rtbInstruct.Text = "Almost there!" + vbNewLine + vbNewLine + _
                                   "You will soon be receiving an email containing your Site Key; enter it into the Site Key field and click 'Validate' to complete the product registration."
            ' Builds on the current contents, so calling this state twice stacks the notice twice.
            Case -57
                rtbInstruct.Text = "You did not complete the Electronic Registration process." + vbNewLine + vbNewLine + _
                                    rtbInstruct.Text
            Case -58
                rtbInstruct.Text = String.Format("SAVE THE CONFIRMATION CODE SHOWN ABOVE!{0}{0}" + _
                                   "At the time you'd like to re-register this copy of LockView5, you will need contact support " + _
                                   "with the confirmation code shown above to re-acquire this license.{0}{0}" + _
                                   "* Contact Support (8 a.m. to 5 p.m. Central Mon-Fri){0}+1.{1} USA | Email: support@vendor.example", vbNewLine, "555.010.0199")
            Case -59
                rtbInstruct.Text = "No more licenses are available for this serial number." + vbNewLine + vbNewLine + _
                                    "To purchase additional licenses contact: " + vbNewLine + _
                                    "* Sample Vendor Support *" + vbNewLine + _
                                    "phone: 555.010.0199 (Mon-Fri 8am to 5pm US Central)" + vbNewLine + _
                                    "email: support@vendor.example" + vbNewLine + _
                                    "web:   www.vendor.example"
            Case 0
                rtbInstruct.Text = "This copy of LockView is properly licensed." + vbNewLine + vbNewLine + _
                                    "If you would like to transfer this software to another computer click 'Return License' and follow the instructions to obtain a new Site Key."
            Case -98
                rtbInstruct.Text = "LockView is not licensed for remote (network) access." + vbNewLine + vbNewLine + _
                                    "You must run the application at the machine on which it has been installed. "
            Case -99, -5
                rtbInstruct.Text = "An unexpected error has occurred." + vbNewLine + vbNewLine + _
                                    "If this error continues, please contact support at:" + vbNewLine + _
                                    "* Sample Vendor Support *" + vbNewLine + _
                                    "phone: 555.010.0199 (Mon-Fri 8am to 5pm US Central)" + vbNewLine + _
                                    "email: support@vendor.example" + vbNewLine + _
                                    "web:   www.vendor.example"
            ' Any number not listed above, for example -9, gets the short thank-you text.
            Case Else ' Registered (-9)
                rtbInstruct.Text = "Thank you for choosing LockView!"
        End Select
        ' These strings must match the headings in the texts above exactly; editing a heading
        ' there without editing it here stops it from being bolded.
        RtbSelectText(rtbInstruct, "* Click 'Online Activation' above", 1)
        RtbBoldSelected(rtbInstruct, True)

        RtbSelectText(rtbInstruct, "* Contact Support (8 a.m. to 5 p.m. Central Mon-Fri)", 1)
        RtbBoldSelected(rtbInstruct, True)

        RtbSelectText(rtbInstruct, "* Initiate 30 day trial", 1)
        RtbBoldSelected(rtbInstruct, True)

        RtbSelectText(rtbInstruct, "SAVE THE CONFIRMATION CODE SHOWN ABOVE!", 1)
        RtbBoldSelected(rtbInstruct, True)

        RtbSelectText(rtbInstruct, "Thank you for choosing LockView!", 1)
        RtbBoldSelected(rtbInstruct, True)
    End Sub

    ''' <summary>
    ''' Returns True for codes it recognises as normal states (-4, -5, -10 to -12, 0) and False for
    ''' -19 or any other code, which makes Form_Activate close the form.
    ''' </summary>
    Private Function DisplayRegStatus(ByVal iGetAuthResult As Integer) As Boolean
        Me.Cursor = Cursors.WaitCursor

        On Error GoTo NOTHERE
        ' Every call starts from the same layout (Return hidden, the activation controls shown,
        ' key unlocked), so each branch only changes what differs from it.
        cmdReturn.Visible = False
        cmdTrial.Visible = True
        cmdValidateKey.Visible = True
        cmdCasper.Visible = True
        txtSiteKey.Locked = False
        DisplayRegStatus = True
        If iGetAuthResult = -4 Then
            lblRegStatus.Caption = "This program is not registered"
            bCkAuthorized = False
            RefreshRTB(iGetAuthResult)
        ElseIf iGetAuthResult = -5 Then
            lblRegStatus.Caption = "Program moved or bad site key password"
            bCkAuthorized = False
            RefreshRTB(iGetAuthResult)
        ElseIf iGetAuthResult = -10 Or iGetAuthResult = -11 Or iGetAuthResult = -12 Then
            cmdTrial.Visible = False
            lblRegStatus.Caption = "Your trial run has expired!"
            bCkAuthorized = False
            RefreshRTB(iGetAuthResult)
        ElseIf iGetAuthResult = -19 Then
            bCkAuthorized = False
            ' A remote launch is refused: the user is told, the code is logged with context 1, and
            ' False makes the form close.
            MsgBox6("LockView may not be launched via a remote connection.", MsgBoxStyle.OkOnly, "NETWORK NOT ALLOWED")
            Call LogCkErrMsg(1, iGetAuthResult, "")
            DisplayRegStatus = False
            RefreshRTB(-98)
        ElseIf iGetAuthResult = 0 Then
            ' Code 0 means authorized; a caption from GetTrialString containing "fully" selects
            ' the full-license layout (activation controls hidden, key locked, Return shown, state
            ' 0), and any other caption is treated as a running trial with state -55.
            lblRegStatus.Caption = GetTrialString()
            'Hide cmds and disable these unless app is unregistered or trial is expired
            If InStr(1, lblRegStatus.Caption, "fully") > 0 Then
                cmdTrial.Visible = False
                cmdValidateKey.Visible = False
                cmdCasper.Visible = False
                txtSiteKey.Locked = True
                cmdReturn.Visible = True
                RefreshRTB(iGetAuthResult)
            Else
                cmdTrial.Visible = False
                Call RefreshRTB(-55)
                Call LogThisIDE("DisplayRegStatus has determined product is in Trial period", "CrypKey", True, "ERROR")
            End If
            ' Both the full-license and trial paths of code 0 set the shared flag to authorized.
            bCkAuthorized = True
        Else
            ' Any unrecognised code clears authorization, is reported and logged with context 1,
            ' and shows the generic error text.
            bCkAuthorized = False
            MsgBox6("Unexpected error in GetAuthorization2()", MsgBoxStyle.OkOnly, "Registration Error")
            Call LogCkErrMsg(1, iGetAuthResult, "")
            DisplayRegStatus = False
            RefreshRTB(-99)
        End If
        Me.Cursor = Cursors.Default
        Exit Function

' On a runtime error the cursor is restored, authorization is cleared and the error is logged; the
' function returns whatever value it last assigned to DisplayRegStatus.
NOTHERE:
        Me.Cursor = Cursors.Default
        bCkAuthorized = False
        Call LogThisIDE("In DisplayRegStatus: " & CStr(Err.Number) & " " & Err.Description, "CrypKey", True, "ERROR")
        Exit Function
        Resume Next
    End Function

    ''' <summary>
    ''' Validate is enabled only while the site key field holds text.
    ''' </summary>
    Private Sub txtSiteKey_Change() Handles txtSiteKey.Change
        If txtSiteKey.Text <> "" Then
            cmdValidateKey.Enabled = True
        Else
            cmdValidateKey.Enabled = False
        End If
    End Sub

End Class
