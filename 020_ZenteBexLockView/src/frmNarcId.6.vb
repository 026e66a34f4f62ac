' Drives the drug-tag tab of the form. SetupDrugs loads drugs into the shared _bsDrugs binding
' source behind the grid and attaches read-only lookup editors that show drug type and container
' names. CommitDrugChanges copies the detail editors' values into one ContextSql unit, covering
' the drug, its waste record and an optional log entry, and saves it. After saving it calls
' RejectDrugChanges to reload _bsDrugs and disable editing. The focused row is recorded before the
' save and restored through _tmpRowKey afterwards, and _newDrug holds a pending unsaved drug until
' a commit adds it.
Imports System.ComponentModel
Imports System.Data.Entity
Imports DevExpress.Data
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.lvupdate.Models.ContextSql.Base
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.OledbHelper
Imports MultiSelectDropDown = DevExpress.XtraEditors.CheckedComboBoxEdit
Imports DevExpressMessageBox = DevExpress.XtraEditors.XtraMessageBox
Imports lvUpdate

Partial Public Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Tab Narc ID - Edit Dialog - Commit/Reject"

    Private Async Sub SetupDrugs()
        ' BeginUpdate suppresses grid repaints during the rebuild, and the Finally block always
        ' pairs it with EndUpdate, even when loading throws.
        gcDrugTagEditor.BeginUpdate()
        Try
            ' Change the datasource to bind to instead of using queries
            _bsDrugs.DataSource = Await LoadDrugs()

            gcDrugTagEditor.DataSource = _bsDrugs

            ' Awaited so the lookup editors are attached once the drug types and containers finish
            ' loading.
            Await AddLookupColumnsDrugTag()
            HideColumn("Deleted", gvDrugTagEditor)
            HideColumn("EPC", gvDrugTagEditor)

            SetColumnOrder(
                    New String() _
                            {"TagNumber", "DrugTypeID", "Status", "ModifyBy", "ModifyDate" _
                             , "Active", "ReasonInactive", "AddBy", "AddDate", "IncidentNumber", "ExpirationDate", "Lot", "Manufacturer",
                             "ContainerID"}, gvDrugTagEditor)
            gvDrugTagEditor.OptionsFind.AllowFindPanel = True
            gvDrugTagEditor.OptionsFind.AlwaysVisible = True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            ' Runs in Finally, so the detail editors are bound to _bsDrugs even if the load
            ' failed.
            SetDrugsBindings()
            gcDrugTagEditor.EndUpdate()
            Me.gvDrugTagEditor.BestFitColumns()
        End Try
    End Sub

    ''' <summary>
    ''' Each lookup maps the stored ID foreign key to a display name. Empty NullText shows a blank
    ''' cell for rows without a drug type or container.
    ''' </summary>
    Private Async Function AddLookupColumnsDrugTag() As Task
        Dim rilueDrugType = New RepositoryItemLookUpEdit
        With rilueDrugType
            .ReadOnly = True
            .TextEditStyle = TextEditStyles.Standard
            .DataSource = Await LoadDrugTypes()
            .ValueMember = "ID"
            .DisplayMember = "NarcName"
            .NullText = String.Empty
        End With


        ' Hiding the dropdown button together with ReadOnly leaves the column as display-only
        ' text.
        rilueDrugType.Buttons.First.Visible = False
        gvDrugTagEditor.Columns("DrugTypeID").ColumnEdit = rilueDrugType
        gvDrugTagEditor.Columns("DrugTypeID").Caption = "Narc Name"

        Dim rilueContainer = New RepositoryItemLookUpEdit
        With rilueContainer
            .TextEditStyle = TextEditStyles.Standard
            .ReadOnly = True
            .DataSource = Await LoadContainers
            .ValueMember = "ID"
            .DisplayMember = "ContainerName"
            .NullText = String.Empty
        End With

        rilueContainer.Buttons.First.Visible = False
        gvDrugTagEditor.Columns("ContainerID").ColumnEdit = rilueContainer
        gvDrugTagEditor.Columns("ContainerID").Caption = "Container"

    End Function

    Private Async Sub CommitDrugChanges()
        Try
            StoreFocusedRowKey()
            Using ctx As New ContextSql

                ' An incident counts as chosen when the lookup is non-empty, and DBNull becomes an
                ' empty string.
                Dim IsIncidentChecked As Boolean = Not IsNothingOrEmpty(luIncidentNumber.EditValue)
                Dim newIncidentNumber As String = If(IsDBNull(luIncidentNumber.EditValue), String.Empty, luIncidentNumber.EditValue)
                Dim tagNumber As String = txtTagNumber.EditValue

                ' If the typed incident number is not in Incidents, NewIncidentFromLookupBox gets
                ' a chance to supply it. If that returns False, nothing is saved, and Finally
                ' still restores the focused row.
                If IsIncidentChecked AndAlso ctx.Incidents.Find(luIncidentNumber.EditValue) Is Nothing AndAlso
                        (Not NewIncidentFromLookupBox()) Then
                    Return
                End If

                Dim drug = ctx.Drugs.Find(tagNumber)
                ' A tag not yet in the database is taken from the pending _newDrug and attached as
                ' an addition.
                If drug Is Nothing AndAlso TypeOf _newDrug Is Drug Then
                    drug = _newDrug
                    ctx.Drugs.Add(_newDrug)
                End If

                ' Captured before the incident fields are overwritten further down, because both
                ' the log status and the reactivation branch need the old state.
                Dim HadIncident = Not IsNothingOrEmpty(drug.IncidentNumber)


                ' Each tag keeps a single waste row, which is updated when it exists and inserted
                ' otherwise.
                Dim drgWst = (From e In ctx.DrugWastes
                    Where e.TagNumber = tagNumber).FirstOrDefault

                If drgWst Is Nothing Then
                    ctx.DrugWastes.Add(New DrugWaste () With {
                        .TagNumber = tagNumber,
                        .Details = txtWaste.EditValue,
                        .ModifyDate = Now,
                        .ModifyBy = OperatorName,
                        .AddDate = Now,
                        .AddBy = OperatorName})
                Else
                    drgWst.Details = txtWaste.EditValue
                    drgWst.ModifyDate = Now
                    drgWst.ModifyBy = OperatorName
                End If

                Dim lg = New DrugLog
                lg.TagNumber = tagNumber
                lg.IncidentNumber = If(IsIncidentChecked, newIncidentNumber, Nothing)
                lg.EventDate = DateTime.Now
                lg.InsertDate = DateTime.Now
                lg.Username = OperatorName
                ' Example: a drug with incident "A" and the lookup set to "B" is logged as
                ' modified. Lookup "A" again sets no status, so no log row is added. A cleared
                ' lookup is logged as unassigned.
                If Not IsIncidentChecked AndAlso HadIncident Then
                    lg.Status = "Incident unassigned in LockView"
                ElseIf IsIncidentChecked Then
                    If IsNothingOrEmpty(drug.IncidentNumber) Then
                        lg.Status = "Incident assigned in LockView"
                    ElseIf drug.IncidentNumber <> newIncidentNumber Then
                        lg.Status = "Incident modified in LockView"
                    End If
                End If
                If Not IsNothingOrEmpty(lg.Status) Then
                    ctx.DrugLogs.Add(lg)
                End If

                ' Assigning an incident deactivates the drug, and clearing one reactivates it.
                ' With no incident before or now, Active is left untouched.
                If IsIncidentChecked Then
                    drug.Active = False
                    drug.ReasonInactive = "Incident"
                    drug.IncidentNumber = newIncidentNumber
                ElseIf HadIncident AndAlso Not IsIncidentChecked Then
                    drug.Active = True
                    drug.ReasonInactive = String.Empty
                    drug.IncidentNumber = Nothing
                End If

                ' Only a positive container ID is stored. For example, 0 or DBNull both become
                ' Nothing, and a non-DateTime expiration value becomes Nothing.
                drug.ContainerID = If(Not IsDBNull(luContainer.EditValue) AndAlso (luContainer.EditValue > 0),
                                    luContainer.EditValue, Nothing)
                drug.ExpirationDate = If(TypeOf dteExpirationDate.EditValue Is DateTime,
                                        dteExpirationDate.EditValue, Nothing)
                drug.Lot = txtLot.Text
                drug.Manufacturer = txtManufacturer.Text

                drug.ModifyBy = OperatorName
                drug.ModifyDate = Now

                ' Writes the drug, waste and log changes in a single SaveChanges call.
                ctx.SaveChanges()

                ' Reloads the grid from the saved data. _newDrug is cleared afterwards so a later
                ' commit cannot add it twice.
                Await RejectDrugChanges()

                _newDrug = Nothing
            End Using
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            ' Restores focus to the row recorded at the start, whether the commit saved, aborted
            ' or failed.
            SetFocusedRow(_tmpRowKey)
        End Try
    End Sub

    ''' <summary>
    ''' Discards any pending binding-source edit, reloads from the database and disables editing. It
    ''' always returns True.
    ''' </summary>
    Private Async Function RejectDrugChanges() As Task(Of Boolean)
        _bsDrugs.CancelEdit()
        _bsDrugs.DataSource = Await LoadDrugs()
        ChangeEditState(EditState.Disabled)

        Return True
    End Function

#End Region

End Class
