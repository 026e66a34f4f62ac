' Shows and edits the LAN communication times of the lock being set up in eLock2_frmLockUser,
' reading from and writing back to its jcLanToBe object. The first activation fills the fields
' with ShowLanTimes and sets the check box, which stands for network communication being switched
' off and hides the times frame when checked. A Tag of "+" allows editing. OK validates, turns the
' hours/minutes boxes into values with GetSecsFromHhMm and stores them with SetObjectLanTimes.
' _changeMade tracks unsaved edits so that closing can ask before losing them.
Imports DorteTia.VB6Library
Imports DorteTia.VB6Library.Events
Imports ZenteBex.LockView.Helpers

Friend Class frmLanTimes
    ''' <summary>
    ''' Set by accepted keystrokes and check box changes, cleared after saving or after values are
    ''' shown; QueryUnload reads it.
    ''' </summary>
    Private _changeMade As Boolean
    ''' <summary>
    ''' Keeps CheckClicked from being attached more than once across repeated activations.
    ''' </summary>
    Private _checkClickJoined As Boolean
    ''' <summary>
    ''' Makes MyActivate fill the fields only once per load; Form_Load resets it.
    ''' </summary>
    Private _valuesShown As Boolean

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        Me.ObjectIsInitializing = True
        InitializeComponent()
        txtLanTimeMM = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtLanTimeMM_000})
        txtLanTimeHH = New VB6ControlArray(Of VB6TextBox)(New VB6TextBox() {txtLanTimeHH_000})
        lblLanTimes = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblLanTimes_000})
        lblLanMins = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblLanMins_000})
        lblC = New VB6ControlArray(Of VB6Label)(New VB6Label() {lblC_000})
        Me.ObjectIsInitializing = False
    End Sub

    Private Sub cmdExit_Click() Handles cmdExit.Click
        Close()
    End Sub
    Private Sub cmdOK_Click() Handles cmdOK.Click
        If Not ValidateLanTimes(Me) Then Exit Sub
        Dim idle As Boolean
        ' A checked box means network communication is off, so idle is False; unchecked gives idle
        ' True.
        If checkBox.Checked Then
            idle = False
            ' With LockType bit 4 set, "off" is also stored as minutes -1 in the first time slot,
            ' which MyActivate later reads as negative to check the box again.
            If (eLock2_frmLockUser.LockType And 4) <> 0 Then
                txtLanTimeHH(0).Text = "0"
                txtLanTimeMM(0).Text = "-1"
            End If
        Else
            idle = True
        End If

        ' Slots 0, 1 and 3 are hours/minutes pairs; slot 2 passes its minutes box as a plain
        ' integer.
        SetObjectLanTimes(eLock2_frmLockUser.jcLanToBe, idle, GetSecsFromHhMm(txtLanTimeHH(0).Text, txtLanTimeMM(0).Text, 2), GetSecsFromHhMm(txtLanTimeHH(1).Text, txtLanTimeMM(1).Text, 2), CInt(txtLanTimeMM(2).Text), GetSecsFromHhMm(txtLanTimeHH(3).Text, txtLanTimeMM(3).Text, 2))
        ' Cleared before Close so QueryUnload does not prompt after a save.
        _changeMade = False
        Close()
    End Sub
    Private Sub CheckClicked()
        If checkBox.Checked Then
            ' Declining the warning unticks the box again and leaves the frame and _changeMade as
            ' they were.
            If FormHelper.ModalYesNo("If you proceed, the lock will cease communication over the network.
To re-enable network communication you would need to uncheck
this box and update the lock while connected through a USB connection.
Are you sure you want to proceed?") = DialogResult.Yes Then
                fraLANTimes.Visible = False
                _changeMade = True
                checkBox.Checked = True
            Else
                checkBox.Checked = False
            End If
        Else
            ' The reactivation message differs by LockType bit 4, the same test cmdOK uses.
            If (eLock2_frmLockUser.LockType And 4) <> 0 Then
                FormHelper.ModalMsgInfo("You will need to manually command the lock to call in (UP arrow) or
update the lock while connected through a USB connection
to reactivate the lock's network communication.")
            Else
                FormHelper.ModalMsgInfo("You will need to update the lock while connected through a USB
connection to reactivate the lock's network communication.")
            End If
            fraLANTimes.Visible = True
            _changeMade = True
            checkBox.Checked = False
        End If
    End Sub
    Private Sub MyActivate() Handles Me.Activate
        If _valuesShown Then Exit Sub
        _valuesShown = True
        ShowLanTimes(Me, eLock2_frmLockUser.jcLanToBe)
        If (eLock2_frmLockUser.LockType And 4) <> 0 Then
            ' For example, a stored "-1" minutes value gives Val -1, so the box starts checked.
            If Val(txtLanTimeMM(0).Text) < 0 Then
                checkBox.Checked = True
                fraLANTimes.Visible = False
            Else
                checkBox.Checked = False
            End If
        Else
            ' Without bit 4, a zero first value of NetworkLock means communication is off.
            If eLock2_frmLockUser.jcLanToBe.qi("NetworkLock").ii(0) = 0 Then
                checkBox.Checked = True
                fraLANTimes.Visible = False
            Else
                checkBox.Checked = False
            End If
        End If
        ' A Tag of "+" opens the dialog for editing; any other opens it view-only, with the frame and box disabled and OK hidden.
        If Tag = "+" Then
            EnableMyFrame(Me, fraLANTimes, True, False)
            checkBox.Enabled = True
            ' Focus goes to the first hours box only when the times frame is visible.
            If checkBox.Checked = False Then txtLanTimeHH(0).SetFocus()
        Else
            EnableMyFrame(Me, fraLANTimes, False, False)
            checkBox.Enabled = False
            cmdOK.Visible = False
        End If
        _changeMade = False
        If Not _checkClickJoined Then
            AddHandler checkBox.Click, AddressOf CheckClicked
            _checkClickJoined = True
        End If
    End Sub

    Private Sub Form_Load() Handles Me.Load
        MakeLanControls(Me)
        InitLanFields(Me)
        _valuesShown = False
        ' Places the dialog 500 units above and left of the owner's cmdLanTimes button.
        Top = eLock2_frmLockUser.Top + eLock2_frmLockUser.cmdLanTimes.Top - 500
        Left = eLock2_frmLockUser.Left + eLock2_frmLockUser.cmdLanTimes.Left - 500
    End Sub

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles Me.QueryUnload
        If _changeMade Then
            If FormHelper.ModalYesNo("You have unsaved changes; do you want to lose these changes?") = DialogResult.No Then
                ' Cancel = 1 keeps the form open with the edits intact.
                Cancel = 1
            End If
        End If
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Unload6(Me)
    End Sub

    Private Sub txtLanTimeHH_GotFocus(ByRef idx As Short)
        SelectText(txtLanTimeHH(idx))
    End Sub

    Private Sub txtLanTimeMM_GotFocus(ByRef idx As Short)
        SelectText(txtLanTimeMM(idx))
    End Sub

    Private Sub txtLanTimeMM_KeyPress(ByRef idx As Short, ByRef key As Short)
        ' Keys that AscIsNumeric rejects are swallowed by setting key to 0 and do not count as a
        ' change.
        If AscIsNumeric(key) = False Then
            key = 0
            Exit Sub
        End If
        _changeMade = True
    End Sub

    Private Sub txtLanTimeHH_KeyPress(ByRef idx As Short, ByRef key As Short)
        If AscIsNumeric(key) = False Then
            key = 0
            Exit Sub
        End If
        _changeMade = True
    End Sub

    Private Sub txtLanTimeMM_LostFocus(ByRef idx As Short)
        ' Leaving a minutes box passes both boxes of that slot to FixHhMm.
        FixHhMm(txtLanTimeHH(idx), txtLanTimeMM(idx))
    End Sub

    Private Sub lblRadType_Click(sender As Object, e As EventArgs) Handles lblRadType.Click
        ' Clicking toggles the label: blank shows "RP" when bit 16 of the serial's feature byte is
        ' set, else "C1"; otherwise spaces, which trim to blank for the next click.
        If Trim(lblRadType.Text) = "" Then
            FeatureByte = GetFeatureByte(eLock2_frmLockUser.txtLockSN.Text)
            If (16 And FeatureByte) <> 0 Then
                lblRadType.Text = "RP"
            Else
                lblRadType.Text = "C1"
            End If
        Else
            lblRadType.Text = "    "
        End If
    End Sub
End Class
