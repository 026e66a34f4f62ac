' Decodes a scanned prox credential into card number and facility code bits, using a selectable
' card format. Scans arrive through ModTCP.ProxScanned while the form's handle exists. Each scan
' is stored in _scanCredential and passed to Tick, which decrypts it, turns it into bits, keeps
' the rightmost TotalLength bits and slices them by the position and length spin values. Choosing
' a format fills those four spins and reruns Tick. An eLock2_frmLockUser instance is kept only to
' switch the credential reader on and off.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvCred
Imports ZenteBex.LockView.Communications
Imports ZenteBex.LockView.Extensions
Imports IxlaLix.Prox
Imports ZenteBex.LockView.View.Layouts
Imports IxlaLix.Helper
Imports IxlaLix.Extension
Imports ZenteBex.LockView.View.Forms.FormTemplates

Namespace View.Forms
<DesignerCategory("")>
Public Class ProxilatorDecoderForm
    Inherits BaseFormTemplate

    Private ReadOnly _ctrlBin As TextEdit = FormHelper.PriralixTextControl(Nothing, True)

    Private ReadOnly _ctrlCf As ComboBoxEdit = FormHelper.PriralixComboControl(
        (From item In ProxHelper.ProxList Order By item.Description Select item.Description).ToList())

    Private ReadOnly _ctrlCFc As TextEdit = FormHelper.PriralixTextControl(Nothing, True)
    Private ReadOnly _ctrlCnl As SpinEdit = FormHelper.PriralixNumberEdit()
    Private ReadOnly _ctrlCnp As SpinEdit = FormHelper.PriralixNumberEdit()
    Private ReadOnly _ctrlCsn As TextEdit = FormHelper.PriralixTextControl(Nothing, True)
    Private ReadOnly _ctrlDec As TextEdit = FormHelper.PriralixTextControl(Nothing, True)
    Private ReadOnly _ctrlFcl As SpinEdit = FormHelper.PriralixNumberEdit()
    Private ReadOnly _ctrlFcp As SpinEdit = FormHelper.PriralixNumberEdit()
    Private ReadOnly _ctrlRawBin As TextEdit = FormHelper.PriralixTextControl(Nothing, True)
    Private _userEditForm As eLock2_frmLockUser

    Public Overrides ReadOnly Property Title As String
        Get
            Return "Prox Card Helper"
        End Get
    End Property

    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return New Size(500, 550)
        End Get
    End Property

    Private Sub OnProxSelection(sender As ComboBoxEdit, e As EventArgs)
        ' Matches with Is, a reference comparison, so it relies on the combo handing back the same
        ' string objects that ProxList holds.
        Dim proxItem = ProxHelper.ProxList.FirstOrDefault(Function(f) f.Description Is sender.SelectedItem)
        If proxItem Is Nothing Then Exit Sub
        _ctrlCnl.EditValue = CStr(proxItem.CardNumberLength)
        _ctrlCnp.EditValue = CStr(proxItem.CardNumberPosition)
        _ctrlFcl.EditValue = CStr(proxItem.FacilityCodeLength)
        _ctrlFcp.EditValue = CStr(proxItem.FacilityCodePosition)
        Tick()
    End Sub

    Private Sub ControlChanged(sender As Object, e As EventArgs)
        Tick()
    End Sub

    Public Sub Tick()
        Try
            Dim proxItem = ProxHelper.ProxList.FirstOrDefault(Function(f) f.Description Is _ctrlCf.SelectedItem)
            ' Nothing is decoded until a card format has been chosen.
            If proxItem Is Nothing Then Exit Sub
            Dim cls = New clsCrypt()
            Dim decrypt = cls.DecryptCred(_scanCredential)
            _ctrlDec.Text = decrypt
            Dim binary = decrypt.Base64toBinaryString()
            ' Strings.Right returns the whole string when it is shorter than TotalLength, so short
            ' reads are not padded.
            Dim rawProx = Strings.Right(binary, proxItem.TotalLength)
            _ctrlRawBin.Text = binary
            _ctrlBin.Text = Strings.Right(rawProx, proxItem.TotalLength)
            ' Example: with rawProx "1101001", position 2 and length 3 give "010", shown as Dec:
            ' 2, Bin: 010.
            Dim cardNumBits = SubBits(rawProx, _ctrlCnp, _ctrlCnl)
            _ctrlCsn.Text =
                If(StrHelper.IsNothingOrEmpty(cardNumBits), "", $"Dec: {Convert.ToInt64(cardNumBits, 2)}, Bin: {cardNumBits}")
            Dim facilityCodeBits = SubBits(rawProx, _ctrlFcp, _ctrlFcl)
            _ctrlCFc.Text =
                If(StrHelper.IsNothingOrEmpty(facilityCodeBits), "", $"Dec: {Convert.ToInt64(facilityCodeBits, 2)}, Bin: {facilityCodeBits}")

        Catch ex As Exception
            ' Any failure, such as a credential that cannot be decrypted or a slice that
            ' Convert.ToInt64 cannot parse as binary, is shown as a modal error instead of being
            ' thrown.
            ex.Message.ModalMsgError()
        End Try
    End Sub

    Dim _scanCredential As String

    Public Sub ProxScanned(zCred As String)
        _scanCredential = zCred
        Tick()
    End Sub

    Private Sub MeCreated() Handles Me.HandleCreated
        ' Subscribing on handle creation and unsubscribing on handle destruction keeps scans from
        ' reaching this form once its window is gone.
        AddHandler ModTCP.ProxScanned, AddressOf ProxScanned
        EnableCredentialReader()
    End Sub

    Private Sub MeDestroyed() Handles Me.HandleDestroyed
        RemoveHandler ModTCP.ProxScanned, AddressOf ProxScanned
        ' Turns the reader off and releases the helper form so that it does not outlive this one.
        _userEditForm.DisableCredentialReader()
        _userEditForm.Dispose()
        _userEditForm = Nothing
    End Sub

    Private Sub EnableCredentialReader()
        ' Each call, including the re-enable button, replaces the previous reader form with a new one.
        If _userEditForm IsNot Nothing Then
            _userEditForm.DisableCredentialReader()
            _userEditForm.Dispose()
        End If
        _userEditForm = New eLock2_frmLockUser()
        _userEditForm.EnableCredentialReader()
    End Sub

    Private Function SubBits(bits As String, ctrl1 As TextEdit, ctrl2 As TextEdit) As String
        ' Blank spin values count as 0, so an empty position starts at the first bit and an empty
        ' length yields an empty slice, which displays as blank.
        Dim index = If(CStr(ctrl1.EditValue).Length <> 0, CInt(ctrl1.EditValue), 0)
        Dim length = If(CStr(ctrl2.EditValue).Length <> 0, CInt(ctrl2.EditValue), 0)
        ' A slice that would run past the end gives an empty string instead of throwing; with 7
        ' bits, position 5 and length 3 (5 + 3 = 8 > 7) give "".
        Return If((index + length) <= bits.Length, bits.Substring(index, length), "")
    End Function

    Public Overrides Sub SetupLayout()
        TopDownFillGroupLayout.Init(Lc, _groups, Nothing, True)
        MyBase.Controls.Add(Lc)
        ' Right-aligns the bit and decrypted texts so that they line up at their last character.
        _ctrlBin.Properties.Appearance.TextOptions.HAlignment = HorzAlignment.Far
        _ctrlDec.Properties.Appearance.TextOptions.HAlignment = HorzAlignment.Far
        _ctrlRawBin.Properties.Appearance.TextOptions.HAlignment = HorzAlignment.Far
        Dim tickEvents As New List(Of Control) From {_ctrlCnl, _ctrlCnp, _ctrlFcl, _ctrlFcp}
        tickEvents.OnChangeRegister(AddressOf Tick)
        ' TextChanged on the format combo drives OnProxSelection, which fills the four spins from
        ' the chosen format.
        AddHandler _ctrlCf.TextChanged, AddressOf OnProxSelection
    End Sub

    ''' <summary>
    ''' The group fields come after the controls they reference because field initializers run in
    ''' declaration order, and _groups comes last because it needs all four groups.
    ''' </summary>
    Private ReadOnly _group1 As Dictionary(Of String, Control) =
        New Dictionary(Of String, Control) From {
            {"", FormHelper.PriralixButton("Re-Enable Credential Reader", AddressOf EnableCredentialReader)}
        }

    Private ReadOnly _group2 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
        {"Raw Serial Number:", _ctrlRawBin},
        {"Card Serial Number:", _ctrlBin},
        {"Decrypt Cred:", _ctrlDec}
    }

    Private ReadOnly _group3 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
        {"Card Number:", _ctrlCsn},
        {"Facility Code:", _ctrlCFc}
    }

    Private ReadOnly _group4 As Dictionary(Of String, Control) = New Dictionary(Of String, Control) From {
        {"Card Format:", _ctrlCf},
        {"Card Number Length:", _ctrlCnl},
        {"Card Number Position:", _ctrlCnp},
        {"Facility Code Length:", _ctrlFcl},
        {"Facility Code Position:", _ctrlFcp}
    }

    Private ReadOnly _groups As Dictionary(Of String, Dictionary(Of String, Control)) =
        New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Actions", _group1},
            {"Bytes From Card Reader", _group2},
            {"Decoded (Based on Settings)", _group3},
            {"Settings", _group4}
        }
End Class
End Namespace
