' Event handlers for the Narc ID form. A timer watches a database setting and refreshes the
' current page when the flag is set. Tag-number entry is checked against a TagIdManager and the
' existing drugs; a tag that passes fills _newDrug and unlocks the remaining detail fields. The
' container grid keeps container names unique, saves each committed edit at once and deletes
' selected rows on Ctrl+Delete, all through the shared _dbContext. Duplicate and lookup queries
' use a short-lived ContextSql, so they read saved rows rather than the shared context's pending
' changes.
Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Localization
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Model
Imports ZenteBex.LockView.View.Dialogs
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.TagIdManager

Partial Public Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

#Region "RefreshView"


#End Region

    ''' <summary>
    ''' Runs on every tick but refreshes only when the setting is exactly "True". The flag is reset
    ''' to "False" before refreshing, so each time it is set it causes a single refresh.
    ''' </summary>
    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        If SettingsHelper.DbGet("RefreshNarcs", "") = "True" Then
            SettingsHelper.DbSet("RefreshNarcs", "False")
            RefreshCurrentPage()
        End If
    End Sub
    ''' <summary>
    ''' Column choosers are hidden before the frame switches pages, while the old page is still
    ''' current.
    ''' </summary>
    Private Sub navFrame_SelectedPageChanging(sender As Object, e As SelectedPageChangingEventArgs)
        HideColumnChoosers()
    End Sub

    ''' <summary>
    ''' Exceptions from building the new page are shown in a modal error box instead of escaping the
    ''' event handler.
    ''' </summary>
    Private Sub navFrame_SelectedPageChanged(sender As Object, e As SelectedPageChangedEventArgs)
        Try
            ShowCurrentPage()
        Catch ex As Exception
            ModalMsgError(ex)
        End Try

    End Sub

    Private Sub luIncidentNumber_ParseEditValue(sender As Object, e As ConvertEditValueEventArgs) Handles _
        luIncidentNumber.ParseEditValue
        ' Empty or whitespace-only text is stored as DBNull, so the lookup holds no incident
        ' rather than an empty string.
        If e.Value Is Nothing OrElse String.IsNullOrWhiteSpace(e.Value.ToString) Then
            e.Value = DBNull.Value
        End If
    End Sub


    ''' <summary>
    ''' The Validating handler is attached here instead of with Handles so it can be detached once a
    ''' tag is accepted. AddHandler does not check for an existing subscription: each call with True
    ''' adds one more, and each call with False removes one.
    ''' </summary>
    Private Sub EnableTxtTagNumberValidation(Optional ByVal enable As Boolean = True)
        If enable Then
            AddHandler txtTagNumber.Validating, AddressOf txtTagNumber_Validating
        Else
            RemoveHandler txtTagNumber.Validating, AddressOf txtTagNumber_Validating
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a tag is accepted. An exception from the TagIdManager, or the
    ''' duplicate error thrown below, is shown modally and gives False, leaving the text box
    ''' editable. On success the text box is locked and _newDrug takes its type, EPC and tag number
    ''' from the manager.
    ''' </summary>
    Private Function txtTagNumberValidates() As Boolean
        Try
            Dim tagManager = New ZenteBex.TagIdManager.TagIdManager(txtTagNumber.Text, db)
            ' The typed text is upper-cased before the comparison, so typing "ab12" is checked as
            ' "AB12".
            If _dbContext.Drugs.Any(Function(e) String.Equals(e.TagNumber, txtTagNumber.Text.ToUpper)) Then
                Throw New Exception("This Narc Tag Number is already in the system!")
            End If

            ' Validation is detached before the text box is rewritten and locked, so leaving the
            ' box later does not run the check again.
            EnableTxtTagNumberValidation(False)

            luNarcName.EditValue = tagManager.NarcNameId
            ' The text box shows the manager's TagId, and _newDrug.TagNumber is read from it
            ' below, so this assignment must come first.
            txtTagNumber.Text = tagManager.TagId

            txtTagNumber.Enabled = False
            txtTagNumber.ReadOnly = True

            With _newDrug
                .DrugTypeID = tagManager.NarcNameId
                .EPC = tagManager.EPC
                .TagNumber = txtTagNumber.Text
            End With
            Return True
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
        Return False
    End Function

    Private Sub txtTagNumber_Validating(sender As Object, e As CancelEventArgs)
        ' Cancelling keeps focus in the tag box until a tag passes.
        If Not txtTagNumberValidates() Then
            e.Cancel = True
        End If
    End Sub

    Private Sub txtTagNumber_Validated(sender As Object, e As EventArgs) Handles txtTagNumber.Validated
        DoTxtTagNumberValidated()
    End Sub

    ''' <summary>
    ''' Used by both the Validated event and the Tab key path. It unlocks the detail editors and the
    ''' save button, then moves focus to the manufacturer field.
    ''' </summary>
    Private Sub DoTxtTagNumberValidated()

        luContainer.ReadOnly = False
        luIncidentNumber.ReadOnly = False
        txtManufacturer.ReadOnly = False
        txtWaste.ReadOnly = False
        txtLot.ReadOnly = False
        dteExpirationDate.ReadOnly = False

        luContainer.Enabled = True
        luIncidentNumber.Enabled = True
        txtManufacturer.Enabled = True
        txtWaste.Enabled = True
        txtLot.Enabled = True
        dteExpirationDate.Enabled = True
        btnSaveTag.Enabled = True

        txtManufacturer.Focus()
    End Sub

    Private Sub txtTagNumber_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles _
        txtTagNumber.PreviewKeyDown
        ' Marking Tab as an input key sends it to KeyDown instead of letting the form move focus.
        If (e.KeyCode = Keys.Tab) Then
            e.IsInputKey = True
        End If
        Select Case e.KeyCode
            Case Keys.Up
        End Select
    End Sub

    Private Sub txtTagNumber_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTagNumber.KeyDown
        If (e.KeyCode = Keys.Tab) Then
            ' Focus never leaves the box here, so Validating and Validated do not fire. Validation
            ' therefore runs directly, and the unlock step is called only if the tag passes.
            e.SuppressKeyPress = True
            If txtTagNumberValidates() Then
                DoTxtTagNumberValidated()
            End If
        End If
    End Sub

    Private Sub picBigLogo_MouseEnter(sender As Object, e As EventArgs) Handles picBigLogo.MouseEnter
        ' While the application wait cursor is on, the cursor is left alone. Otherwise it is reset
        ' to the default arrow.
        If Not Application.UseWaitCursor Then TryCast(sender, PictureEdit).Cursor = Cursors.Default
    End Sub

    Private Sub TileBar_MouseEnter(sender As Object, e As EventArgs) Handles tbarPanelNav.MouseEnter,
                                                                            tbarAddEditDelete.MouseEnter,
                                                                            tbarQuick.MouseEnter
        ' Applies the same cursor rule to all three tile bars.
        If Not Application.UseWaitCursor Then TryCast(sender, TileBar).Cursor = Cursors.Default
    End Sub

    Private Sub chklstAtLockIndicators_MouseEnter(sender As Object, e As EventArgs) Handles _
        chklstFates.MouseEnter,
        chklstAtLockIndicators.MouseEnter
        If Not Application.UseWaitCursor Then TryCast(sender, CheckedListBoxControl).Cursor = Cursors.Default
    End Sub

#Region "Narc Incident"
#End Region

#Region "Narc Inventory"
    Private Sub gvNarcBoxInventory_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles _
        gvNarcBoxInventory.PopupMenuShowing
        Try
            ' Only column-header menus are changed. Items are matched by the active GridLocalizer
            ' caption, so the same entries are hidden whatever language is active. Errors are
            ' logged, not shown.
            If (e.Menu.MenuType = GridMenuType.Column) Then
                Dim colMenu As DXSubMenuItem = e.Menu
                For Each itm As DXMenuItem In colMenu.Items
                    If (itm.Caption = GridLocalizer.Active.GetLocalizedString(GridStringId.MenuColumnFilterEditor) OrElse
                        itm.Caption = GridLocalizer.Active.GetLocalizedString(GridStringId.MenuColumnFilter) OrElse
                        itm.Caption = GridLocalizer.Active.GetLocalizedString(GridStringId.MenuColumnShowAllColumns) OrElse
                        itm.Caption = GridLocalizer.Active.GetLocalizedString(GridStringId.MenuColumnRemoveColumn) OrElse
                        itm.Caption = GridLocalizer.Active.GetLocalizedString(GridStringId.MenuColumnShowVisualEditor) OrElse
                        itm.Caption = GridLocalizer.Active.GetLocalizedString(GridStringId.MenuColumnShowColumnChooser)) Then
                        itm.Visible = False
                    End If
                Next
            End If

        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub

    Private Sub gvNarcBoxInventory_MasterRowExpanded(sender As Object, e As CustomMasterRowEventArgs) Handles _
        gvNarcBoxInventory.MasterRowExpanded
        ' Hides LockSN in the first detail view (relation index 0) each time a master row expands.
        ' A VisibleIndex of -1 removes a column from view.
        DirectCast(gvNarcBoxInventory.GetDetailView(e.RowHandle, 0), GridView).Columns("LockSN").VisibleIndex = -1
    End Sub

    Private Sub gvNarcBoxInventory_CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs) _
        Handles gvNarcBoxInventory.CustomColumnDisplayText
        FormatDateColumn(e)
    End Sub


    Private Sub luIncidentNumber_KeyDown(sender As Object, e As KeyEventArgs) Handles luIncidentNumber.KeyDown
        ' Backspace or Delete clears the incident to DBNull, the same as the ParseEditValue rule.
        ' The keystroke is suppressed, so the text is never partly edited.
        If e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Delete Then
            luIncidentNumber.EditValue = DBNull.Value
            e.SuppressKeyPress = True
        End If
    End Sub
#End Region

#Region "Containers"


    ''' <summary>
    ''' Rejects a container name already in the database, comparing trimmed text. An existing
    ''' tracked row whose trimmed name equals its original name is skipped, so renaming "Box A" to "
    ''' Box A " is not reported as its own duplicate. New or detached rows are always checked.
    ''' </summary>
    Private Sub GridViewContainers_ValidateRow(sender As Object, e As DevExpress.XtraGrid.Views.Base.ValidateRowEventArgs) _
        Handles _
        GridViewContainers.ValidateRow

        Dim aka As String = Convert.ToString(TryCast(sender, GridView).GetRowCellValue(e.RowHandle, GridContainersName)).Trim
        Dim editedRow = TryCast(TryCast(sender, GridView).GetRow(e.RowHandle), ZenteBex.lvupdate.Models.ContextSQL.Container)
        If editedRow IsNot Nothing Then
            Dim entry = _dbContext.Entry(editedRow)
            If entry.State <> EntityState.Added AndAlso entry.State <> EntityState.Detached AndAlso
                Convert.ToString(entry.OriginalValues("ContainerName")).Trim = aka Then Return
        End If

        ' A fresh context queries saved rows only, not the shared context's unsaved edits.
        Using newdb = New ZenteBex.lvupdate.Models.ContextSQL.ContextSql
            Dim dupCheck = newdb.Containers.FirstOrDefault(Function(f) f.ContainerName = aka)
            If Not dupCheck Is Nothing Then
                e.ErrorText = $"{ "This container name already exists" }"
                e.Valid = False
            End If
        End Using

    End Sub

    Private Sub GridViewContainers_RowUpdated(sender As Object, e As EventArgs) Handles GridViewContainers.RowUpdated
        Try
            ' Each committed row edit is saved at once through the shared context, and a failed
            ' save is shown modally.
            _dbContext.SaveChanges()
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
    End Sub

    Private Sub GridViewContainers_KeyDown(sender As Object, e As KeyEventArgs) Handles GridViewContainers.KeyDown
        ' Stops Ctrl+Delete from opening a second confirmation while one is already open.
        If (_isModalOpen) Then Return
        If Not (e.KeyCode = Keys.Delete And e.Modifiers = Keys.Control) Then Return
        Dim gv As GridView = sender

        If gv.SelectedRowsCount = 0 Then Return
        Dim dList As New List(Of String)
        Dim indexList As New List(Of Integer)
        ' Row handles are collected first and then sorted in descending order, so deleting from
        ' the highest handle down leaves the lower handles pointing at the same rows. For example,
        ' selected rows 2 and 5 are deleted as 5 and then 2.
        For Each selectedRow As Integer In gv.GetSelectedRows.Clone
            Dim item As ZenteBex.lvupdate.Models.ContextSQL.Container = gv.GetRow(selectedRow)
            dList.Add(item.ContainerName)
            indexList.Add(selectedRow)
        Next
        indexList.Sort()
        indexList.Reverse()

        Dim msg = $"Delete {String.Join(", ", dList)}?"
        _isModalOpen = True
        If ModalYesNo(msg) <> DialogResult.Yes Then
            _isModalOpen = False
            Return
        Else
            _isModalOpen = False
            For Each index As Integer In indexList
                gv.DeleteRow(index)
            Next

            Try
                ' One SaveChanges call commits all the deletions together, after the grid has
                ' removed the rows.
                _dbContext.SaveChanges()
            Catch ex As Exception
                ModalMsgError(ex)
            End Try

        End If


    End Sub


