' Drives the drug-tag and incident editor pages of this form: switching pages, adding, editing,
' deleting and the quick jumps between pages. Add and Edit tiles and the Cancel buttons funnel
' into ChangeEditState, which stores _currentEditState, runs tmrRefresh only outside editing,
' swaps toolbar and layout visibility, and then seeds the selected page's detail editors.
' StoreFocusedRowKey and RestoreFocusedRowKey share _tmpRowKey so a grid can refocus the same
' record after it reloads. Deletion pauses tmrRefresh, asks for confirmation, soft-deletes either
' an incident row or a drug entity, and then refreshes the page.
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.TileItemViewInfos
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.Data.Entity
Imports System.Linq.Expressions
Imports ZenteBex.LockView.db.util
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Models.ContextSQL

Partial Public Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

#Region "helper methods"

    ''' <summary>
    ''' Keeps the focused row's key as display text (IncidentNumber or TagNumber, by page) in
    ''' _tmpRowKey so SetFocusedRow can find the same record again. Any other page clears the key.
    ''' If the key column is missing, _tmpRowKey keeps its old value.
    ''' </summary>
    Private Sub StoreFocusedRowKey()
        If navFrame.SelectedPage Is pgIncidentEditor Then
            If gvIncident.Columns("IncidentNumber") IsNot Nothing Then
                _tmpRowKey = gvIncident.GetFocusedRowCellDisplayText("IncidentNumber")
            End If
        ElseIf navFrame.SelectedPage Is pgDrugTagEditor Then
            Dim column As GridColumn = gvDrugTagEditor.Columns("TagNumber")

            If column IsNot Nothing Then
                _tmpRowKey = gvDrugTagEditor.GetFocusedRowCellDisplayText(column)
            End If
        Else
            _tmpRowKey = ""
        End If
    End Sub

    ''' <summary>
    ''' Blank or whitespace keys do nothing. On the drug tag page, a tag that LocateByValue can't
    ''' find (negative handle) falls back to row 0. On the incident page the located handle is
    ''' assigned as is, including a negative not-found result. Exceptions are only logged, never
    ''' shown.
    ''' </summary>
    Private Sub SetFocusedRow(key As String)
        If Not String.IsNullOrWhiteSpace(key) Then


            Try
                If navFrame.SelectedPage Is pgDrugTagEditor Then

                    Dim rowHandle As Integer = gvDrugTagEditor.LocateByValue("TagNumber", key)
                    gvDrugTagEditor.FocusedRowHandle = If(rowHandle < 0, 0, rowHandle)

                ElseIf navFrame.SelectedPage Is pgIncidentEditor Then

                    gvIncident.FocusedRowHandle = gvIncident.LocateByValue("IncidentNumber", key)
                End If
            Catch e As Exception
                LogThisIDE(e)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The key is used once and then cleared, so a second restore without a new store changes
    ''' nothing.
    ''' </summary>
    Private Sub RestoreFocusedRowKey()
        SetFocusedRow(_tmpRowKey)
        _tmpRowKey = ""
    End Sub

    ''' <summary>
    ''' All three controls are hidden first, so any page other than the three tested ends with none
    ''' of them visible. _pg4 shows the same set as the drug tag page, but SetCrudButtonImages has
    ''' no branch for it, so the tile icons stay as last set.
    ''' </summary>
    Private Sub ShowLeftPanelButtons()
        tbarAddEditDelete.Visible = False
        tbarQuick.Visible = False
        btnNarcColorDoc.Visible = False

        If (navFrame.SelectedPage Is pgDrugTagEditor) OrElse (navFrame.SelectedPage Is _pg4) Then
            tbarAddEditDelete.Visible = True
            tbarQuick.Visible = True
            btnNarcColorDoc.Visible = True
        ElseIf navFrame.SelectedPage Is pgIncidentEditor Then
            tbarAddEditDelete.Visible = True
            tbarQuick.Visible = False
            btnNarcColorDoc.Visible = False
        End If
        SetCrudButtonImages()
    End Sub

    Private Sub SetCrudButtonImages()
        If navFrame.SelectedPage Is pgDrugTagEditor Then
            tbiAdd.Image = My.Resources.add_NARC_tag
            tbiEdit.Image = My.Resources.edit_NARC_tag
            tbiDelete.Image = My.Resources.delete_NARC_tag
        ElseIf navFrame.SelectedPage Is pgIncidentEditor Then
            tbiAdd.Image = My.Resources.add_INCIDENT
            tbiEdit.Image = My.Resources.edit_INCIDENT
            tbiDelete.Image = My.Resources.delete_INCIDENT
        End If
    End Sub

    Private Sub HideColumnChoosers()
        HideChooser(gvDrugTagEditor)
        HideChooser(gvIncident)
    End Sub

    ''' <summary>
    ''' Closes a grid's column customization window only when one is open.
    ''' </summary>
    Private Sub HideChooser(gv As DevExpress.XtraGrid.Views.Grid.GridView)

        If gv.CustomizationForm IsNot Nothing Then
            gv.HideCustomization()
        End If
    End Sub

#End Region

#Region "crud buttons"

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        UpdateConnectedLock(True, 12)
    End Sub

    Private Sub btnNarcColorDoc_Click(sender As Object, e As EventArgs) Handles btnNarcColorDoc.Click
        Try
            ' Process.Start opens the PDF under the app's Manuals folder with its default shell
            ' handler. A missing file or handler surfaces as a modal error instead of an unhandled
            ' exception.
            Process.Start(GetAppPath() & "\Manuals\NARC_iD_eLock-colors_meds-lo.pdf")
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        End Try
    End Sub

    Private Sub btnCancelInc_Click(sender As Object, e As EventArgs) Handles btnCancelInc.Click
        RejectIncidentChanges()
    End Sub

    Private Sub btnSaveInc_Click(sender As Object, e As EventArgs) Handles btnSaveInc.Click
        ' A blank or whitespace-only incident number is refused and nothing is committed.
        If String.IsNullOrWhiteSpace(txtIncidentNumber2.Text) Then
            FormHelper.ModalMsgError("Please enter a valid incident number")
        Else
            CommitIncidentChanges()
        End If
    End Sub

    Private Sub btnSaveTag_Click(sender As Object, e As EventArgs) Handles btnSaveTag.Click
        CommitDrugChanges()
    End Sub

    Private Sub btnCancelTag_Click(sender As Object, e As EventArgs) Handles btnCancelTag.Click
        ' The tag number validation that EnableDrugTagDetails switches on for Add is switched off
        ' before the pending drug changes are rejected.
        EnableTxtTagNumberValidation(False)
        RejectDrugChanges()
    End Sub

    Private Sub tbiAdd_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiAdd.ItemClick
        ChangeEditState(EditState.Add)
    End Sub

    Private Sub tbiEdit_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiEdit.ItemClick
        ChangeEditState(EditState.Edit)
    End Sub

    Private Sub tbiDelete_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiDelete.ItemClick
        Try
            ' The refresh timer is stopped for the confirmation and delete. Finally turns it back
            ' on whether the user answers No, the delete succeeds or an error is shown.
            tmrRefresh.Enabled = False

            If FormHelper.ModalYesNo("You are about to delete item(s). Are you sure?") = DialogResult.Yes Then
                DeleteCurrentItem()
                RefreshCurrentPage()
            End If
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            tmrRefresh.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' The incident branch flags the current row, commits it, then clears that number from every
    ''' Drugs row with SQL. Single quotes are doubled, so O'Neil is sent as 'O''Neil'. The drug
    ''' branch refuses deletion while the tag appears in Inventories and otherwise soft-deletes the
    ''' Drug.
    ''' </summary>
    Private Sub DeleteCurrentItem()
        If navFrame.SelectedPage Is pgIncidentEditor Then
            Dim row As DataRowView = _bsIncidents.Current
            Dim incNum As String = row("IncidentNumber")

            ' The flag and modifier stamps are set before CommitIncidentChanges so the commit
            ' saves them. Drug references are cleared only after the commit.
            MarkIncidentDeleted(row)
            CommitIncidentChanges()

            ' remove the incident number from all drugs
            ExecuteSqlNonQuery(modGlobal.db, "UPDATE Drugs SET IncidentNumber = NULL WHERE IncidentNumber = '" & Replace(incNum, "'", "''") & "'")
        ElseIf navFrame.SelectedPage Is pgDrugTagEditor Then
            Dim currentDrug = TryCast(_bsDrugs.Current, Drug)

            ' The first query matches inventory rows that have any fate code, and the second
            ' matches any inventory row for the tag. Because the first set is inside the second, a
            ' tag with a fate gets the fate message rather than the lock message.
            Dim existingNarc As Inventory = _dbContext.Inventories.FirstOrDefault(
            Function(e) e.FateCode IsNot Nothing AndAlso e.TagNumber = currentDrug.TagNumber)

            Dim existingLockN As Inventory = _dbContext.Inventories.FirstOrDefault(
            Function(e) e.TagNumber = currentDrug.TagNumber)

            Dim isInInventory = existingNarc IsNot Nothing
            Dim isInOneOfTheLocks = existingLockN IsNot Nothing

            If isInInventory Then

                ' A missing fate or lock is shown as Unknown in the message.
                Dim fateCodeName = If(existingNarc.GetFate Is Nothing, Unknown, existingNarc.GetFate.Description)
                Dim lockName = If(existingNarc.Lock Is Nothing, Unknown, existingNarc.Lock.LockName)


                FormHelper.ModalMsgError($"The following narc ""{currentDrug.TagNumber}"" has been assigned a fate of ""{fateCodeName}"". In order to delete this narc from your system you must first perform a shift change on the lock ""{lockName}"" it is current residually held in "" and update that lock to your database. Then you may delete this narc.")
                Return

            ElseIf isInOneOfTheLocks Then
                Dim lockName = If(existingLockN.Lock Is Nothing, Unknown, existingLockN.Lock.LockName)
                FormHelper.ModalMsgError($"Deletion of a Narc while it is in a lock's inventory: ""{lockName}"" is not allowed.")
                Return
            End If

            ' The tag number is used as the key for Find. The row is kept but flagged Deleted,
            ' made inactive with reason "Deleted" and stamped with the operator, and SaveChanges
            ' writes it at once.
            Dim dbDrug As Drug = _dbContext.Drugs.Find(currentDrug.TagNumber)

            dbDrug.Deleted = True
            dbDrug.Active = False
            dbDrug.ReasonInactive = "Deleted"

            dbDrug.ModifyBy = OperatorName
            dbDrug.ModifyDate = Date.Now

            _dbContext.SaveChanges()

        End If
    End Sub

    ''' <summary>
    ''' Only marks and stamps the DataRowView. Persisting is the caller's job, as DeleteCurrentItem
    ''' does with CommitIncidentChanges.
    ''' </summary>
    Private Sub MarkIncidentDeleted(row As DataRowView)
        row("Deleted") = True

        row("ModifyBy") = OperatorName
        row("ModifyDate") = Date.Now
    End Sub

    Private Sub ChangeRefreshTimerState(state As EditState)
        ' The timer runs only in the Disabled state, so automatic refreshes can't reload the grids
        ' while a record is being added or edited.
        tmrRefresh.Enabled = state = EditState.Disabled
    End Sub

    ''' <summary>
    ''' Try/Finally makes the timer follow the new state even if SetRefreshKey throws; the exception
    ''' still propagates afterwards. Any state other than Disabled counts as editing. Editing locks
    ''' navigation, the grids and the toolbars.
    ''' </summary>
    Private Sub ChangeEditState(state As EditState)
        _currentEditState = state

        Try
            If _currentEditState = EditState.Disabled Then
                SetRefreshKey()
            End If

        Finally
            ChangeRefreshTimerState(_currentEditState)
        End Try

        Dim isEditing As Boolean = Not _currentEditState = EditState.Disabled

        tbarAddEditDelete.Enabled = Not isEditing
        tbarQuick.Enabled = Not isEditing
        btnNarcColorDoc.Enabled = Not isEditing
        btnRefresh.Enabled = Not isEditing
        tbarPanelNav.Enabled = Not isEditing
        gcDrugTagEditor.Enabled = Not isEditing
        gcIncident.Enabled = Not isEditing

        ' layoutVisibilityHide drives the Save/Cancel items, shown only while editing.
        ' layoutVisibilityShow and layoutVisibilityBatchEdit drive the save-to-file and batch edit
        ' items, shown only outside editing.
        Dim layoutVisibilityShow, layoutVisibilityHide, layoutVisibilityBatchEdit As DevExpress.XtraLayout.Utils.LayoutVisibility

        If isEditing Then
            layoutVisibilityBatchEdit = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
            layoutVisibilityHide = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            layoutVisibilityShow = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        Else
            layoutVisibilityBatchEdit = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            layoutVisibilityHide = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
            layoutVisibilityShow = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
        End If

        LayoutControlItemSave.Visibility = layoutVisibilityHide
        LayoutControlItemCancel.Visibility = layoutVisibilityHide
        LayoutControlItemSaveInc.Visibility = layoutVisibilityHide
        LayoutControlItemCancelInc.Visibility = layoutVisibilityHide

        lciSaveIE.Visibility = layoutVisibilityShow
        lciSaveNAT.Visibility = layoutVisibilityShow
        lciSaveNBI.Visibility = layoutVisibilityShow
        lciSaveNTE.Visibility = layoutVisibilityShow
        lciBatchEdit.Visibility = layoutVisibilityBatchEdit

        ' The incident lookup shows its text box only while editing. Otherwise the editor part is
        ' hidden.
        luIncidentNumber.Properties.TextEditStyle = If(isEditing, TextEditStyles.Standard, TextEditStyles.HideTextEditor)

        EnablePageDetails()
    End Sub

    Private Sub EnablePageDetails()
        If navFrame.SelectedPage Is pgDrugTagEditor Then
            EnableDrugTagDetails()
        ElseIf navFrame.SelectedPage Is pgIncidentEditor Then
            EnableIncidentDetails()
        End If
    End Sub

    ''' <summary>
    ''' The tag number is typed only in Add, where its validation is also switched on. In Edit it is
    ''' disabled and read-only so the key can't change, and in Disabled it is enabled but read-only.
    ''' </summary>
    Private Sub EnableDrugTagDetails()
        Dim isDisabledState As Boolean = _currentEditState = EditState.Disabled
        Dim isAddState As Boolean = _currentEditState = EditState.Add
        Dim isEditState As Boolean = _currentEditState = EditState.Edit

        If isAddState Then
            txtTagNumber.Enabled = True
            txtTagNumber.ReadOnly = False
            EnableTxtTagNumberValidation(True)
        ElseIf isEditState Then
            txtTagNumber.Enabled = False
            txtTagNumber.ReadOnly = True
        Else
            txtTagNumber.Enabled = True
            txtTagNumber.ReadOnly = True
        End If

        ' Together with the Enabled lines below, this gives: Add makes the fields disabled and
        ' read-only, Edit makes them enabled and writable, and Disabled makes them enabled and
        ' read-only. So in Add only the tag number is entered, and Save tag stays disabled.
        luContainer.ReadOnly = Not isEditState
        luIncidentNumber.ReadOnly = Not isEditState
        txtManufacturer.ReadOnly = Not isEditState
        txtWaste.ReadOnly = Not isEditState
        txtLot.ReadOnly = Not isEditState
        dteExpirationDate.ReadOnly = Not isEditState

        luContainer.Enabled = Not isAddState
        luIncidentNumber.Enabled = Not isAddState
        txtManufacturer.Enabled = Not isAddState
        txtWaste.Enabled = Not isAddState
        txtLot.Enabled = Not isAddState
        dteExpirationDate.Enabled = Not isAddState

        btnSaveTag.Enabled = Not isAddState
        ' The name and audit fields are enabled only outside editing, so they can't be changed in
        ' Add or Edit.
        luNarcName.Enabled = isDisabledState
        txtAddBy.Enabled = isDisabledState
        txtModifyBy.Enabled = isDisabledState
        dteAddDate.Enabled = isDisabledState
        dteModifyDate.Enabled = isDisabledState

        InitDrugTagDetailValues()
    End Sub

    ''' <summary>
    ''' Same tag-style number handling as EnableDrugTagDetails. Details and incident date are
    ''' writable in both Add and Edit, and the audit fields are enabled only outside editing.
    ''' </summary>
    Private Sub EnableIncidentDetails()
        Dim isDisabledState As Boolean = _currentEditState = EditState.Disabled

        If _currentEditState = EditState.Add Then
            txtIncidentNumber2.Enabled = True
            txtIncidentNumber2.ReadOnly = False
        ElseIf _currentEditState = EditState.Edit Then
            txtIncidentNumber2.Enabled = False
            txtIncidentNumber2.ReadOnly = True
        Else
            txtIncidentNumber2.Enabled = True
            txtIncidentNumber2.ReadOnly = True
        End If

        txtDetails.ReadOnly = isDisabledState
        dteIncidentDate.ReadOnly = isDisabledState

        txtAddBy2.Enabled = isDisabledState
        txtModifyBy2.Enabled = isDisabledState
        dteAddDate2.Enabled = isDisabledState
        dteModifyDate2.Enabled = isDisabledState

        InitIncidentDetailValues()
    End Sub

    Private Sub InitIncidentDetailValues()
        ' VB converts the enum to Boolean here, so the body runs only when the state's numeric
        ' value is nonzero. In Add, a new row is appended to _bsIncidents and the add and incident
        ' dates are stamped now. Both Add and Edit stamp the modifier and move focus to the first
        ' field the user must fill.
        If _currentEditState Then
            If _currentEditState = EditState.Add Then
                _bsIncidents.AddNew()
                txtIncidentNumber2.Text = ""

                txtAddBy2.Text = OperatorName
                dteAddDate2.EditValue = Date.Now
                dteIncidentDate.EditValue = Date.Now
            End If

            txtModifyBy2.Text = OperatorName
            dteModifyDate2.EditValue = Date.Now

            If _currentEditState = EditState.Add Then
                txtIncidentNumber2.Focus()
            Else
                txtDetails.Focus()
            End If
        End If
    End Sub

    Private Sub InitDrugTagDetailValues()
        If _currentEditState Then
            If _currentEditState = EditState.Add Then
                ' AddNew on _bsDrugs yields a DrugWithLatestStatus. Its underlying Drug is kept in
                ' _newDrug and stamped with the adding operator and time.
                _newDrug = TryCast(_bsDrugs.AddNew(), DrugWithLatestStatus).GetDrug()

                With _newDrug
                    .AddBy = OperatorName
                    .AddDate = Now
                End With
            End If

            txtModifyBy.Text = OperatorName
            dteModifyDate.EditValue = Date.Now

            If _currentEditState = EditState.Add Then
                txtTagNumber.Focus()
            Else
                luIncidentNumber.Focus()
            End If
        End If
    End Sub

