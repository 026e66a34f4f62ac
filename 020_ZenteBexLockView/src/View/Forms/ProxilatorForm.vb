' Provides a dialog for entering a HID Prox or iCLASS card: the user picks a card format, facility
' code, card number and reader type, and the form converts them into a credential string in the
' read-only result box. Changes to the option controls run Tick, which rebuilds the format list,
' adapts ranges and enabled states to the selected ProxItem, and recomputes the output. On Shown,
' the last facility code and format are restored from stored parameters. On closing with OK, they
' are saved again and the output is handed to sProxilatorResult.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraLayout.Utils
Imports IxlaLix.Helper
Imports IxlaLix.Prox
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Dialogs
Imports ZenteBex.LockView.View.Layouts
Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Partial Public Class ProxilatorForm
        Inherits FormTemplates.BaseFormTemplate
        Private ReadOnly _isFacilityUser As CheckEdit = FormHelper.PriralixCheckboxControl("Facility Code User", False)
        Private ReadOnly _cardFormat As ComboBoxEdit = FormHelper.PriralixComboControl(New List(Of ProxItem))
        Private ReadOnly _facilityCode As SpinEdit = FormHelper.PriralixNumberEdit()
        Private ReadOnly _cardNumber As SpinEdit = FormHelper.PriralixNumberEdit()
        Private ReadOnly _readerType As RadioGroup = FormHelper.PriralixRadioGroupControl(New RadioGroupItem() _
            {New RadioGroupItem(ProxReaderType.Standard, "Standard Prox"),
             New RadioGroupItem(ProxReaderType.iCLASS, "iClass")})
        Private ReadOnly _output As TextEdit = FormHelper.PriralixTextControl(Nothing, True)
        Private ReadOnly _csnButton As BaseButton = FormHelper.PriralixButton("CSN Reader", AddressOf OnCSNButtonClick)
        ''' <summary>
        ''' The keys are the captions given to the layout; this group holds the five inputs that
        ''' drive Tick.
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From
            {
                {"", _isFacilityUser},
                {"Card Format:", _cardFormat},
                {"Facility Code:", _facilityCode},
                {"Card Number:", _cardNumber},
                {"Reader Type:", _readerType}
            }
        Private ReadOnly _group2 As New Dictionary(Of String, Control) From
            {
                {"Decrypt Cred:", _output}
            }
        Private ReadOnly _group3 As New Dictionary(Of String, Control) From
            {
                {"", _csnButton}
            }
        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control))() From
            {
                {"Options", _group1},
                {"Result", _group2},
                {"Extra", _group3}
            }
        Public Overrides ReadOnly Property Title As String
            Get
                Return "HID Prox/iCLASS Card Entry"
            End Get
        End Property
        Public Overrides ReadOnly Property InitSize As Size
            Get
                Return New Size(500, 500)
            End Get
        End Property
        Public Overrides Sub SetupLayout()
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, True)
            TopDownFillGroupLayout.AssignButtons(Lc, New DialogResult() {DialogResult.Cancel, DialogResult.OK})
            Me.Controls.Add(Lc)
            ' Blocks typing in the format combo, so the selection can only be one of the
            ' description strings loaded by Tick, which the lookups by identity compare against.
            DirectCast(_cardFormat.Properties, RepositoryItemButtonEdit).TextEditStyle = TextEditStyles.DisableTextEditor
            ' Registers Tick as the change handler of each option control, so editing any of them
            ' recomputes the form.
            FormHelper.OnChangeRegister(_group1.Values.ToList(), AddressOf Tick)
        End Sub
        Private Sub ControlChanged(ByVal sender As Object, ByVal e As EventArgs)
            Tick()
        End Sub
        Sub Tick()
            Dim fmts As List(Of ProxItem)
            Dim pxs = ProxHelper.ProxList.OrderBy(Function(e) e.Description).Select(Function(e) e.Description).ToList()
            fmts = New List(Of ProxItem)()
            ' When the BSC setting is absent or "False", Hid33BProx is excluded from the list;
            ' otherwise Hid33Prox is.
            If SettingsHelper.DbGet("BSC", "False") = "False" Then
                fmts.Add(New Formats.Hid33BProx())
            Else
                fmts.Add(New Formats.Hid33Prox())
            End If
            ' Facility code users also lose every format whose FacilityUserLength is zero or
            ' negative.
            If _isFacilityUser.Checked Then fmts.AddRange(ProxHelper.ProxList.Where(Function(e) e.FacilityUserLength <= 0))
            pxs.RemoveAll(Function(e) fmts.Select(Function(f) f.Description).Contains(e))
            _cardFormat.Properties.Items.Clear()
            _cardFormat.Properties.Items.AddRange(pxs)
            ' Matches the selected item against each Description by reference; with nothing
            ' selected, the layout and output are left as they were.
            Dim px As ProxItem = ProxHelper.ProxList.FirstOrDefault(Function(f) CObj(f.Description) Is CObj(_cardFormat.SelectedItem))
            If px Is Nothing Then Return
            Lc.GetItemByControl(_cardNumber).Visibility = If(_isFacilityUser.Checked, LayoutVisibility.Never, LayoutVisibility.Always)
            Lc.GetItemByControl(_csnButton).Parent.Visibility = If(Not px.HasPinDecodeSupport, LayoutVisibility.Never, LayoutVisibility.Always)
            _facilityCode.Properties.Increment = Decimal.One
            _facilityCode.Properties.MinValue = Decimal.Zero
            ' Ranges follow the bit widths, so a FacilityCodeLength of 8 allows 0 to 255.
            _facilityCode.Properties.MaxValue = Math.Pow(2, px.FacilityCodeLength) - 1
            With Lc.GetItemByControl(_facilityCode)
                .Enabled = px.HasFacilityCodeSupport
                If Not .Enabled Then _facilityCode.Text = ""
            End With
            _cardNumber.Properties.Increment = Decimal.One
            _cardNumber.Properties.MinValue = Decimal.Zero
            _cardNumber.Properties.MaxValue = Math.Pow(2, px.CardNumberLength) - 1
            With Lc.GetItemByControl(_readerType)
                ' With no reader types the choice is cleared, and with exactly one it is forced;
                ' the user can pick only when there are two or more.
                If px.ReaderTypes.Count = 0 Then
                    _readerType.EditValue = Nothing
                ElseIf px.ReaderTypes.Count = 1 Then
                    _readerType.EditValue = px.ReaderTypes.First()
                End If
                .Enabled = px.ReaderTypes.Count > 1
            End With
            _output.ReadOnly = True
            'Do the magic convert from upload number to security cred
            'here
            With New clsUpdate()
                ' The binary string built from the facility code, card number and reader type is
                ' turned into the final code for this format's ID.
                Dim binStr = px.ConvertToBinaryString(_facilityCode.Text, _cardNumber.Value, _readerType.EditValue)
                _output.Text = .BinaryToProxCode(binStr, px.ID, _readerType.EditValue)
            End With
        End Sub
        Private Sub OnCSNButtonClick(ByVal sender As Object, ByVal e As EventArgs)
            ' An empty ExclusiveLsn means no lock is connected, so the user is told and no dialog
            ' opens.
            If StrHelper.IsNothingOrEmpty(ModTCP.ExclusiveLsn) Then
                FormHelper.ModalMsg("No connected lock detected. This feature requires connected lock with iClass reader.", Nothing)
                Return
            End If
            Dim form As New CsnReaderDialog()
            Dim args As New XtraDialogArgs()
            With args
                .Buttons = {DialogResult.OK, DialogResult.Cancel}
                .Content = form
                .Caption = "CSN Reader"
                AddHandler .Showing, AddressOf form.Showing
                ' Only OK copies the read serial number into the card number; Cancel leaves it
                ' unchanged.
                If XtraDialog.Show(args) = DialogResult.OK Then
                    _cardNumber.Text = form.SerialNumber.Text
                End If
            End With
        End Sub
        Private Sub MeCreated() Handles Me.Load
        End Sub
        Private Sub MeShown() Handles Me.Shown
            _facilityCode.Text = clsSysParamUtil.GetRegistry("proxFacility", "")
            ' A trailing "i" on the stored key is stripped before matching ProxList keys; an
            ' unknown key leaves the format unselected.
            Dim proxId As String = clsSysParamUtil.GetRegistry("proxBits", "").TrimEnd("i"c)
            If proxId <> "" Then
                Dim px As ProxItem = ProxHelper.ProxList.FirstOrDefault(Function(e) e.Key = proxId)
                If px Is Nothing Then Return
                _cardFormat.SelectedItem = px.Description
            End If
        End Sub
        Private Sub MeDestroyed() Handles Me.FormClosing
            ' Any close other than OK keeps the previously stored values and result.
            If Me.DialogResult <> DialogResult.OK Then Return
            clsSysParamUtil.SetRegistry("proxFacility", _facilityCode.Text)
            Dim px As ProxItem = ProxHelper.ProxList.FirstOrDefault(Function(e) CObj(e.Description) Is CObj(_cardFormat.SelectedItem))
            ' Only a recognised format overwrites the stored key, but the output text is published
            ' either way.
            If px IsNot Nothing Then clsSysParamUtil.SetRegistry("proxBits", px.Key)
            sProxilatorResult = _output.Text
        End Sub
    End Class
End Namespace
