Imports System.Threading.Tasks
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.LockView.Models.ComController
Namespace View.Dialogs
''' <summary>
''' Control for defining containers
''' </summary>

<System.ComponentModel.DesignerCategory("")>
Public Class NarcIdContainersDialog
    Inherits XtraUserControl

    ''' <summary>
    ''' One context serves the control's lifetime. All grid edits are saved through it.
    ''' </summary>
    Private ReadOnly _dbContext As New ContextSql
    Private ReadOnly _dg1 As GridControl = FormHelper.PriralixDataEditControl(Nothing)
    Private ReadOnly _dg1V1 As GridView = DirectCast(_dg1.MainView(), GridView)
    Private ReadOnly _myControls As New List(Of Control) From {_dg1}
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' LoadData is Async Sub, so the constructor continues and adds handlers and columns before
        ' the data arrives.
        LoadData()
        AddHandler _dg1V1.RowUpdated, AddressOf dg1v1_RowUpdated
        AddHandler _dg1V1.RowDeleted, AddressOf dg1v1_RowDeleted
        AddHandler _dg1V1.KeyDown, AddressOf dg1v1_KeyDown
        'Define Columns here, all invisible unless you add the column
        Dim gridCols As New List(Of Columns.GridColumn) From {
            New Columns.GridColumn() With {
                .Caption = "Container Name",
                .FieldName = "ContainerName",
                .Visible = True
                }
        }

        _dg1V1.Columns.AddRange(gridCols.ToArray)

        Controls.Add(New TopDownFillLayout().Init(_myControls))
        Dock = DockStyle.Top
        Size = New Size(600, 400)
    End Sub

    ''' <summary>
    ''' When a row is updated, adds the container if it is the new item row, then saves the changes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dg1v1_RowUpdated(sender As Object, e As RowObjectEventArgs)
        ' Only the new-item row must be attached to the context. Edited existing rows are already
        ' tracked.
        If e.RowHandle = GridControl.NewItemRowHandle Then _dbContext.Containers.Add(CType(e.Row, Container))
        _dbContext.SaveChanges()
    End Sub

    Private Sub dg1v1_RowDeleted(sender As Object, e As DevExpress.Data.RowDeletedEventArgs)
        _dbContext.SaveChanges()
    End Sub

    ''' <summary>
    ''' If you press control-delete, marks the selected entries as deleted after confirmation,
    ''' default if you press delete is to forcibly remove a cell value.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dg1v1_KeyDown(sender As Object, e As KeyEventArgs)
        ' Modifiers must equal Control exactly, so Ctrl+Shift+Delete does not trigger this.
        If e.KeyCode = Keys.Delete And e.Modifiers = Keys.Control Then
            Dim view = DirectCast(sender, GridView)

            If view.SelectedRowsCount <> 0 Then
                Dim list As New List(Of Container)

                ' The selected row handles are copied before the loop reads the rows.
                For Each i As Integer In view.GetSelectedRows.Clone
                    list.Add(TryCast(view.GetRow(i), Container))
                Next

                ' Any answer other than No counts as confirmation.
                If FormHelper.ModalYesNo($"Delete {String.Join(", ", list.Select(Function(f) f.ContainerName))}?") <> DialogResult.No Then
                    For Each entry In list
                        ' Rows are flagged as deleted rather than removed from the set.
                        entry.Deleted = True
                    Next
                    _dbContext.SaveChanges()
                    ' Reloads so the grid reflects the saved state.
                    LoadData()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Load data when we create this control.
    ''' Gets all containers and treats as semi-static data
    ''' </summary>
    Private Async Sub LoadData()
        ' Yields so the caller continues, then runs the query on the UI thread, the only thread
        ' that uses the context.
        Await Task.Yield()
        _dg1.DataSource = Await ContainersController.GetAsBinding(_dbContext)

        _dg1.UseEmbeddedNavigator = True
    End Sub
End Class
End Namespace