#End Region

#Region "Drug Tag Editor"

    Private Sub DrugTagEditor_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles _
        gvDrugTagEditor.PopupMenuShowing
        Dim menu = e.Menu
    End Sub

#End Region
#Region "Edits for Narc ID"

#End Region


    ''' <summary>
    ''' Runs on every change to the tag text, including the rewrite done during validation. The
    ''' waste box is cleared, then filled from the first DrugWastes record for that tag, except in
    ''' Add state, where it stays empty.
    ''' </summary>
    Private Sub DrugTagEditor_RowClick(sender As Object, e As EventArgs) Handles txtTagNumber.EditValueChanged
        txtWaste.Text = ""
        If Not StrHelper.IsNothingOrEmpty(txtTagNumber.Text) AndAlso _currentEditState <> EditState.Add Then
            Using newdb = New ZenteBex.lvupdate.Models.ContextSQL.ContextSql
                Dim waste = newdb.DrugWastes.FirstOrDefault(Function(f) f.TagNumber = txtTagNumber.Text)
                If Not waste Is Nothing Then
                    txtWaste.Text = waste.Details
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Returns True after saving a new incident and False on Cancel or any error. Only a Cancel
    ''' result stops here; any other dialog result goes on to save.
    ''' </summary>
    Private Function NewIncidentFromLookupBox() As Boolean
        Try
            Dim iDialog As New IncidentDetailDialog
            Dim args As New XtraDialogArgs(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                           DevExpress.Utils.DefaultBoolean.Default, Nothing)
            args.Buttons = New DialogResult() {DialogResult.OK, DialogResult.Cancel}
            args.Content = iDialog
            args.Caption = "New Incident"
            If XtraDialog.Show(args) = DialogResult.Cancel Then Return False

            Using newdb As New ContextSql
                ' The incident number is the text typed in the lookup. The date is the dialog's
                ' date text, a space and the current time in "HH:mm:ss tt", for example 14:05:09
                ' PM.
                Dim newIncident As New Incident With _
                 {
                     .IncidentNumber = CType(luIncidentNumber.EditValue, String),
                     .IncidentDate = $"{iDialog.Date.Text} {Now.ToString("HH:mm:ss tt")}",
                     .Details = iDialog.Details.Text,
                     .AddBy = OperatorName,
                     .AddDate = Now
                 }
                newdb.Incidents.Add(newIncident)
                newdb.SaveChanges()
            End Using
            Return True
        Catch ex As Exception
            ModalMsgError(ex)
        End Try
        Return False
    End Function

    Private Sub LnkLastKnownLocation_Click(sender As Object, e As EventArgs) Handles lnkLastKnownLocation.Click
        Dim mTagLastKnowLocationForm = _
            New TagLastKnowLocationForm(txtTagNumber.Text)
        ' Opens the last-known-location window for the current tag text, modal to this form.
        mTagLastKnowLocationForm.ShowDialog(Me)
    End Sub

    Private Sub btnSaveNTE_Click(sender As Object, e As EventArgs) _
        Handles btnSaveNTE.Click
        ' Sends the drug tag grid to the shared print and export helper.
        PrintHelper.SendToPrintExport(gcDrugTagEditor, "")
    End Sub

    Private Sub btnSaveIE_Click(sender As Object, e As EventArgs) _
        Handles btnSaveIE.Click
        ' Sends the incident grid to the same print and export helper.
        PrintHelper.SendToPrintExport(gcIncident, "")
    End Sub

    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles btnBatchEdit.Click
        ' Opens the batch edit form's default instance as a modal dialog owned by this form.
        frmNarcIdDrugBatchEdit.ShowDialog(Me)
    End Sub

End Class
