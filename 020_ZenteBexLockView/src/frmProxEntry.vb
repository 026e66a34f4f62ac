' A dialog for choosing a proximity card format and reader type, and entering facility code and
' card number, which previews the encoded card data in txData as the user types. Every input
' change calls Tick, which looks up the selected format in ProxHelper.ProxList, adjusts which
' controls are enabled and visible, and rebuilds the preview through lvupdate.clsUpdate. Form_Load
' restores the last format and facility code from the registry, and cmdOkay writes them back. The
' result is returned through sProxilatorResult, and the flags are pushed into whichever caller
' form is open. Tick does nothing until Form_Load sets _loaded, so events raised while the form
' fills in are ignored.
Imports DorteTia.VB6Library
Imports IxlaLix.Helper
Imports IxlaLix.Prox
Imports ZenteBex.LockView.Helpers.FormHelper
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil


'********************************************************************************************************
'*   Program      : frmProxEntry
'*   Description  : Control proximity settings.
'*   Parameters   :
'*
'*   Modification History :
'*
' Date       Reason
' 03/05/18   Add metro lock support, use proximity ID from lock
' 09/04/18   Use IxlaLix to support multiple prox formats
' 03/12/13   The code conversion tool didn't handle 'cmdOkay.Default = True statement.
' 02/15/13   Corrected form closing behavior.
'********************************************************************************************************
Partial Friend Class frmProxEntry
    Inherits VB6Form

    Const DefaultProxKey As String = "26"

    ' Were the details on the form fully loaded?
    Dim _loaded As Boolean, _bsc As Boolean
    Private Sub LoadCmbFormat()

        cmbProxFormat.Properties.Items.Clear()
        ' One format key is always left out of the list, and which one depends on the BSC database
        ' setting: "33" when it is True, "33B" otherwise.
        Dim proxkey = If(_bsc, "33", "33B")
        For Each item As ProxItem In ProxHelper.ProxList.Where(Function(e) e.Key IsNot proxkey)
            ' With the facility-code-user box checked, only formats that support facility users
            ' are offered.
            If chkFCUser.Checked Then
                If item.HasFacilityUserSupport Then cmbProxFormat.Properties.Items.Add(item.Description)
            Else
                cmbProxFormat.Properties.Items.Add(item.Description)
            End If
        Next item
        cmbProxFormat.EditValue = ProxHelper.ProxList.First().Description
        cmbProxFormat.Properties.Sorted = True
        ' After sorting, this picks the first listed item so the selection is one that passed the
        ' facility-user filter.
        If CBool(chkFCUser.EditValue) Then
            cmbProxFormat.EditValue = cmbProxFormat.Properties.Items(0)
        End If
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        ' "X" in the shared result tells the caller the dialog was cancelled rather than accepted.
        sProxilatorResult = "X"
        Me.Close()
    End Sub

    Private Sub cmdOkay_Click() Handles cmdOkay.Click

        ' Tick writes exception messages wrapped in parentheses, so a "(" in the preview means
        ' generation failed. A nonzero InStr position counts as True here.
        If InStr(txData.Text, "(") Then
            ModalMsgError("Invalid data. Please fix or cancel." + vbCrLf + txData.Text)
            If InStr(txData.Text, "Facility") Then
                txtFacilityCode.SetFocus()
            Else
                txtCardNum.SetFocus()
            End If
            Exit Sub
        End If
        If optStd.Checked Then
            ' The key is stored with an "i" suffix for iClass, for example "26i". Form_Load strips
            ' it back off by matching either form of the key.
            SetRegistry("proxBits", GetKey())
        Else
            SetRegistry("proxBits", GetKey() + "i")
        End If
        SetRegistry("proxFacility", txtFacilityCode.Text)
        sProxilatorResult = txData.Text

        ' The chosen facility-user and 33B flags are copied into the lock user form or the user
        ' wizard, whichever is open.
        If IsLockUserOpen Then
            eLock2_frmLockUser.chkFCUser.Checked = chkFCUser.Checked
            eLock2_frmLockUser.chk33B.Checked = GetKey() = "33B"

        ElseIf bUserWizOpen Then
            frmWiz.bProxIsFC = chkFCUser.Checked
            frmWiz.bProxIs33B = GetKey() = "33B"
        End If
        Me.Close()
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate

        If txtFacilityCode.Text = "" Then
            txtFacilityCode.SetFocus()
        Else
            txtCardNum.SetFocus()
        End If

    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        _bsc = CBool(lvupdate.Helpers.SettingsHelper.DbGet("BSC", "False"))
        ' Falls back to DefaultProxKey when no format has been saved yet.
        Dim current = GetRegistry("proxBits", DefaultProxKey)

        optStd.Value = True
        LoadCmbFormat()
        Dim prox = ProxHelper.ProxList.FirstOrDefault(Function(e) e.Key = current OrElse e.Key & "i" = current)
        If prox IsNot Nothing Then
            cmbProxFormat.EditValue = prox.Description
            TouchFacilityCodeControl(txtFacilityCode, prox)
        End If
        If current.EndsWith("i") Then
            optIClass.Value = True
        End If
        ' Fields are cleared before the saved facility is restored. A stored value that is "0" or
        ' not numeric leaves the box blank.
        txtFacilityCode.Text = ""
        txtCardNum.Text = ""
        Dim str As String = GetRegistry("proxFacility", "0")
        If Val(str) > 0 Then txtFacilityCode.Text = str
        If MetroLocksExist Then chkFCUser.Visible = True ' Metro lock(s) detected
        ' Only from this point do change events run Tick. That one call then builds the initial
        ' preview from the restored values.
        _loaded = True
        Tick()
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Unload6(Me)
    End Sub

    Private Sub cmbProxFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProxFormat.SelectedIndexChanged

        Tick()
    End Sub

    Private Sub optIClass_Click() Handles optIClass.Click
        Tick()
    End Sub

    Private Sub optStd_Click() Handles optStd.Click
        Tick()
    End Sub

    Private Sub txFacility_Change() Handles txtFacilityCode.Change
        Tick()
    End Sub

    Private Sub txNumber_Change() Handles txtCardNum.Change
        Tick()
    End Sub
    Private Sub chkFCUser_CheckedChanged() Handles chkFCUser.CheckedChanged
        ' Toggling facility-user mode changes which formats qualify, so the list is rebuilt before
        ' the preview is.
        LoadCmbFormat()
        Tick()
    End Sub
    Private Function GetKey() As String
        ' The selected description is mapped back to its format key. If no entry matches,
        ' DefaultProxKey is returned.
        Dim key = cmbProxFormat.SelectedItem.ToString()
        Dim prox = ProxHelper.ProxList.FirstOrDefault(Function(e) e.Description = key)
        If prox IsNot Nothing Then Return prox.Key
        Return DefaultProxKey
    End Function
    Public Sub Tick()
        If _loaded Then
            Dim key As String = GetKey()
            Dim type As ProxReaderType
            Dim prox = ProxHelper.ProxList.FirstOrDefault(Function(e) e.Key = key)
            If prox Is Nothing Then
                ModalMsgError("Invalid card format.")
                Exit Sub
            End If
            Dim update As New lvupdate.clsUpdate()
            ' A format without facility-code support also forces facility-user mode off.
            chkFCUser.Enabled = prox.HasFacilityUserSupport
            If Not prox.HasFacilityCodeSupport Then
                chkFCUser.EditValue = False
            End If
            TouchFacilityCodeControl(txtFacilityCode, prox)

            If prox.ReaderTypes.Count = 1 Then
                type = prox.ReaderTypes.First()
                If type = ProxReaderType.IClass Then
                    optIClass.Checked = True
                    optStd.Checked = False
                ElseIf type = ProxReaderType.Standard Then
                    optIClass.Checked = False
                    optStd.Checked = True
                End If
            End If
            ' Text longer than the MaxLength just set by TouchFacilityCodeControl is reset to "0"
            ' instead of being truncated.
            If txtFacilityCode.Text.Length > txtFacilityCode.MaxLength Then txtFacilityCode.Text = "0"
            fraReadertype.Visible = prox.ReaderTypes.Count > 1
            ' In facility-user mode only the facility code is encoded, so the card number field is
            ' hidden.
            txtCardNum.Visible = Not chkFCUser.Checked
            lblCardNum.Visible = txtCardNum.Visible
            type = If(optIClass.Checked, ProxReaderType.IClass, ProxReaderType.Standard)
            Try
                If chkFCUser.Checked Then
                    txData.Text = update.GenerateFcuProxcode(txtFacilityCode.Text, prox.ID, type)
                Else
                    txData.Text = update.GenerateProxcode(txtFacilityCode.Text, txtCardNum.Text, prox.ID, type)
                End If
            Catch ex As Exception
                txData.Text = $"({ex.Message})"
            End Try
            ' The CSN button is shown only for formats with PIN decode support.
            cmdCSN.Visible = ProxHelper.ProxList.Any(Function(e) e.HasPinDecodeSupport And e.Key = key)
        End If
    End Sub

    'DE13747 - Added button for getting CSN
    Private Sub cmdCSN_Click(sender As Object, e As EventArgs) Handles cmdCSN.Click
        ' Reading a CSN needs the serial of a connected lock in ExclusiveLsn. Without one, the
        ' dialog is not opened.
        If StrHelper.IsNothingOrEmpty(ExclusiveLsn) Then
            ModalMsg("No connected lock detected. This feature requires connected lock with iClass reader.", Nothing)
            Exit Sub
        End If
        Dim dlg = New View.Dialogs.CsnReaderDialog
        Dim args As DevExpress.XtraEditors.XtraDialogArgs = New DevExpress.XtraEditors.XtraDialogArgs()
        args.Buttons = New System.Windows.Forms.DialogResult() {System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel}
        args.Content = dlg
        args.Caption = "CSN Reader"
        AddHandler args.Showing, AddressOf dlg.Showing
        If DevExpress.XtraEditors.XtraDialog.Show(args) = System.Windows.Forms.DialogResult.OK Then
            ' On OK, the serial number read by the dialog becomes the card number, which raises
            ' Change and therefore Tick.
            txtCardNum.Text = dlg.SerialNumber.Text
        End If
    End Sub

    Private Sub txtFacilityCode_KeyPress(ByRef Key As Short) Handles txtFacilityCode.KeyPress
        ' Each keystroke is tested against the text it would produce. For example, "12" plus "a"
        ' gives "12a", which is not numeric, so Key becomes 0 and the character is discarded.
        ' Backspace (8) is always let through.
        If Not IsNumeric(txtFacilityCode.Text & Chr(Key)) And Not (Key = 8) Then  ' new: allow backspace
            Key = 0
        End If
    End Sub
    Private Sub TouchFacilityCodeControl(ByRef ctrl As VB6TextBox, prox As ProxItem)
        ' The Change handler is detached while the text is set here, because Tick calls this
        ' method and would otherwise re-enter itself.
        RemoveHandler ctrl.Change, AddressOf txFacility_Change
        ctrl.Enabled = prox.HasFacilityCodeSupport
        If Not ctrl.Enabled Then ctrl.Text = ""
        If TypeOf prox Is Formats.Hid33BProx Then
            ctrl.Enabled = False
            ctrl.Text = "51"
        ElseIf TypeOf prox Is Formats.Hid35BProx Then
            ctrl.Enabled = False
            ctrl.Text = "2076"
        End If
        ' MaxLength is the digit count of 2 raised to the facility code bit length. For example, 8
        ' bits gives 256, so 3 digits, and 16 bits gives 65536, so 5 digits.
        ctrl.MaxLength = (2 ^ prox.FacilityCodeLength).ToString().Length
        AddHandler ctrl.Change, AddressOf txFacility_Change
    End Sub
End Class
