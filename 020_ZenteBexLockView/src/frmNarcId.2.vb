' Form logic for the incident and drug screens: fate and at-lock indicator settings, the drug
' editor's bindings, and an incident grid backed by a DataSet that SQL adapters fill and write
' back. Setting changes are stored through SettingsHelper and then pushed to locks through
' SetAllNarcLockUpdateTimes. Incident edits build up in _dsIncidents through _bsIncidents.
' CommitIncidentChanges writes them to the database or reverts them, and either way it ends in the
' Disabled edit state.
Imports System.Data.Entity
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.NavigationPages.Wireless
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.lvupdate.Helpers
Imports System.Data.Entity.SqlServer
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Extensions
Imports ZenteBex.LockView.View.Forms
Imports ZenteBex.lvupdate.Models

Partial Public Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

    Private _dbContext As New lvupdate.Models.ContextSQL.ContextSql
    Dim _pg1 As New ConsumptionReportNavigationPage
    Dim _pg2 As New InventoryNavigationPage
    Dim _pg3 As New AuditTrailNavigationPage
    Dim _pg4 As New DrugNavigationPage

#Region "Init Form"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        txtIncidentNumber2.Properties.MaxLength = 16
        ' Both incident number editors get the same 16-character limit, so a number typed in one
        ' always fits in the other.
        luIncidentNumber.Properties.MaxLength = 16
        ' The field name "Lock.LockLocation" reads a nested property, so each audit row shows the
        ' location of its related lock.
        gvDrugAT.Columns.AddRange(
            {
              New DevExpress.XtraGrid.Columns.GridColumn With {.Caption = "Lock Location", .Name = "LockLocation", .FieldName = "Lock.LockLocation", .Visible = True}
              }
            )
        LoadOrm()
    End Sub
#End Region

