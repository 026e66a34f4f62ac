' Loads lookup data from the database and binds it to the form's containers grid, lookup editors
' and fates checklist. Each loader queries through NarcIdController or the Fates set, fills the
' context's Local cache, and returns that cache as a BindingList.
Imports System.ComponentModel
Imports System.Data.Entity
Imports ZenteBex.lvupdate.Models.ContextSQL
Partial Public Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Sub LoadOrm()
        Dim containers = Await LoadContainers()
        Dim drugTypes = Await LoadDrugTypes()
        ' Both the grid and the container lookup get the same list instance, so an edit made in
        ' one shows in the other.
        grdContainers.DataSource = containers
        luContainer.Properties.DataSource = containers
        With luIncidentNumber.Properties
            .DataSource = Await LoadIncidents()
        End With
        With chklstFates
            .DataSource = Await LoadFates()

        End With
        luNarcName.Properties.DataSource = drugTypes

    End Sub

    Private Async Function LoadContainers() As Task(Of BindingList(Of lvupdate.Models.ContextSQL.Container))
        ' No Await is used here, so the query runs synchronously on the _dbContext not declared in
        ' this function, and the returned list stays tied to that context.
        NarcIdController.GetContainers(_dbContext).Load()

        Return _dbContext.Containers.Local.ToBindingList
    End Function
    Private Async Function LoadIncidents() As Task(Of BindingList(Of Incident))
        Using _dbContext = New ContextSql
            Await NarcIdController.GetIncidents(_dbContext).LoadAsync

            Return _dbContext.Incidents.Local.ToBindingList
        End Using
    End Function
    Private Async Function LoadFates() As Task(Of BindingList(Of Fate))
        Using _dbContext = New ContextSql
            ' Only fates not marked Deleted are loaded.
            Await _dbContext.Fates.Where(Function(e) e.Deleted = False).LoadAsync

            Return _dbContext.Fates.Local.ToBindingList
        End Using
    End Function
    Private Async Function LoadDrugs() As Task(Of List(Of DrugWithLatestStatus))
        Using _dbContext = New ContextSql
            Return NarcIdController.GetDrugsNew(_dbContext)

        End Using
    End Function
    Private Async Function LoadDrugTypes() As Task(Of BindingList(Of DrugType))
        Using _dbContext = New ContextSql
            Await NarcIdController.GetDrugTypes(_dbContext).LoadAsync

            Return _dbContext.DrugTypes.Local.ToBindingList
        End Using

    End Function
    Private Async Sub FillChkLstFates()
        UpdateFateActive()
        With chklstFates
            .DataSource = Await LoadFates()
        End With
        chklstFates.DisplayMember = "Description"
        chklstFates.CheckMember = "Active"
        ' The height is set after binding, so it is sized for the reloaded items.
        chklstFates.Height = chklstFates.CalcBestSize.Height
    End Sub

End Class
