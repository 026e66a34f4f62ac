' Extends the base template with a choice between two storage backends. Each lifecycle step (load,
' shown, closed, save) dispatches on IsAccessDb to an OleDb or an Sql variant that the subclass
' implements. Load and shown run the base steps first, so size and title are set before backend
' init, and SetupLayout has run before a Shown hook. Shared grid helpers set a GridView up for
' custom edit-form editing, confirm deletes and save right after them. Two dialogs report pending
' change counts, one for each backend.
Imports System.ComponentModel
Imports System.Data.Entity
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms.FormTemplates
    <DesignerCategory("")>
    Public MustInherit Class NavigationPageFormTemplate
        Inherits BaseFormTemplate
        Implements INavigationPageFormTemplate

#Region "Imports"

        Public MustOverride Property OleDb As System.Data.OleDb.OleDbConnection Implements INavigationPageFormTemplate.OleDb
        Public MustOverride Property SqlDb As ZenteBex.lvupdate.Models.ContextSQL.ContextSql Implements INavigationPageFormTemplate.SqlDb
        Public MustOverride Property Facts As FormFacts Implements INavigationPageFormTemplate.Facts
        Public MustOverride Sub InitOleDb() Implements INavigationPageFormTemplate.InitOleDb
        Public MustOverride Sub InitSqlDb() Implements INavigationPageFormTemplate.InitSqlDb
        Public MustOverride Sub ShownOleDb() Implements INavigationPageFormTemplate.ShownOleDb
        Public MustOverride Sub ShownSqlDb() Implements INavigationPageFormTemplate.ShownSqlDb
        Public MustOverride Sub ClosedOleDb() Implements INavigationPageFormTemplate.ClosedOleDb
        Public MustOverride Sub ClosedSqlDb() Implements INavigationPageFormTemplate.ClosedSqlDb
        Public MustOverride Sub SaveOleDb() Implements INavigationPageFormTemplate.SaveOleDb
        Public MustOverride Sub SaveSqlDb() Implements INavigationPageFormTemplate.SaveSqlDb
#End Region

