' Batch-edits the drugs selected in a grid, setting container, manufacturer, expiration date and
' lot number from shared input controls. When the form is shown, Load creates one Entity Framework
' context, binds the grid to its local drug cache and fills the container lookup from the same
' context. OK walks the selected rows, finds each drug by tag number and applies each field by the
' same rule. The rule is: no input means no change, an empty current value is filled silently, and
' a differing value needs a confirmation. A single SaveChanges then writes all edits.
Imports System.Data.Entity
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Helpers
Public Class frmNarcIdDrugBatchEdit
    Private _dbContext As ContextSql

    Sub New()
        InitializeComponent()
        ' The lookup displays ContainerName but its EditValue is the container ID, which OK reads
        ' as an integer.
        ctrlContainer.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo("ContainerName"))
        ctrlContainer.Properties.DisplayMember = "ContainerName"
        ctrlContainer.Properties.ValueMember = "ID"
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim counter As Integer
        Dim selectedRows() As Integer = gvDrugs.GetSelectedRows()
        For iRow As Integer = 0 To selectedRows.Length - 1
            Try
                Dim tagNumber As String = gvDrugs.GetRowCellValue(selectedRows(iRow), "TagNumber")
                ' Container is included so its name can appear in the confirmation prompt. Tags
                ' with no matching drug are skipped.
                Dim drug As Drug = _dbContext.Drugs.Include(Function(f) f.Container).FirstOrDefault(Function(f) f.TagNumber = tagNumber)
                If drug Is Nothing Then Continue For

                'container
                Dim containerID As Integer = ctrlContainer.EditValue
                Dim containerEnt As Container
                ' A container ID of zero or less means no container was picked, so the drug's
                ' container is left alone.
                If containerID > 0 Then
                    ' This entity is only used to show the new container name in the prompt.
                    containerEnt = _dbContext.Containers.Find(containerID)
                    ' A drug without a container gets the new one without asking.
                    If drug.Container Is Nothing Then
                        drug.ContainerID = containerID
                    Else
                        If drug.ContainerID = containerID Then
                            'DoNothing

                        Else
                            If ChangeConfirm(drug, "container", If(drug.Container Is Nothing, "(empty)", drug.Container.ContainerName), containerEnt.ContainerName) Then
                                drug.ContainerID = containerID
                            End If
                        End If
                    End If
                End If


                'manufacturer
                Dim manuf As String = ctrlManuf.EditValue
                If StrHelper.IsNothingOrEmpty(manuf) Then
                    'null is no change
                Else
                    If StrHelper.IsNothingOrEmpty(drug.Manufacturer) Then
                        drug.Manufacturer = manuf
                    Else
                        If drug.Manufacturer <> manuf Then
                            If ChangeConfirm(drug, "manufacturer", drug.Manufacturer, manuf) Then
                                drug.Manufacturer = manuf
                            End If
                        End If
                    End If
                End If

                'expiration date
                Dim expDateS As String = ctrlExpDate.EditValue
                If StrHelper.IsNothingOrEmpty(expDateS) Then
                    'null is no change
                Else
                    If Not drug.ExpirationDate.HasValue Then
                        drug.ExpirationDate = expDateS
                    Else
                        If drug.ExpirationDate = CDate(expDateS) Then
                            'DoNothing
                        Else
                            If ChangeConfirm(drug, "expiration date", drug.ExpirationDate.Value, expDateS) Then
                                drug.ExpirationDate = expDateS
                            End If
                        End If
                    End If
                End If

                'lot number
                Dim lotS As String = ctrlLot.EditValue
                If StrHelper.IsNothingOrEmpty(lotS) Then
                    'null is no change
                Else
                    If StrHelper.IsNothingOrEmpty(drug.Lot) Then
                        drug.Lot = lotS
                    Else
                        If drug.Lot <> lotS Then
                            If ChangeConfirm(drug, "lot number", drug.Lot, lotS) Then
                                drug.Lot = lotS
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                LogThisIDE(ex)
            End Try
        Next

        ' One save covers every row. The count is the number of entries Entity Framework wrote.
        counter = _dbContext.SaveChanges()
        ' The grid is bound to the context's local cache, so a refresh shows the edited tracked
        ' entities.
        gcDrugs.RefreshDataSource()
        FormHelper.ModalMsgInfo($"{CStr(counter)} record(s) have been changed.")

        Me.Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Function ChangeConfirm(ByVal drug As Drug, what As String, from As String, ByVal [to] As String) As Boolean
        ' Any dialog result other than No counts as consent to the change.
        Return Not FormHelper.ModalYesNo($"Do you want to change '{what}' in '{drug.TagNumber}' from '{from}' to '{[to]}'?") = Windows.Forms.DialogResult.No
    End Function

    Private Sub frmNarcIdDrugBatchEdit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Load()
    End Sub

    ''' <summary>
    ''' Load runs as Async Sub from the Shown handler, so the form stays usable while data loads.
    ''' </summary>
    Private Async Sub Load()
        _dbContext = New ContextSql()
        FormHelper.InvokeIfNeeded(Me, Sub() gvDrugs.ShowLoadingPanel())

        Await NarcIdController.TagEditor(_dbContext).LoadAsync()
        ' ToBindingList keeps the grid tied to the tracked entities that OK later edits and saves.
        gcDrugs.DataSource = _dbContext.Drugs.Local.ToBindingList()

        Await NarcIdController.GetContainers(_dbContext).LoadAsync()
        ctrlContainer.Properties.DataSource = _dbContext.Containers.Local.ToBindingList()

        FormHelper.InvokeIfNeeded(Me, Sub() gvDrugs.HideLoadingPanel())
    End Sub

    Private Sub frmNarcIdDrugBatchEdit_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The main list is refreshed only when that form is open, so it reflects the saved
        ' changes.
        If EnvHelper.IsFormOpen(Of frmNarcId) Then
            frmNarcId.RefreshCurrentPage()
        End If
    End Sub
End Class