#Region "Setup Form"
    Private Sub ShowSetup()
        Try
            FillChkLstFates()
            FillChkLstAtLockIndicators()
            ' Sizing the list to its best height shows every indicator item without a scroll bar.
            chklstAtLockIndicators.Height = chklstAtLockIndicators.CalcBestSize().Height
            ' When the setting has never been stored, the default "False" leaves incident mode
            ' off.
            chkIncidentOn.Checked = CBool(SettingsHelper.DbGet("IncidentOn", "False"))
        Catch ex As Exception
            LogThisIDE(ex)
        End Try
    End Sub
    Private Sub UpdateFateActive()
        ' Exactly one of the two fates ends up active: Consumed normally, or Incident when
        ' incident mode is on. Both descriptions are literals in this method, so nothing outside
        ' the method reaches the SQL text.
        Dim activeFate As String = "Consumed"
        Dim inactiveFate As String = "Incident"
        If _isIncidentOn Then
            activeFate = "Incident"
            inactiveFate = "Consumed"
        End If
        ExecuteSqlNonQuery(db, $"UPDATE Fates SET Active = 1 WHERE Description = '{activeFate}'")
        ExecuteSqlNonQuery(db, $"UPDATE Fates SET Active = 0 WHERE Description = '{inactiveFate}'")
    End Sub
    Private Sub UpdateIncidentLayout()
        ' The incident editor and quick-incident tabs appear only while incident mode is on.
        tbiIncidentEditor.Visible = _isIncidentOn
        tbiQuickInc.Visible = _isIncidentOn
    End Sub
    Private Sub chklstFates_GetItemEnabled(sender As Object, e As DevExpress.XtraEditors.Controls.GetItemEnabledEventArgs) Handles chklstFates.GetItemEnabled
        Dim chk = TryCast(sender, DevExpress.XtraEditors.CheckedListBoxControl)
        ' The event can fire before the list has a data source, and then there is no item to look
        ' up.
        If chk.DataSource Is Nothing Then Exit Sub
        Dim o = TryCast(chk.DataSource, BindingList(Of Fate)).ElementAt(e.Index)
        ' Incident and Consumed stay greyed out, so the user cannot toggle them here; their state
        ' follows the incident switch instead.
        e.Enabled = (o.Description <> "Incident" AndAlso o.Description <> "Consumed")
    End Sub

    Private Sub FillChkLstAtLockIndicators()
        Dim clistitems As DevExpress.XtraEditors.Controls.CheckedListBoxItem() = New DevExpress.XtraEditors.Controls.CheckedListBoxItem() {
        New DevExpress.XtraEditors.Controls.CheckedListBoxItem(AliChkTextBeep, CBool(SettingsHelper.DbGet("ALI-Beep", "True"))),
        New DevExpress.XtraEditors.Controls.CheckedListBoxItem(AliChkTextFlash, CBool(SettingsHelper.DbGet("ALI-Flash", "True")))
      }
        ' Clearing first lets this run again without adding the two items a second time.
        chklstAtLockIndicators.Items.Clear()
        chklstAtLockIndicators.Items.AddRange(clistitems)
    End Sub
    Private Sub chklstAtLockIndicators_ItemCheck(sender As Object, e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles chklstAtLockIndicators.ItemCheck
        ' Each check rewrites both settings from the list's current state, not just the item that
        ' changed. Any state other than Unchecked, including Indeterminate, is stored as "True".
        For Each x As DevExpress.XtraEditors.Controls.CheckedListBoxItem In chklstAtLockIndicators.Items
            Select Case x.Value.ToString
                Case AliChkTextBeep
                    SettingsHelper.DbSet("ALI-Beep", (x.CheckState <> CheckState.Unchecked).ToString)
                Case AliChkTextFlash
                    SettingsHelper.DbSet("ALI-Flash", (x.CheckState <> CheckState.Unchecked).ToString)
            End Select
        Next
        SetAllNarcLockUpdateTimes()
    End Sub
    Private Sub chkIncidentOn_CheckedChanged(sender As Object, e As EventArgs) Handles chkIncidentOn.CheckedChanged
        ' The box is disabled while the change is saved, so a second click cannot start another
        ' save during the first one.
        chkIncidentOn.Enabled = False
        Try
            SettingsHelper.DbSet("IncidentOn", chkIncidentOn.Checked.ToString)
            _isIncidentOn = chkIncidentOn.Checked
            ' The fate list is refilled after the flag changes, so any fate data that depends on
            ' incident mode is read with the new value.
            FillChkLstFates()
        Catch ex As Exception
            LogThisIDE(ex)
        Finally
            ' Finally re-enables the box and pushes layout and lock updates even when the save
            ' fails.
            chkIncidentOn.Enabled = True
            UpdateIncidentLayout()
            SetAllNarcLockUpdateTimes()
        End Try
    End Sub
    Private Sub chklstFates_ItemCheck(sender As Object, e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles chklstFates.ItemCheck
        Dim chk = TryCast(sender, DevExpress.XtraEditors.CheckedListBoxControl)
        Using db = New lvupdate.Models.ContextSQL.ContextSql

            ' e.Index is the item's position in the bound list, so it picks the Fate whose
            ' checkbox changed. Marking it Modified on a fresh context makes SaveChanges write the
            ' whole entity.
            Dim o = TryCast(chk.DataSource, BindingList(Of Fate)).ElementAt(e.Index)
            db.Entry(o).State = EntityState.Modified
            db.SaveChanges()
        End Using
        SetAllNarcLockUpdateTimes()
    End Sub
    Private Sub SetAllNarcLockUpdateTimes()
        ' LIKE '000071%' matches every lock whose serial number starts with 000071.
        SetUpdateTimeOfAffectedLockSNs("SELECT LockSN FROM lsLocks WHERE LockSN LIKE '000071%'")
        UpdateConnectedLock(False, 12)
    End Sub
#End Region

#Region "Setup Drug Editor"
    Private Sub SetDrugsBindings()
        ' Each binding passes True for formattingEnabled, so values are converted between the
        ' editor's display type and the data type.
        dteAddDate.DataBindings.Add(PropEditValue, _bsDrugs, "AddDate", True)
        dteExpirationDate.DataBindings.Add(PropEditValue, _bsDrugs, "ExpirationDate", True)
        dteModifyDate.DataBindings.Add(PropEditValue, _bsDrugs, "ModifyDate", True)
        luContainer.DataBindings.Add(PropEditValue, _bsDrugs, "ContainerID", True)
        luIncidentNumber.DataBindings.Add(PropEditValue, _bsDrugs, "IncidentNumber", True)
        luNarcName.DataBindings.Add(PropEditValue, _bsDrugs, "DrugTypeID", True)
        txtAddBy.DataBindings.Add(PropEditValue, _bsDrugs, "AddBy", True)
        txtLot.DataBindings.Add(PropEditValue, _bsDrugs, "Lot", True)
        txtManufacturer.DataBindings.Add(PropEditValue, _bsDrugs, "Manufacturer", True)
        txtModifyBy.DataBindings.Add(PropEditValue, _bsDrugs, "ModifyBy", True)
        txtTagNumber.DataBindings.Add(PropEditValue, _bsDrugs, "TagNumber", True)
    End Sub
#End Region

#Region "Setup Incidents"
    Private Sub SetIncidentBindings()
        ' The binding count of one editor stands in for all seven. This lets SetupIncidents run
        ' again without binding any property twice.
        If txtIncidentNumber2.DataBindings.Count = 0 Then
            txtIncidentNumber2.DataBindings.Add(PropText, _bsIncidents, "IncidentNumber")
            dteIncidentDate.DataBindings.Add(PropEditValue, _bsIncidents, "IncidentDate")
            txtDetails.DataBindings.Add(PropText, _bsIncidents, "Details")
            txtAddBy2.DataBindings.Add(PropText, _bsIncidents, "AddBy")
            dteAddDate2.DataBindings.Add(PropEditValue, _bsIncidents, "AddDate")
            txtModifyBy2.DataBindings.Add(PropText, _bsIncidents, "ModifyBy")
            dteModifyDate2.DataBindings.Add(PropEditValue, _bsIncidents, "ModifyDate")
        End If
    End Sub
    Private Sub SetupIncidents()
        Try
            gvIncident.With(Of Incident)(AddressOf NarcIdIncidentsForm.EditorCols)
            gvIncident.BestFitColumns()
            IncidentsRefresh()
        Catch ex As Exception
            ModalMsgError(ex)
        Finally
            ' In Finally, the editors get their bindings even when the grid setup or refresh
            ' fails.
            SetIncidentBindings()
        End Try
    End Sub
    Private _dsIncidents As New DataSet
    Private _bsIncidents As New BindingSource
    Private _bsDrugs As New BindingSource
    ''' <summary>
    ''' The form starts in the Disabled state, so the incident editor is read-only until some code
    ''' changes the state.
    ''' </summary>
    Private _currentEditState As EditState = EditState.Disabled
    Private _tmpRowKey As String = ""

    Private Sub IncidentsRefresh()
        Using cn As New SqlConnection(modNarc.GetOdbcConnString)

            Dim dap As New SqlDataAdapter(SqlSelectIncidents, cn)
            ' Rows and relations are cleared before each refill, because adding a relation whose
            ' name already exists would throw.
            _dsIncidents.Clear()
            _dsIncidents.Relations.Clear()
            dap.Fill(_dsIncidents, "Incidents")

            Dim dpd As New SqlDataAdapter(SqlSelectIncDrugs, cn)
            dpd.Fill(_dsIncidents, "Drugs")

            'an ON UPDATE CASCADE relationship must exist on IncidentNumber between the Incidents table in the database as it is the parent in the datasets schema 
            Dim ipn As DataColumn = _dsIncidents.Tables("Incidents").Columns("IncidentNumber")
            Dim dcin As DataColumn = _dsIncidents.Tables("Drugs").Columns("IncidentNumber")
            ' The relation makes Incidents the parent of Drugs on IncidentNumber. By default it
            ' also adds constraints, so duplicate incident numbers or drugs without a matching
            ' incident make this call fail.
            _dsIncidents.Relations.Add("IncidentDrugs", ipn, dcin)

            'Bindings
            'Primary Grid
            gcIncident.DataSource = Nothing
            ' The grid is detached first and then given the binding source again, so it rebuilds
            ' against the newly filled table.
            _bsIncidents.DataSource = _dsIncidents.Tables("Incidents")
            gcIncident.DataSource = _bsIncidents
        End Using
    End Sub
    Private Sub HideColumn(ByVal col As String, ByRef grid As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim column As DevExpress.XtraGrid.Columns.GridColumn = grid.Columns(col)
        If column IsNot Nothing Then
            column.OptionsColumn.ShowInCustomizationForm = False
            ' A VisibleIndex of -1 hides the column, and keeping it out of the customization form
            ' stops the user from showing it again.
            column.VisibleIndex = -1
        End If
    End Sub
    Private Sub gvIncident_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvIncident.CustomColumnDisplayText
        FormatDateColumn(e)
    End Sub
    Private Sub RejectIncidentChanges()
        ' CancelEdit drops the edit still pending on the current row. RejectChanges then puts
        ' every row back to its last accepted values.
        _bsIncidents.CancelEdit()
        _dsIncidents.RejectChanges()
        SetRefreshKey()
        ChangeEditState(EditState.Disabled)
    End Sub
    Private Sub SetRefreshKey()
        ' The "RefreshNarcs" flag is set after both commit and reject, so it marks that incident
        ' data may have changed either way.
        SettingsHelper.DbSet("RefreshNarcs", "True")
    End Sub
    Private Sub CommitIncidentChanges()
        Try
            ' The number is read from the editor before EndEdit, so it is the value the user
            ' typed.
            Dim incidentNumber As String = txtIncidentNumber2.Text
            Using db As New lvupdate.Models.ContextSQL.ContextSql
                Dim clash = db.Incidents.FirstOrDefault(Function(e) e.IncidentNumber = incidentNumber)
                ' A clash only matters when adding. The existing record is undeleted and stamped,
                ' then the local row is thrown away and the existing incident is focused.
                If _currentEditState = EditState.Add AndAlso clash IsNot Nothing Then
                    LogThisIDE(OperatorName & " tried to insert an existing incident number, ensuring it is undeleted, rejecting changes", "", True, "ERROR")
                    clash.Deleted = False
                    clash.ModifyDate = Now
                    clash.ModifyBy = OperatorName
                    db.SaveChanges()
                    RejectIncidentChanges()
                    ModalMsgInfo($"This incident number already exists. If it had been deleted, it is now restored.{vbCrLf}{vbCrLf}Your changes were rejected. Please review the incident data.")
                    SetFocusedRow(incidentNumber)
                Else
                    ' EndEdit moves the pending editor values into the DataTable, so the adapter
                    ' sees them as changed rows.
                    _bsIncidents.EndEdit()
                    Using cn As New SqlConnection(modNarc.GetOdbcConnString)
                        Dim dap As New SqlDataAdapter(SqlSelectIncidents, cn)
                        ' The command builder creates the insert, update and delete commands from
                        ' SqlSelectIncidents. Update then applies each row according to its
                        ' RowState.
                        Dim cmd As New SqlCommandBuilder(dap)
                        dap.Update(_dsIncidents, "Incidents")
                    End Using
                    SetRefreshKey()
                    ChangeEditState(EditState.Disabled)
                End If
            End Using
        Catch ex As Exception
            ModalMsgError(ex)
            ' Any failure, including one during the database write, reverts all local incident
            ' edits.
            RejectIncidentChanges()
        End Try
    End Sub

#End Region

#Region "Setup Drugs"
    Private Sub gvDTE_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvDrugTagEditor.CustomColumnDisplayText
        FormatDateColumn(e)
    End Sub
    Private Sub gvDTE_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles gvDrugTagEditor.CustomUnboundColumnData
        ' The Status column is unbound. It is filled only when the grid reads a value from a
        ' DrugWithLatestStatus row; other rows get no value, and writes are ignored.
        If e.IsGetData AndAlso TypeOf e.Row Is DrugWithLatestStatus AndAlso e.Column.FieldName = "Status" Then
            e.Value = CType(e.Row, DrugWithLatestStatus).LatestStatus
        End If
    End Sub

#End Region
#Region "Setup Drug Audit Trail Grid"
    Private Sub gvDAT_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvDrugAT.CustomColumnDisplayText
        FormatDateColumn(e)
    End Sub
    Private Sub SetColumnOrder(ByVal cols As String(), ByVal gv As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim i As Integer
        ' A name with no matching column is skipped but still uses up its position. For
        ' {"A","Missing","C"}, column C gets index 2 rather than 1.
        While i < cols.Count()
            Dim column As DevExpress.XtraGrid.Columns.GridColumn = gv.Columns.ColumnByFieldName(cols(i))
            If column IsNot Nothing Then
                column.VisibleIndex = i
            End If
            i += 1
        End While
    End Sub
#End Region

#Region "Show Form"
    Private Sub ShowCurrentPage()
        Try
            ShowLeftPanelButtons()

        Catch ex As Exception
            ' Errors while showing the page are logged rather than shown to the user.
            LogThisIDE(ex)
        End Try
    End Sub
#End Region

End Class