#Region "Methods"
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Exposes the form's layout control so a navigation page can host it in place of the form.
        ''' </summary>
        Public Function GetLayoutControl() As DevExpress.XtraLayout.LayoutControl Implements INavigationPageFormTemplate.GetLayoutControl
            Return Lc
        End Function

        Public Sub SaveChanges() Implements INavigationPageFormTemplate.SaveChanges
            If IsAccessDb Then
                SaveOleDb()
            Else
                SaveSqlDb()
            End If
        End Sub

        ''' <summary>
        ''' OnLoadA comes first, so Title and InitSize are applied before either backend
        ''' initializes.
        ''' </summary>
        Public Sub OnLoad() Implements INavigationPageFormTemplate.OnLoad
            OnLoadA()
            If IsAccessDb Then
                InitOleDb()
            Else
                InitSqlDb()
            End If
        End Sub

        Public Sub OnFormClosed() Implements INavigationPageFormTemplate.OnFormClosed
            If IsAccessDb Then
                ClosedOleDb()
            Else
                ClosedSqlDb()
            End If
        End Sub

        ''' <summary>
        ''' OnShownA comes first, so the layout from SetupLayout exists before ShownOleDb or
        ''' ShownSqlDb runs.
        ''' </summary>
        Public Sub OnShown() Implements INavigationPageFormTemplate.OnShown
            OnShownA()
            If IsAccessDb Then
                ShownOleDb()
            Else
                ShownSqlDb()
            End If
        End Sub

        ''' <summary>
        ''' Puts a grid into editing mode through the supplied user control as a custom edit form.
        ''' It allows adding and deleting rows, keeps single-row selection, shows the new-item row
        ''' at the top and leaves the find panel always visible.
        ''' </summary>
        Public Sub GridViewUnite(
                    ByRef gv As GridView,
                    ByRef editForm As UserControl,
                    Optional editingMode As GridEditingMode = DevExpress.XtraGrid.Views.Grid.GridEditingMode.EditFormInplace
            )
            With gv
                .OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.True
                .OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.True
                .OptionsBehavior.Editable = True
                .OptionsBehavior.EditingMode = editingMode
                ' If focus moves to another row while the edit form has changes, the changes are
                ' cancelled and are not committed.
                .OptionsEditForm.ActionOnModifiedRowChange = DevExpress.XtraGrid.Views.Grid.EditFormModifiedAction.Cancel
                .OptionsEditForm.CustomEditFormLayout = editForm
                ' With the WiFi page's title this gives "WiFi Connection Tester: Edit Row".
                .OptionsEditForm.FormCaptionFormat = $"{Title}: Edit Row"
                .OptionsSelection.MultiSelect = False
                .OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top
                .OptionsFind.AllowFindPanel = True
                .OptionsFind.AlwaysVisible = True
            End With
        End Sub

        ''' <summary>
        ''' Meant to be attached to a grid's RowDeleting event. Answering No cancels the delete, so
        ''' RowDeleted, and with it the save, does not run.
        ''' </summary>
        Public Sub GridView_RowDeleting(sender As Object, e As RowDeletingEventArgs)
            Dim gv = CType(sender, GridView)
            If FormHelper.ModalYesNo("Delete record?") = DialogResult.No Then e.Cancel = True
        End Sub

        ''' <summary>
        ''' Each confirmed delete is saved right away through whichever backend is active, with no
        ''' separate save step.
        ''' </summary>
        Public Sub GridView_RowDeleted(sender As Object, e As RowDeletedEventArgs)
            SaveChanges()
        End Sub

        ''' <summary>
        ''' Makes a row that fails validation show its error to the user.
        ''' </summary>
        Public Sub GridView_InvalidRowException(sender As Object, e As InvalidRowExceptionEventArgs)
            e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.DisplayError
        End Sub

        Public Sub GridView_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            Dim gv = CType(sender, GridView)

            ' Modifiers must equal Control exactly, so Ctrl+Shift+Delete does nothing. DeleteRow
            ' still goes through the RowDeleting confirmation when that handler is attached.
            If e.KeyCode = Keys.Delete And e.Modifiers = Keys.Control Then
                gv.DeleteRow(gv.FocusedRowHandle)
            End If
        End Sub

        ''' <summary>
        ''' Filters the DataSet's change set by row state and counts each group. For example, 2 new
        ''' rows, 1 removed row and 3 edited rows show "Added: 2", "Deleted: 1", "Modified: 3" on
        ''' separate lines.
        ''' </summary>
        Public Sub UtilCountChangesOleDb(ByRef ds As DataSet)
            FormHelper.ModalMsgInfo(
                $"Added: {DataSetHelper.CountRows(ds.GetChanges(DataRowState.Added))}{vbCrLf}Deleted: {DataSetHelper.CountRows(ds.GetChanges(DataRowState.Deleted))}{vbCrLf}Modified: {DataSetHelper.CountRows(ds.GetChanges(DataRowState.Modified))}")
        End Sub

        ''' <summary>
        ''' Reads the entity change tracker before saving. Unchanged and detached entries are not
        ''' counted, and each Count enumerates Entries again.
        ''' </summary>
        Public Sub UtilCountChangesSqlDb()
            Dim s = "Added: {0}" & vbCrLf & "Deleted: {1}" & vbCrLf & "Modified: {2}"
            Dim added = SqlDb.ChangeTracker.Entries.Count(Function(f) f.State = EntityState.Added)
            Dim deleted = SqlDb.ChangeTracker.Entries.Count(Function(f) f.State = EntityState.Deleted)
            Dim modified = SqlDb.ChangeTracker.Entries.Count(Function(f) f.State = EntityState.Modified)
            FormHelper.ModalMsgInfo(String.Format(s, added, deleted, modified))
        End Sub
#End Region
    End Class
End Namespace
