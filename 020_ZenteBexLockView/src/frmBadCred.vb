''' <summary>
''' Dialog for editing the bad-credential lockout settings in eLock2_frmLockUser.jcBadCredToBe,
''' using an On/Off option and three numeric boxes. Activation uses a leading "+" in Tag to choose
''' between an editable frame and a view-only form with OK hidden. Clicking On fills the boxes from
''' the stored BadPinPenalties values or from defaults, and clicking Off fills them with "--". The
''' _changed flag, set by these clicks and by accepted digits, drives the discard prompt on unload,
''' and OK validates and writes the values back through SetObjectLockout.
''' </summary>
Friend Class frmBadCred

    ''' <summary>
    ''' Cleared on each activation and on save, and read by QueryUnload.
    ''' </summary>
    Dim _changed As Boolean

    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        MyBase.ObjectIsInitializing = False
    End Sub

    Private Sub cmdExit_Click() Handles cmdExit.Click

        Me.Close()
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click

        ' Val gives 0 for "--" or blank text, so one empty box zeroes the product, e.g. 3*0*5 = 0,
        ' and blocks saving while Lock Out is on.
        If optLockoutOn.Value And (Val(txtLockout1.Text) * Val(txtLockout2.Text) * Val(txtLockout3.Text) = 0) Then
            Helpers.FormHelper.ModalMsgError("Lock Out is set ON but a Lock Out value is set to zero; " & vbCrLf & "either correct the value or turn Lock Out OFF.")
            txtLockout1.SetFocus()
            Exit Sub
        End If
        SetObjectLockout(eLock2_frmLockUser.jcBadCredToBe, CShort(Val(txtLockout1.Text)), CShort(Val(txtLockout2.Text)), CShort(Val(txtLockout3.Text)))
        ' Cleared before Close so that QueryUnload does not ask about discarding values that were
        ' just saved.
        _changed = False
        Me.Close()
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate

        ' Any other Tag, including an empty one, disables the frame and hides OK.
        If Strings.Left(CStr(Me.Tag), 1) = "+" Then
            EnableMyFrame(Me, fraLockout, True, False)
            If optLockoutOff.Value Then
                txtLockout1.Enabled = False
                txtLockout2.Enabled = False
                txtLockout3.Enabled = False
            End If
        Else
            EnableMyFrame(Me, fraLockout, False, False)
            cmdOK.Visible = False
        End If
        _changed = False
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Unload6(Me)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        If eLock2_frmLockUser.jcBadCredToBe.qi("BadPinPenalties").qi("Count").ii(0) > 0 Then optLockoutOn.Value = True
        ' Places the dialog 500 units above and to the left of the owner's cmdBadCred button.
        Me.Top = eLock2_frmLockUser.Top + eLock2_frmLockUser.cmdBadCred.Top - 500
        Me.Left = eLock2_frmLockUser.Left + eLock2_frmLockUser.cmdBadCred.Left - 500
    End Sub

    Private Sub Form_QueryUnload(ByRef Cancel As Short, ByRef UnloadMode As Short) Handles MyBase.QueryUnload
        If _changed Then
            If Helpers.FormHelper.ModalYesNo("You have unsaved changes; do you want to lose these changes?") = DialogResult.No Then
                ' A nonzero Cancel keeps the form open with its edits.
                Cancel = 1
            End If
        End If
    End Sub

    Private Sub optLockoutOff_Click() Handles optLockoutOff.Click

        txtLockout1.Text = "--" : txtLockout2.Text = "--" : txtLockout3.Text = "--"
        txtLockout1.Enabled = False : txtLockout2.Enabled = False : txtLockout3.Enabled = False
        _changed = True
    End Sub

    Private Sub optLockoutOn_Click() Handles optLockoutOn.Click

        ' When the stored count is zero, the boxes get the starting values 3, 5 and 5.
        If eLock2_frmLockUser.jcBadCredToBe.qi("BadPinPenalties").qi("Count").ii(3) = 0 Then
            txtLockout1.Text = "3" : txtLockout2.Text = "5" : txtLockout3.Text = "5"
        Else
            txtLockout1.Text = CStr(eLock2_frmLockUser.jcBadCredToBe.qi("BadPinPenalties").qi("Count").ii(3))
            ' Integer division by 60 drops remainders, e.g. 330 shows as 5.
            txtLockout2.Text = CStr(eLock2_frmLockUser.jcBadCredToBe.qi("BadPinPenalties").qi("BaseTime").ii(300) \ 60)
            txtLockout3.Text = CStr(eLock2_frmLockUser.jcBadCredToBe.qi("BadPinPenalties").qi("Penalty").ii(300) \ 60)
        End If
        txtLockout1.Enabled = True : txtLockout2.Enabled = True : txtLockout3.Enabled = True
        SelectText(txtLockout1)
        _changed = True
    End Sub

    Private Sub txtLockout1_KeyPress(ByRef key As Short) Handles txtLockout1.KeyPress

        ' Setting key to 0 discards any key that AscIsNumeric rejects, and only accepted keys mark
        ' the form as changed.
        If Not AscIsNumeric(key) Then
            key = 0
        Else
            _changed = True
        End If
    End Sub
    Private Sub txtLockout2_KeyPress(ByRef key As Short) Handles txtLockout2.KeyPress

        If Not AscIsNumeric(key) Then
            key = 0
        Else
            _changed = True
        End If
    End Sub
    Private Sub txtLockout3_KeyPress(ByRef key As Short) Handles txtLockout3.KeyPress

        If Not AscIsNumeric(key) Then
            key = 0
        Else
            _changed = True
        End If
    End Sub
End Class
