' Collects a user name and password, looks the name up in MfrAdminUsers through modGlobal.db, and
' checks the typed password against the stored one with modCrypt.CheckCrypt. On a match it sets
' sMfrAdminName and IsManufAdminLogged, then unloads the form; otherwise it shows an error and
' selects the user name. Blank fields are rejected before any query runs. When a debugger is
' attached, activation fills both boxes and submits them.
Imports DorteTia.VB6Library

Friend Class frmMfrLogin
    Inherits DorteTia.VB6Library.VB6Form


    Public lblLabels As DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)
    Private Const _manuf As String = "manuf"

    ''' <summary>
    ''' A shared constructor runs before the first instance is built, so the library setup happens
    ''' ahead of any form construction.
    ''' </summary>
    Shared Sub New()
        VisualBasic6_Support.EnsureVB6LibraryInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        lblLabels = New DorteTia.VB6Library.VB6ControlArray(Of DorteTia.VB6Library.VB6Label)(New DorteTia.VB6Library.VB6Label() {lblLabels_001, lblLabels_000})
        MyBase.ObjectIsInitializing = False
    End Sub

    Private Sub cmdOK_Click() Handles cmdOK.Click
        Dim rs As DorteTia.LightODBC.ADORecordset = New DorteTia.LightODBC.ADORecordset

        Try
            If txtPassword.Text <> "" And txtUserName.Text <> "" Then

                ' Each apostrophe in the name is doubled so the whole name stays inside the SQL
                ' string literal.
                rs.Open("SELECT * FROM MfrAdminUsers WHERE UserName= '" & Replace(txtUserName.Text, "'", "''") & "'", modGlobal.db, DorteTia.LightODBC.ADOCursorTypeEnum.adOpenStatic, DorteTia.LightODBC.ADOLockTypeEnum.adLockReadOnly, -1)
                If Not rs.EOF Then
                    If modCrypt.CheckCrypt(Me.txtPassword.Text, CStr(rs.Fields("Password").Value)) Then
                        sMfrAdminName = txtUserName.Text
                        IsManufAdminLogged = True
                        Unload6(Me)
                    Else
                        Helpers.FormHelper.ModalMsgError("Invalid entry, please try again!" & vbCr & "Remember, passwords are case-sensitive.")
                        txtUserName.SetFocus()
                        txtUserName.SelStart = 0
                        ' Selecting the whole user name lets the next typing replace it.
                        txtUserName.SelLength = Len6(txtUserName.Text)
                    End If
                Else
                    Helpers.FormHelper.ModalMsgError("Invalid entry, please try again!")
                    txtUserName.SetFocus()
                    txtUserName.SelStart = 0
                    txtUserName.SelLength = Len6(txtUserName.Text)
                End If
                rs.Close()
            Else
                Helpers.FormHelper.ModalMsgError("Invalid Username or Password, please try again!" & vbCr & "You cannot leave Username or Password blank!")
                ' Focus goes to the empty box; if the name is filled, the password must be the
                ' empty one.
                If txtUserName.Text = "" Then
                    txtUserName.SetFocus()
                Else
                    txtPassword.SetFocus()
                End If
            End If
            rs = Nothing
        Catch ex As Exception
            Helpers.FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    Private Sub Form_Activate() Handles MyBase.Activate


        ' Without a debugger, the user types the credentials.
        If System.Diagnostics.Debugger.IsAttached Then
            txtUserName.Text = _manuf
            txtPassword.Text = _manuf
            DoEvents6()
            Call cmdOK_Click()
        Else
            txtUserName.SetFocus()
        End If
    End Sub
End Class