#End Region

#Region "tile bar"

    Private Sub TbiDrugTagEditorClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiDrugTagEditor.ItemClick
        navFrame.SelectedPage = pgDrugTagEditor
    End Sub

    Private Sub tbiConsumedReport_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiConsumedReport.ItemClick
        navFrame.SelectedPage = _pg1
    End Sub

    Private Sub TbiDrugTagAtClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiDrugTagAT.ItemClick
        navFrame.SelectedPage = _pg3
    End Sub

    ''' <summary>
    ''' Selecting the tile and raising its click navigates exactly as a user click would, before the
    ''' audit view is read. The Status filter is then cleared and a TagNumber filter is set to the
    ''' focused tag's text. For example, tag 12345 gives [TagNumber] = '12345'.
    ''' </summary>
    Private Sub tbiQuickAT_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiQuickAT.ItemClick
        tbarPanelNav.SelectedItem = tbiDrugTagAT
        tbiDrugTagAT.OnItemClick()

        ' DirectCast throws InvalidCastException unless the page's form is a NarcIdAuditTrailForm.
        Dim gv = (DirectCast(_pg3.Form, NarcIdAuditTrailForm)).GetView()

        '' Clear all filters.
        gv.Columns("Status").ClearFilter()

        '' Set filters to specific check values
        gv.Columns("TagNumber").FilterInfo = New ColumnFilterInfo($"[TagNumber] = '{gvDrugTagEditor.GetFocusedRowCellDisplayText("TagNumber")}'")
    End Sub

    Private Sub TbiIncidentEditorClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiIncidentEditor.ItemClick
        navFrame.SelectedPage = pgIncidentEditor
    End Sub

    Private Sub tbiNarcBoxInventory_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiNarcBoxInventory.ItemClick
        navFrame.SelectedPage = _pg2
    End Sub

    ''' <summary>
    ''' Reads the focused drug's incident number. An empty value, or no focused row, only shows a
    ''' message. The incident is located before navigating, so the page switches only when that
    ''' incident exists in gvIncident. The target row is then focused and its master detail
    ''' expanded, with all other details collapsed first.
    ''' </summary>
    Private Sub tbiQuickInc_ItemClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiQuickInc.ItemClick
        Dim iNumber = gvDrugTagEditor.GetFocusedRowCellValue("IncidentNumber")

        If StrHelper.IsNothingOrEmpty(iNumber) Then

            FormHelper.ModalMsgInfo("This drug has no incident number or no row selected.")
            Return

        End If

        Dim rowHandle As Integer = gvIncident.LocateByValue("IncidentNumber", iNumber)

        If rowHandle >= 0 Then

            tbarPanelNav.SelectedItem = tbiIncidentEditor
            tbiIncidentEditor.OnItemClick()

            gvIncident.CollapseAllDetails()

            gvIncident.FocusedRowHandle = rowHandle
            gvIncident.SetMasterRowExpanded(rowHandle, True)

        Else

            FormHelper.ModalMsgInfo("This incident doesn't exists.")
            Return

        End If
    End Sub

#End Region

#Region "tile bar gear"

    Private Sub tbiNarcIdSetupClick(sender As Object, e As DevExpress.XtraEditors.TileItemEventArgs) Handles tbiNarcIdSetup.ItemClick
        navFrame.SelectedPage = pgNarcIdSetup
    End Sub

#End Region

#Region "form methods"

    ''' <summary>
    ''' Records the RefreshNarcs setting as True and attaches the page handlers before selecting the
    ''' drug tag page, so that first selection runs them. Finally starts the refresh timer even if
    ''' setup throws; the error is only logged.
    ''' </summary>
    Private Sub frmNarcId_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            SettingsHelper.DbSet("RefreshNarcs", "True")

            AddHandler navFrame.SelectedPageChanged, AddressOf navFrame_SelectedPageChanged
            AddHandler navFrame.SelectedPageChanging, AddressOf navFrame_SelectedPageChanging

            AddHandler gvDrugTagEditor.RowCellStyle, AddressOf gridView_RowCellStyle

            lciPrintNBI.ContentVisible = False
            lciPrintNAT.ContentVisible = False

            navFrame.SelectedPage = pgDrugTagEditor
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            tmrRefresh.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Colors ExpirationDate cells: red once the current time is past the date, black otherwise. A
    ''' DBNull or unparsable value leaves the cell's appearance unchanged, and any exception falls
    ''' back to black.
    ''' </summary>
    Private Sub gridView_RowCellStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs)

        Try

            If e.Column.FieldName = "ExpirationDate" Then

                Dim value As Object = (TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)).GetRowCellValue(e.RowHandle, "ExpirationDate")
                Dim expirationDate As Date

                If Not value Is DBNull.Value AndAlso Date.TryParse(value, expirationDate) Then
                    If Date.Now > expirationDate Then
                        e.Appearance.ForeColor = Color.Red
                    Else
                        e.Appearance.ForeColor = Color.Black
                    End If
                End If

            End If

        Catch ex As Exception
            e.Appearance.ForeColor = Color.Black ' if problems parsing cell
        End Try
    End Sub

    Private Sub MyFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim formPosition As Point = Me.Location
        Dim formSize As Size = Me.Size

        ' When maximized or minimized, Location and Size describe that state, so RestoreBounds
        ' supplies the normal-window position and size.
        If Me.WindowState <> FormWindowState.Normal Then
            formPosition = Me.RestoreBounds.Location
            formSize = Me.RestoreBounds.Size
        End If
    End Sub

    ''' <summary>
    ''' FormClosed fires only after FormClosing has not been cancelled, so the flag stays set while
    ''' closing can still be aborted.
    ''' </summary>
    Private Sub frmNarcId_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        IsNarcIdOpen = False
    End Sub

#End Region

End Class
