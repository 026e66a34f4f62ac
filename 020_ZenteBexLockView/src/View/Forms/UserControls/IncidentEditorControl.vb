' Builds the grid edit-form panel for incident records: a four-row, two-column table of editors
' bound to the row's IncidentNumber, Details, IncidentDate, AddBy, AddDate, ModifyBy and
' ModifyDate fields. Each time the panel becomes visible, it checks whether the focused grid row
' is the new-item row and enables or locks editors to match. On validation it requires an incident
' number and an incident date that is set and not in the future. It marks each failing editor
' through a shared error provider.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports ZenteBex.LockView.Helpers

Namespace View.Forms.UserControls
    <DesignerCategory("")>
    Public Class IncidentEditorControl : Inherits EditFormUserControl

        ''' <summary>
        ''' The grid whose focused row is being edited; it is read on each visibility change to tell
        ''' a new row from an existing one.
        ''' </summary>
        Private ReadOnly _view As GridView
        Private ReadOnly _editIncidentDate As DateEdit = FormHelper.PriralixDateControl("f")
        Private ReadOnly _editAddBy As TextEdit = FormHelper.PriralixTextControl(CStr(True), False)
        Private ReadOnly _editAddDate As DateEdit = FormHelper.PriralixDateControl("f")
        Private ReadOnly _editDesc As TextEdit = FormHelper.PriralixTextControl("", False)
        Private ReadOnly _editInc As TextEdit = FormHelper.PriralixTextControl("", False)
        Private ReadOnly _editModifyBy As TextEdit = FormHelper.PriralixTextControl(CStr(True), False)
        Private ReadOnly _editModifyDate As DateEdit = FormHelper.PriralixDateControl("f")
        ''' <summary>
        ''' Shows the error icons on each editor; both handlers clear it first, so messages from an
        ''' earlier attempt do not linger.
        ''' </summary>
        Private ReadOnly _ex As New DXErrorProvider()
        ''' <summary>
        ''' Set from the focused row on every visibility change; it is true only for the grid's
        ''' new-item row.
        ''' </summary>
        Private _isNew As Boolean = False

        Public Sub New(view As GridView)
            _view = view
            Me.Height = 120

            Dim layoutControl1 = New LayoutControl() With {
                    .AllowCustomization = False,
                    .Dock = System.Windows.Forms.DockStyle.Fill
                }
            ' Table mode lets each item below be placed by an explicit row and column index
            ' instead of flowing in order.
            CType(layoutControl1.Root, LayoutGroup).LayoutMode = DevExpress.XtraLayout.Utils.LayoutMode.Table

            Dim columns1 = New ColumnDefinition() {
                    New ColumnDefinition(CType(layoutControl1.Root, LayoutGroup), 50, SizeType.Percent),
                    New ColumnDefinition(CType(layoutControl1.Root, LayoutGroup), 50, SizeType.Percent)
                }

            ' Clearing first leaves the group with exactly these two equal-width columns and,
            ' below, exactly four rows.
            CType(layoutControl1.Root, LayoutGroup).OptionsTableLayoutGroup.ColumnDefinitions.Clear()
            CType(layoutControl1.Root, LayoutGroup).OptionsTableLayoutGroup.ColumnDefinitions.AddRange(columns1)

            Dim rows1 = New RowDefinition() {
                    New RowDefinition(CType(layoutControl1.Root, LayoutGroup)),
                    New RowDefinition(CType(layoutControl1.Root, LayoutGroup)),
                    New RowDefinition(CType(layoutControl1.Root, LayoutGroup)),
                    New RowDefinition(CType(layoutControl1.Root, LayoutGroup))
                }

            CType(layoutControl1.Root, LayoutGroup).OptionsTableLayoutGroup.RowDefinitions.Clear()
            CType(layoutControl1.Root, LayoutGroup).OptionsTableLayoutGroup.RowDefinitions.AddRange(rows1)

            ' AddItem returns each layout item so its table cell can be set; the captions are what
            ' the user sees, and the variable names do not always follow them.
            Dim lciIncidentNumber = layoutControl1.Root.AddItem("Incident Number:", _editInc)
            Dim lciDateIncident = layoutControl1.Root.AddItem("Incident Date:", _editIncidentDate)
            Dim lciDateTask = layoutControl1.Root.AddItem("Details:", _editDesc)
            Dim lciAdded = layoutControl1.Root.AddItem("Added By:", _editAddBy)
            Dim lciAddDate = layoutControl1.Root.AddItem("Date Added:", _editAddDate)
            Dim lciRefId = layoutControl1.Root.AddItem("Modified By:", _editModifyBy)
            Dim lciRefDate = layoutControl1.Root.AddItem("Date Modified:", _editModifyDate)

            lciIncidentNumber.OptionsTableLayoutItem.RowIndex = 0
            lciIncidentNumber.OptionsTableLayoutItem.ColumnIndex = 0
            lciDateIncident.OptionsTableLayoutItem.RowIndex = 0
            lciDateIncident.OptionsTableLayoutItem.ColumnIndex = 1
            ' Details sits alone on row 1 and spans both columns, so the free-text field gets the
            ' full width.
            lciDateTask.OptionsTableLayoutItem.RowIndex = 1
            lciDateTask.OptionsTableLayoutItem.ColumnIndex = 0
            lciDateTask.OptionsTableLayoutItem.ColumnSpan = 2
            lciAdded.OptionsTableLayoutItem.RowIndex = 2
            lciAdded.OptionsTableLayoutItem.ColumnIndex = 0
            lciAddDate.OptionsTableLayoutItem.RowIndex = 2
            lciAddDate.OptionsTableLayoutItem.ColumnIndex = 1
            lciRefId.OptionsTableLayoutItem.RowIndex = 3
            lciRefId.OptionsTableLayoutItem.ColumnIndex = 0
            lciRefDate.OptionsTableLayoutItem.RowIndex = 3
            lciRefDate.OptionsTableLayoutItem.ColumnIndex = 1

            Me.Controls.Add(layoutControl1)

            Dock = DockStyle.Fill

            ' Each editor is tied to a field of the edited row through its EditValue, so the edit
            ' form loads the row's value into the editor and writes it back on save.
            SetBoundFieldName(_editInc, "IncidentNumber")
            SetBoundPropertyName(_editInc, "EditValue")

            SetBoundFieldName(_editDesc, "Details")
            SetBoundPropertyName(_editDesc, "EditValue")

            SetBoundFieldName(_editIncidentDate, "IncidentDate")
            SetBoundPropertyName(_editIncidentDate, "EditValue")

            SetBoundFieldName(_editAddBy, "AddBy")
            SetBoundPropertyName(_editAddBy, "EditValue")

            SetBoundFieldName(_editAddDate, "AddDate")
            SetBoundPropertyName(_editAddDate, "EditValue")

            SetBoundFieldName(_editModifyBy, "ModifyBy")
            SetBoundPropertyName(_editModifyBy, "EditValue")

            SetBoundFieldName(_editModifyDate, "ModifyDate")
            SetBoundPropertyName(_editModifyDate, "EditValue")
        End Sub

        Private Sub MeVisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
            ' FocusedRowHandle identifies the row the edit form was opened for; IsNewItemRow is
            ' true only for the grid's append row.
            _isNew = _view.IsNewItemRow(_view.FocusedRowHandle)

            _ex.ClearErrors()

            ' The incident number can be typed only when creating a record; for existing rows it
            ' stays fixed.
            _editInc.Enabled = _isNew

            ' The added and modified fields are display-only for every row.
            _editAddBy.Enabled = False
            _editAddDate.Enabled = False

            _editModifyBy.Enabled = False
            _editModifyDate.Enabled = False

        End Sub

        Private Sub MeValidating(sender As IncidentEditorControl, e As CancelEventArgs) Handles MyBase.Validating
            ' Every check below runs even after an earlier one fails, so all errors show together.
            ' Any failure sets e.Cancel, which reports the edit as invalid.
            _ex.ClearErrors()

            If StrHelper.ToString(_editInc.EditValue).Length = 0 Then

                _ex.SetError(_editInc, "Incident number can't be empty.")

                e.Cancel = True

            End If

            ' An unset date may arrive as Nothing or as DBNull from the row, so both count as
            ' missing before CDate is tried.
            If _editIncidentDate.EditValue Is Nothing OrElse TypeOf _editIncidentDate.EditValue Is DBNull Then
                _ex.SetError(_editIncidentDate, "Date must be set.")
                e.Cancel = True
            ElseIf CDate(_editIncidentDate.EditValue) > Now Then
                _ex.SetError(_editIncidentDate, "No future date.")
                e.Cancel = True
            End If

        End Sub

    End Class

End Namespace
