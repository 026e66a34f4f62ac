' Provides an editor for drug tag records stored in SQL Server: a single grid lists each record
' with its latest status, hides soft-deleted rows, and edits rows through a pop-up drug editor.
' The base template's load, shown and closed events lead to creating the data context, filling the
' grid on a background task, and disposing the context. Edits, new rows and Ctrl+Delete deletions
' are stamped with the operator name and the current time, then saved through the same shared
' context. The OleDb members throw NotImplementedException, so only the SQL path works.
Imports System.ComponentModel
Imports System.Data.Entity
Imports DevExpress.Data
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Extensions
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports EF = System.Data.Entity
Imports System.Threading.Tasks
Imports ZenteBex.LockView.View.Layouts


Namespace View.Forms
    <System.ComponentModel.DesignerCategory("")>
    Public Class NarcIdDrugForm : Inherits NavigationPageFormTemplate
        ''' <summary>
        ''' Field initializers run in declaration order, so the grid must come before _gc1v1 and
        ''' _group1, which both read it while they are being built.
        ''' </summary>
        Public ReadOnly Gc1 As GridControl = FormHelper.PriralixDataEditControl(Nothing)
        Private ReadOnly _gc1v1 As GridView = DirectCast(Gc1.MainView, GridView)

        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection
        Public Overrides Property SqlDb As ContextSql
        ''' <summary>
        ''' Only MS SQL is marked as supported, which matches the OleDb overrides that throw.
        ''' </summary>
        Public Overrides Property Facts As New FormFacts With {.HasAccessSupport = False, .HasMsSqlSupport = True}
        Public Overrides ReadOnly Property Title As String
            Get
                Return "NarcID Editor"
            End Get
        End Property

        Public Overrides ReadOnly Property InitSize As System.Drawing.Size
            Get
                Return New Drawing.Size(400, 600)
            End Get
        End Property
        Public Overrides Sub SetupLayout()
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

            ' Rows are edited in an EditForm hosting the drug editor control, not in the grid
            ' cells.
            GridViewUnite(_gc1v1, New UserControls.DrugEditorControl(_gc1v1), GridEditingMode.EditForm)

            With _gc1v1
                .With(AddressOf EditorCols)
                .OptionsView.ShowFooter = True

                ' Rows flagged Deleted stay in the data source but are filtered out of view. The
                ' filter editor and the filter panel are disabled so the user cannot clear this
                ' filter.
                .ActiveFilter.NonColumnFilter = "[Deleted] = False"
                .OptionsFilter.AllowFilterEditor = False
                .OptionsView.ShowFilterPanelMode = ShowFilterPanelMode.Never

                ' The footer counts the visible rows under TagNumber, so twelve non-deleted rows
                ' show "12 tags".
                .Columns("TagNumber").SummaryItem.Collection.Add(New GridColumnSummaryItem With {.SummaryType = SummaryItemType.Count, .DisplayFormat = "{0} tags"})
                AddHandler .CustomUnboundColumnData, AddressOf Gc1v1_CustomUnboundColumnData
                AddHandler .InitNewRow, AddressOf Gc1v1_InitNewRow
                AddHandler .KeyDown, AddressOf Gc1v1_KeyDown
                AddHandler .RowCellStyle, AddressOf Gc1v1_RowCellStyle
                AddHandler .RowUpdated, AddressOf GC1V1_RowUpdated
                AddHandler .RowClick, AddressOf GC1V1_RowClick
            End With

            Me.Controls.Add(Lc)
        End Sub

        ''' <summary>
        ''' The layout turns these nested dictionaries into a group captioned "Tag Editor" that
        ''' holds the grid.
        ''' </summary>
        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"Grid", Gc1}
        }
        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
           {"Tag Editor", _group1}}


        Private Sub MeLoad(sender As Object, e As EventArgs) Handles Me.Load
            OnLoad()
        End Sub

        Private Sub MeShown(sender As Object, e As EventArgs) Handles Me.Shown
            OnShown()
        End Sub

        Private Sub MeFormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            OnFormClosed()
        End Sub

        Private Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        End Sub

        Public Overloads Overrides Sub InitOleDb()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' A fresh context is created for each form and is shared by loading, saving and deletion
        ''' until ClosedSqlDb disposes it.
        ''' </summary>
        Public Overloads Overrides Sub InitSqlDb()
            SqlDb = New ContextSql()
        End Sub

        Public Overloads Overrides Sub ShownOleDb()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' The loading panel is shown on the UI thread, the query runs on a thread-pool task, and
        ''' both hiding the panel and binding the data are marshalled back to the UI thread.
        ''' </summary>
        Public Overrides Async Sub ShownSqlDb()
            FormHelper.InvokeIfNeeded(Me, Sub() _gc1v1.ShowLoadingPanel())
            ' GetQuery reads SqlDb from the background thread, so InitSqlDb must already have
            ' assigned it.
            Dim drugs As BindingList(Of DrugWithLatestStatus) = Await Task.Run(AddressOf GetQuery)
            FormHelper.InvokeIfNeeded(Me, Sub()
                                              _gc1v1.HideLoadingPanel()
                                              Gc1.DataSource = drugs
                                          End Sub)
        End Sub

        Public Overrides Sub ClosedOleDb()
            Throw New NotImplementedException()
        End Sub

        Public Overrides Sub ClosedSqlDb()
            SqlDb.Dispose()
        End Sub

        Public Overrides Sub SaveOleDb()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' RefreshData redraws the grid after saving so that values stamped on the entities appear.
        ''' </summary>
        Public Overrides Sub SaveSqlDb()
            SqlDb.SaveChanges()
            _gc1v1.RefreshData()
        End Sub

        Private Function GetQuery() As BindingList(Of DrugWithLatestStatus)
            Return New BindingList(Of DrugWithLatestStatus)(NarcIdController.GetDrugsNew(SqlDb))
        End Function

        ''' <summary>
        ''' Builds the grid columns from the DrugWithLatestStatus properties. The drug type and
        ''' container columns become unbound string columns, and their text is supplied by
        ''' Gc1v1_CustomUnboundColumnData.
        ''' </summary>
        Private Sub EditorCols(e As IColumnViewSettings(Of DrugWithLatestStatus))
            With e.Columns
                .Add(Function(a) a.TagNumber, Sub(b)
                                                  b.SortOrder = ColumnSortOrder.Ascending
                                                  b.FieldName = "TagNumber"
                                              End Sub)
                .Add(Function(a) a.IncidentNumber)
                ' Renaming the field to NarcName makes this column unbound, so it shows the drug
                ' type's name and not the object itself.
                .Add(Function(a) a.DrugType, Sub(b)
                                                 b.UnboundType = DevExpress.Data.UnboundColumnType.String
                                                 b.FieldName = "NarcName"
                                                 b.Caption = "Drug Name"
                                             End Sub)
                ' The ID column is kept hidden so that it still exists in the view.
                .Add(Function(a) a.DrugTypeID, Sub(b)
                                                   b.Visible = False
                                               End Sub)
                .Add(Function(a) a.Container, Sub(b)
                                                  b.UnboundType = DevExpress.Data.UnboundColumnType.String
                                                  b.FieldName = "ContainerName"
                                                  b.Caption = "Container Name"
                                              End Sub)
                .Add(Function(a) a.ContainerID, Sub(b)
                                                    b.Visible = False
                                                End Sub)
                .Add(Function(a) a.Manufacturer)
                .Add(Function(a) a.Lot)
                .Add(Function(a) a.ExpirationDate, Sub(b) ColsHelper.PriralixDate(b))
                .Add(Function(a) a.AddDate, Sub(b) ColsHelper.PriralixDate(b))
                .Add(Function(a) a.AddBy, Sub(b) b.Visible = False)
                .Add(Function(a) a.ModifyBy)
                .Add(Function(a) a.ModifyDate, Sub(b) ColsHelper.PriralixDate(b))
                .Add(Function(a) a.LatestStatus)
            End With
        End Sub
        ''' <summary>
        ''' Fills the NarcName and ContainerName columns from the row's navigation objects. If a
        ''' navigation object is Nothing, the cell gets no value.
        ''' </summary>
        Private Sub Gc1v1_CustomUnboundColumnData(sender As Object, e As CustomColumnDataEventArgs)
            Dim drug = DirectCast(e.Row, Drug)
            If drug Is Nothing Then Return
            If e.Column.FieldName = "NarcName" AndAlso drug.DrugType IsNot Nothing Then e.Value = drug.DrugType.NarcName
            If e.Column.FieldName = "ContainerName" AndAlso drug.Container IsNot Nothing Then e.Value = drug.Container.ContainerName
        End Sub
        ''' <summary>
        ''' After an edit is committed, the row is stamped with the operator and the current time,
        ''' and the changes are saved immediately.
        ''' </summary>
        Private Sub GC1V1_RowUpdated(sender As Object, e As RowObjectEventArgs)

            Dim drug = DirectCast(e.Row, Drug)
            drug.ModifyBy = OperatorName
            drug.ModifyDate = Now
            SaveChanges()

            _gc1v1.CloseEditor()
        End Sub
        ''' <summary>
        ''' A single click on a row opens the edit form for it.
        ''' </summary>
        Private Sub GC1V1_RowClick(sender As Object, e As RowClickEventArgs)
            _gc1v1.ShowEditForm()
        End Sub
        ''' <summary>
        ''' New rows start with AddBy set to the operator and AddDate set to the current time.
        ''' </summary>
        Private Sub Gc1v1_InitNewRow(sender As Object, e As InitNewRowEventArgs)
            _gc1v1.SetRowCellValue(e.RowHandle, "AddBy", OperatorName)
            _gc1v1.SetRowCellValue(e.RowHandle, "AddDate", Now)
        End Sub
        ''' <summary>
        ''' Only ExpirationDate cells are styled: the date turns red once the current time has
        ''' passed it.
        ''' </summary>
        Private Sub Gc1v1_RowCellStyle(sender As Object, e As RowCellStyleEventArgs)
            Dim drug = DirectCast(_gc1v1.GetRow(e.RowHandle), Drug)
            If drug IsNot Nothing Then
                If e.Column.FieldName = "ExpirationDate" Then
                    If Now > drug.ExpirationDate Then
                        e.Appearance.ForeColor = Drawing.Color.Red
                    End If
                End If

            End If
        End Sub
        ''' <summary>
        ''' Ctrl+Delete is a soft delete: after the user confirms, the row's Deleted flag is set and
        ''' the change is saved, and the grid filter then hides the row.
        ''' </summary>
        Public Sub Gc1v1_KeyDown(sender As Object, e As KeyEventArgs)
            ' The focused row is read for every key press, even keys that do nothing here.
            Dim drug = DirectCast(DirectCast(sender, GridView).GetFocusedRow(), Drug)

            'Drug Deletion
            If e.KeyCode = Keys.Delete And e.Modifiers = Keys.Control Then
                ' The modifier test uses equality, so Ctrl+Shift+Delete does not delete. If no row
                ' is focused, the confirmation dialog is never shown.
                If drug IsNot Nothing AndAlso FormHelper.ModalYesNo("Delete record?") = DialogResult.Yes Then
                    drug.Deleted = True
                    SaveChanges()
                End If
            End If
        End Sub

    End Class
End Namespace
