' Builds the grid edit-form panel for operator accounts: a name box, a password box, a password
' confirmation box and an access radio group filled from OperatorEditorForm.AclItems, laid out by
' TopDownFillGroupLayout. The name, first password and access editors are bound to the row's
' Username, Password and Acl fields. The confirmation box is not bound and is used only for
' comparison. When the panel becomes visible, it copies the stored password into the confirmation
' box. Validation checks the name rules, name uniqueness for new rows, password length and the
' password match, looking names up through OLE DB or ContextSql depending on IsAccessDb.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Linq
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Model
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms.UserControls
    <DesignerCategory("")>
    Public Class OperatorEditorControl : Inherits EditFormUserControl

        Private ReadOnly _view As GridView
        Private ReadOnly _ctrlName As TextEdit = FormHelper.PriralixTextControl("", False)
        Private ReadOnly _ctrlPass1 As TextEdit = FormHelper.PriralixTextControlPassword("", False)
        Private ReadOnly _ctrlPass2 As TextEdit = FormHelper.PriralixTextControlPassword("", False)
        Private ReadOnly _ctrlAccess As RadioGroup = FormHelper.PriralixRadioGroupControl(New RadioGroupItem() {})

        Private ReadOnly _ex As New DXErrorProvider()

        Public Sub New(view As GridView)
            _view = view

            Size = New Size(300, 300)

            Dim lst As New List(Of RadioGroupItem)
            ' Each radio item stores the access entry's Id as its value and shows its Name, so the
            ' bound Acl field receives the Id.
            For Each oItem In OperatorEditorForm.AclItems
                lst.Add(New RadioGroupItem(oItem.Id, oItem.Name))
            Next

            _ctrlAccess.Properties.Items.AddRange(lst.ToArray)

            ' The keys are the captions shown beside each editor; all four editors go into one
            ' group titled User Details.
            Dim Controls1 As New Dictionary(Of String, Control) From {
                {"Name:", _ctrlName},
                {"Password:", _ctrlPass1},
                {"Password Repeat:", _ctrlPass2},
                {"Access:", _ctrlAccess}}

            Dim dictionary1 = New Dictionary(Of String, Dictionary(Of String, Control)) From {
                {"User Details", Controls1}
               }

            Dim layoutControl1 = New LayoutControl()
            TopDownFillGroupLayout.Init(layoutControl1, dictionary1, Nothing, True)

            Controls.Add(layoutControl1)

            Dock = DockStyle.Fill

            SetBoundFieldName(_ctrlName, "Username")
            SetBoundPropertyName(_ctrlName, "EditValue")

            SetBoundFieldName(_ctrlPass1, "Password")
            SetBoundPropertyName(_ctrlPass1, "EditValue")

            SetBoundFieldName(_ctrlAccess, "Acl")
            SetBoundPropertyName(_ctrlAccess, "EditValue")

        End Sub

        ''' <summary>
        ''' This runs on visibility changes, not on edits to the confirmation box, and prepares the
        ''' panel each time it is shown.
        ''' </summary>
        Private Sub ctrlPass2_EditValueChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

            _ex.ClearErrors()
            ' The name is editable only while the bound username is DBNull, that is, when the row
            ' has no username yet.
            _ctrlName.Enabled = IsDBNull(_ctrlName.EditValue)
            ' Copying the stored password here lets an unchanged existing row pass the match
            ' check; changing the first box then requires typing the same text in the confirmation
            ' box.
            _ctrlPass2.EditValue = _ctrlPass1.EditValue
        End Sub

        Private Sub MeValidating(sender As OperatorEditorControl, e As CancelEventArgs) Handles Me.Validating

            _ex.ClearErrors()

            Dim isNew = _view.IsNewItemRow(_view.FocusedRowHandle)
            Dim oprName As String = StrHelper.ToString(_ctrlName.EditValue)
            Dim pass1 As String = StrHelper.ToString(_ctrlPass1.EditValue)
            Dim pass2 As String = StrHelper.ToString(_ctrlPass2.EditValue)
            ' This value is overwritten by whichever lookup branch runs below.
            Dim nameExists As Boolean = True

            If IsAccessDb Then

                Using conn = New OleDbConnection(OleDbConnString)

                    conn.Open()

                    ' An existing row's own stored name would also be counted, which is why a
                    ' match is treated as a conflict only for new rows further down.
                    Dim query = "SELECT count(*) FROM InterfaceUsers WHERE [Username] = @Username"

                    Using cmdListen = New OleDbCommand(query, conn)

                        cmdListen.Parameters.AddRange(New OleDbParameter() {
                                                                        New OleDbParameter("@Username", oprName)
                                                                  })

                        ' ExecuteScalar returns the single count, and any value above zero means
                        ' the username is already stored.
                        nameExists = cmdListen.ExecuteScalar > 0

                    End Using

                End Using
            Else
                Using sqlCon = New ContextSql

                    nameExists = (From f As InterfaceUser In sqlCon.InterfaceUsers Where f.Username = oprName).Count > 0

                End Using
            End If

            ' The comparison ignores case. If OperatorName is clerk and the entered name is Admin,
            ' clerk differs from admin and the entered name equals admin, so the error is raised.
            ' An operator named admin editing the admin account passes.
            If Not OperatorName.ToLower = oprName.ToLower AndAlso oprName.ToLower = "admin" Then
                _ex.SetError(_ctrlName, "You must be logged in as Admin if you want to edit the Admin account.", ErrorType.Critical)
                e.Cancel = True
            End If

            ' An empty name skips the uniqueness check, so only the empty-name error appears.
            If oprName.Length = 0 Then
                _ex.SetError(_ctrlName, "Name can't be empty.", ErrorType.Critical)
                e.Cancel = True
            Else
                If isNew Then
                    If nameExists Then
                        _ex.SetError(_ctrlName, "This name is already used.", ErrorType.Critical)
                        e.Cancel = True
                    End If
                End If
            End If

            ' For example, abc has length 3 and fails while abcd passes; an empty box has length 0
            ' and also fails.
            If pass1.Length < 4 Then

                _ex.SetError(_ctrlPass1, "Password must be minimum 4 characters.", ErrorType.Critical)

                e.Cancel = True

            End If

            ' Both sides are the StrHelper.ToString results, so the check compares the two boxes'
            ' text exactly, including case.
            If Not pass1 = pass2 Then

                _ex.SetError(_ctrlPass2, "Password must match.", ErrorType.Critical)

                e.Cancel = True

            End If
        End Sub
    End Class

End Namespace
