' Edits up to five manufacturer users kept in the shared MFUsers array, one row of controls per
' user (credential, type, Dual PIN, supervisor flag). Load copies MFUsers into the rows and may
' lock the form, OK validates the rows and writes them back, and a card swipe fills whichever row
' last had user-text focus. IsManufUsersOpen is true from load until unload.
Imports DorteTia.VB6Library
Imports ZenteBex.LockView.Helpers

Partial Class frmMFUsers

    ''' <summary>
    ''' Row index used by HandleCardRead; set when a user text box gains focus and 0 before any has.
    ''' </summary>
    Public iFocusIndex As Short
    Public txtDual As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)
    Public chkUser As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)
    Public cmbUser As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6ComboBox)
    Public txtUser As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)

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
        txtDual = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtDual_004, txtDual_003, txtDual_002, txtDual_001, txtDual_000})
        chkUser = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6CheckBox)(New DorteTia.VB6Library.VB6CheckBox() {chkUser_004, chkUser_003, chkUser_002, chkUser_001, chkUser_000})
        cmbUser = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6ComboBox)(New DorteTia.VB6Library.VB6ComboBox() {cmbUser_004, cmbUser_003, cmbUser_002, cmbUser_001, cmbUser_000})
        txtUser = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6TextBox)(New DorteTia.VB6Library.VB6TextBox() {txtUser_004, txtUser_003, txtUser_002, txtUser_001, txtUser_000})
        Me.ObjectIsInitializing = False
    End Sub
    
    ''' <summary>
    ''' Puts the swiped credential in the focused row: the combo shows the description for type cd,
    ''' and for "AB" trailing letters are stripped before the text is stored.
    ''' </summary>
    Public Sub HandleCardRead(data As String, cd As String)

        'handles AB CRED SWIPES
        cmbUser.Item(iFocusIndex).Text = GetCredDescrFromCredType(cd, False)

        If cd = "AB" Then
            data = StripRearAlphas(data)
        End If
        txtUser.Item(iFocusIndex).Text = data
    
    End Sub

    Private Sub cmdCancel_Click() Handles cmdCancel.Click
        VB6Methods.Unload6(Me)
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click

        Try
            Dim CredType As String = ""
            Dim i As Short
            Dim X As Integer = 0
            ' Snapshot restored on every validation failure.
            Dim kept As MfUser() = MFUsers.ToArray()

            ' A stored user whose Pin is in no user text box is blanked in place at position X.
            ' For example, with stored pins "12","34" and only "12" on screen, the "34" slot
            ' becomes an empty record.
            For Each puserRecord In MFUsers
                If (From c As DorteTia.VB6Library.VB6TextBox In txtUser Where c.Text = puserRecord.Pin).FirstOrDefault Is Nothing Then
                    MFUsers(X) = New MfUser() With {
                    .DualPin = "",
                    .Pin = "",
                    .Type = "",
                    .Supervisor = False
                }
                End If
                X += 1
            Next

            ' Descending order puts empty pins last, so kept users fill the low slots; rows are
            ' then written by index regardless of which user the sort left there.
            MFUsers = (From e In MFUsers Order By e.Pin Descending).ToArray

            For i = 0 To 4
                txtDual.Item(i).Text = Trim(txtDual.Item(i).Text)
                txtUser.Item(i).Text = Trim(txtUser.Item(i).Text)

                'validate
                If txtUser.Item(i).Text = "" Then
                    ' A row with no credential is reset to the first type, no supervisor and no
                    ' Dual PIN, and its slot is blanked (the sort above may have moved a user there).
                    cmbUser.Item(i).ListIndex = 0
                    chkUser.Item(i).Checked = False
                    txtDual.Item(i).Text = ""
                    MFUsers(i) = New MfUser() With {.DualPin = "", .Pin = "", .Type = "", .Supervisor = False}
                Else
                    If txtDual.Item(i).Text <> "" Then
                        ' A non-empty Dual PIN is checked as type "EA" before the main credential.
                        If Not ValidCred(txtDual.Item(i).Text, "EA", True) Then
                            ' Row numbers in messages are zero-based, so the first row reports
                            ' "User #0".
                            FormHelper.ModalMsgError("Please fix the Dual Pin entry for User #" & i)
                            SelectText(txtDual.Item(i))
                            ' Validation stops at the first bad row; MFUsers is put back as it
                            ' was, so Cancel keeps the saved users.
                            MFUsers = kept
                            Exit Sub
                        End If
                    End If
                    ' The type code comes from the combo's label and decides how the credential is
                    ' validated.
                    CredType = GetCredTypeFromLabel(cmbUser.Item(i).Text)
                    If ValidCred(txtUser.Item(i).Text, CredType, True) Then
                        MFUsers(i).Pin = txtUser.Item(i).Text
                        MFUsers(i).Type = cmbUser.Item(i).Text
                        MFUsers(i).DualPin = txtDual.Item(i).Text
                        If chkUser.Item(i).Checked = True Then
                            MFUsers(i).Supervisor = True
                        Else
                            MFUsers(i).Supervisor = False
                        End If
                    Else
                        FormHelper.ModalMsgError("Please fix the Cred entry for User #" & i)
                        txtUser.Item(i).SetFocus()
                        MFUsers = kept
                        Exit Sub
                    End If
                End If
            Next
            VB6Methods.Unload6(Me)
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Disables every text box, check box and combo box, hides OK and turns Cancel into Close.
    ''' </summary>
    Private Sub MakeFormViewOnly()

        For Each objControl As Object In Controls6

            Dim c As Control = CType(objControl, Control)

            If TypeOf objControl Is VB6TextBox _
                Or TypeOf objControl Is VB6CheckBox Or TypeOf objControl Is VB6ComboBox Then
                c.Enabled = False
            End If
        Next

        cmdOK.Visible = False

        cmdCancel.Caption = "Close"

    End Sub

    ''' <summary>
    ''' Combos are filled before the rows are copied in, so setting Text can pick a listed
    ''' description; MFUsers must hold at least five entries.
    ''' </summary>
    Private Sub FormLoad() Handles Me.Load

        Try
            IsManufUsersOpen = True
            Dim i As Short

            For i = 0 To 4
                LoadCmbCredDescr(cmbUser.Item(i))
            Next

            For i = 0 To 4
                txtUser.Item(i).Text = MFUsers(i).Pin
                ' An empty stored type leaves the combo at its loaded default.
                If MFUsers(i).Type <> "" Then
                    cmbUser.Item(i).Text = MFUsers(i).Type
                End If
                txtDual.Item(i).Text = MFUsers(i).DualPin
                If MFUsers(i).Supervisor = True Then
                    chkUser.Item(i).Checked = True
                Else
                    chkUser.Item(i).Checked = False
                End If
            Next

            ' Read-only when an admin is logged in and the manufacturer form's button reads
            ' "Edit", or when no admin is logged in and users already exist.
            If (IsManufAdminLogged And frmManufacturer.cmdSaveOrEditPreset.Caption = "Edit") _
                Or (Not IsManufAdminLogged And Not frmManufacturer.NoMFUsers()) Then
                MakeFormViewOnly()
            End If

        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try

    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload
        IsManufUsersOpen = False
    End Sub

    Private Sub txtUser_GotFocus(ByRef Index As Short)
        iFocusIndex = Index
    End Sub

    ''' <summary>
    ''' Keeps 48–57 (digits), 65–70 (uppercase A–F) and 8 (backspace); any other key is set to 0 and
    ''' dropped, so lowercase hex is refused.
    ''' </summary>
    Private Sub txtUser_KeyPress(ByRef Index As Short, ByRef KeyAscii As Short)
        'allow 0 thru 9, A thru F and backspace
        If (KeyAscii < 48 Or KeyAscii > 57) AndAlso _
              (KeyAscii < 65 Or KeyAscii > 70) AndAlso _
              KeyAscii <> 8 Then
            KeyAscii = 0
        End If
    End Sub

End Class
