' Stand-in for DevExpress.XtraGrid views (DevExpress is not to be had): ColumnView keeps the rows of
' its GridControl's data source, filters and sorts them, and shows them in a virtual-mode
' DataGridView. Row handles are positions in that filtered, sorted order. A GridView's master row
' opens its detail (the handlers' child list or the data source's relation) in a detail view
' shown under the row.
Namespace DevExpress.XtraGrid.Views.Base
    Public Class ColumnView
        Inherits BaseView
        Friend ReadOnly grid As New DataGridView With {.VirtualMode = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersVisible = False, .AutoGenerateColumns = False, .MultiSelect = False}
        Private dataRows As IList = New ArrayList()
        Private visibleRows As New List(Of Integer)
        Private shownColumns As New List(Of GridColumn)
        Private ReadOnly unboundValues As New Dictionary(Of Tuple(Of Integer, GridColumn), Object)
        Private _focused As Integer = GridControl.InvalidRowHandle
        Private newRow As Object
        Private _focusedColumn As GridColumn
        Private _filterCriteria As CriteriaOperator
        Private layingOut As Boolean
        ''' <summary>A detail view's master view and the child list it shows.</summary>
        Friend ParentView As ColumnView
        Friend DetailSource As Object
        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property SortInfo As New GridColumnSortInfoCollection
        Public ReadOnly Property ActiveFilter As ActiveFilter
        Public ReadOnly Property OptionsBehavior As New ColumnViewOptionsBehavior
        Public ReadOnly Property OptionsView As New ColumnViewOptionsView
        Public ReadOnly Property OptionsSelection As New ColumnViewOptionsSelection
        Public ReadOnly Property OptionsFilter As New ColumnViewOptionsFilter
        Public ReadOnly Property OptionsFind As New ColumnViewOptionsFind
        Public ReadOnly Property FormatConditions As New List(Of StyleFormatCondition)
        Public Property NewItemRowText As String = ""

        Public Event CustomColumnDisplayText As CustomColumnDisplayTextEventHandler
        Public Event CustomUnboundColumnData As CustomColumnDataEventHandler
        Public Event ValidateRow As ValidateRowEventHandler
        Public Event InvalidRowException As InvalidRowExceptionEventHandler
        Public Event RowUpdated As RowObjectEventHandler
        Public Event InitNewRow As InitNewRowEventHandler
        Public Event RowDeleting As Data.RowDeletingEventHandler
        Public Event RowDeleted As Data.RowDeletedEventHandler
        Public Event SelectionChanged As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event DataSourceChanged As EventHandler

        Public Sub New()
            Columns = New GridColumnCollection(Me)
            ActiveFilter = New ActiveFilter(Me)
            SortInfo.View = Me
            AddHandler grid.CellValueNeeded, Sub(s, e)
                                                 If e.RowIndex < visibleRows.Count AndAlso e.ColumnIndex >= 0 AndAlso e.ColumnIndex < shownColumns.Count Then e.Value = GetRowCellDisplayText(e.RowIndex, shownColumns(e.ColumnIndex))
                                             End Sub
            AddHandler grid.CellValuePushed, Sub(s, e) PushCell(e.RowIndex, shownColumns(e.ColumnIndex), e.Value)
            AddHandler grid.CurrentCellChanged, Sub()
                                                    If layingOut OrElse grid.CurrentCell Is Nothing Then Return
                                                    MoveFocus(grid.CurrentCell.RowIndex)
                                                    If grid.CurrentCell.ColumnIndex < shownColumns.Count Then FocusedColumn = shownColumns(grid.CurrentCell.ColumnIndex)
                                                End Sub
            AddHandler grid.SelectionChanged, Sub() If Not layingOut Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            AddHandler grid.ColumnHeaderMouseClick, Sub(s, e)
                                                        If e.Button = MouseButtons.Left Then ToggleSort(shownColumns(e.ColumnIndex)) Else OnCellClick(e, 1)
                                                    End Sub
            AddHandler grid.ColumnWidthChanged, Sub(s, e)
                                                    If Not layingOut AndAlso e.Column.Index < shownColumns.Count Then shownColumns(e.Column.Index).Width = e.Column.Width
                                                End Sub
            AddHandler grid.CellFormatting, AddressOf FormatCell
            AddHandler grid.KeyDown, Sub(s, e) RaiseEvent KeyDown(Me, e)
            AddHandler grid.KeyPress, Sub(s, e) RaiseEvent KeyPress(Me, e)
            AddHandler grid.Click, Sub() RaiseEvent Click(Me, EventArgs.Empty)
            AddHandler grid.DoubleClick, Sub() RaiseEvent DoubleClick(Me, EventArgs.Empty)
            AddHandler grid.CellMouseClick, Sub(s, e) OnCellClick(e, 1)
            AddHandler grid.CellMouseDoubleClick, Sub(s, e) OnCellClick(e, 2)
        End Sub

        Friend Overrides ReadOnly Property Display As Control
            Get
                Return grid
            End Get
        End Property

        Protected Overridable Sub OnCellClick(e As DataGridViewCellMouseEventArgs, clicks As Integer)
        End Sub

        Friend Function ShownColumnAt(index As Integer) As GridColumn
            Return If(index >= 0 AndAlso index < shownColumns.Count, shownColumns(index), Nothing)
        End Function

        ''' <summary>Reads the rows of the GridControl's data source (a detail view's child list) again.</summary>
        Friend Overrides Sub Reload()
            Dim gc = GridControl
            If ParentView IsNot Nothing Then
                dataRows = Data.DataHelper.GetRows(DetailSource)
            Else
                dataRows = If(gc Is Nothing, New ArrayList(), Data.DataHelper.GetRows(gc.DataSource, gc.DataMember))
            End If
            unboundValues.Clear()
            Dim source = If(ParentView IsNot Nothing, DetailSource, If(gc Is Nothing, Nothing, gc.DataSource))
            If Columns.Count = 0 AndAlso source IsNot Nothing AndAlso OptionsBehavior.AutoPopulateColumns Then PopulateColumns()
            RefreshData()
            RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The rows as read from the data source (a DataView, BindingSource or list).</summary>
        Friend ReadOnly Property SourceRows As IList
            Get
                Return dataRows
            End Get
        End Property

        ''' <summary>One visible column for each field of the data source.</summary>
        Public Sub PopulateColumns()
            Dim gc = GridControl
            If gc Is Nothing AndAlso ParentView Is Nothing Then Return
            layingOut = True
            Columns.Clear()
            For Each n In Data.DataHelper.GetFieldNames(If(ParentView IsNot Nothing, DetailSource, ListBindingHelper.GetList(gc.DataSource, gc.DataMember)), dataRows)
                Columns.AddVisible(n)
            Next
            layingOut = False
            LayoutColumns()
        End Sub

        ''' <summary>Filters and sorts the rows again and redraws.</summary>
        Public Sub RefreshData()
            Dim crit = ActiveFilterCriteria
            visibleRows = Enumerable.Range(0, dataRows.Count).Where(Function(i) CriteriaOperator.Fits(crit, Function(f) FieldValue(i, f))).ToList()
            Dim sorts = Columns.Where(Function(c) c.SortOrder <> Data.ColumnSortOrder.None).OrderBy(Function(c) c.SortIndex).ToList()
            If sorts.Count > 0 Then
                visibleRows.Sort(Function(a, b)
                                     For Each c In sorts
                                         Dim r = CriteriaOperator.Compare(GetListSourceRowCellValue(a, c), GetListSourceRowCellValue(b, c))
                                         If r <> 0 Then Return If(c.SortOrder = Data.ColumnSortOrder.Descending, -r, r)
                                     Next
                                     Return a.CompareTo(b)
                                 End Function)
            End If
            layingOut = True
            grid.RowCount = 0
            grid.RowCount = If(grid.Columns.Count = 0, 0, visibleRows.Count)
            layingOut = False
            ShowMasterRows()
            If visibleRows.Count = 0 Then
                MoveFocus(GridControl.InvalidRowHandle)
            ElseIf _focused < 0 OrElse _focused >= visibleRows.Count Then
                MoveFocus(0)
            Else
                ShowFocus()
            End If
            grid.Invalidate()
        End Sub

        Public Sub BeginDataUpdate()
            If GridControl IsNot Nothing Then GridControl.BeginUpdate()
        End Sub

        Public Sub EndDataUpdate()
            If GridControl IsNot Nothing Then GridControl.EndUpdate()
        End Sub

        Public Sub RefreshRow(rowHandle As Integer)
            If rowHandle >= 0 AndAlso rowHandle < grid.RowCount Then grid.InvalidateRow(rowHandle)
        End Sub

        Private Function FieldValue(listIndex As Integer, name As String) As Object
            Dim c = Columns.FirstOrDefault(Function(x) String.Equals(x.FieldName, name, StringComparison.OrdinalIgnoreCase))
            If c IsNot Nothing Then Return GetListSourceRowCellValue(listIndex, c)
            Return Data.DataHelper.GetField(dataRows(listIndex), name)
        End Function

        ''' <summary>Rebuilds the DataGridView's columns from the visible GridColumns.</summary>
        Friend Sub LayoutColumns()
            If layingOut Then Return
            layingOut = True
            shownColumns = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            grid.Columns.Clear()
            For Each c In shownColumns
                Dim col As New DataGridViewTextBoxColumn With {.HeaderText = c.GetCaption(), .MinimumWidth = 2, .Width = Math.Max(2, c.Width), .SortMode = DataGridViewColumnSortMode.Programmatic,
                    .ReadOnly = c.OptionsColumn.ReadOnly OrElse Not c.OptionsColumn.AllowEdit, .Name = c.Name}
                Select Case c.AppearanceCell.TextOptions.HAlignment
                    Case HorzAlignment.Center : col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case HorzAlignment.Far : col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
                grid.Columns.Add(col)
            Next
            grid.ColumnHeadersVisible = OptionsView.ShowColumnHeaders
            grid.RowHeadersVisible = OptionsView.ShowIndicator OrElse ShowsDetailButtons
            grid.ReadOnly = Not OptionsBehavior.Editable OrElse OptionsBehavior.ReadOnly
            grid.MultiSelect = OptionsSelection.MultiSelect
            grid.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            ' No rows without a column (Mono's DataGridView refuses them; a grid rebound clears its columns first).
            grid.RowCount = If(grid.Columns.Count = 0, 0, visibleRows.Count)
            If GridControl IsNot Nothing AndAlso ParentView Is Nothing Then
                GridControl.NewItemRow.Visible = OptionsView.NewItemRowPosition <> NewItemRowPosition.None AndAlso OptionsBehavior.AllowAddRows <> DefaultBoolean.False AndAlso OptionsBehavior.Editable AndAlso Not OptionsBehavior.ReadOnly
                GridControl.NewItemRow.Dock = If(OptionsView.NewItemRowPosition = NewItemRowPosition.Bottom, DockStyle.Bottom, DockStyle.Top)
                If NewItemRowText <> "" Then GridControl.NewItemRow.Text = NewItemRowText
            End If
            layingOut = False
            ShowMasterRows() ' the rows made anew lose their open details' room (a fill column's width change lays out again)
            If _focusedColumn IsNot Nothing AndAlso Not Columns.Contains(_focusedColumn) Then _focusedColumn = Nothing
        End Sub

        ''' <summary>Shows the master rows' detail buttons and open details (a GridView's).</summary>
        Friend Overridable Sub ShowMasterRows()
        End Sub

        Friend Overridable ReadOnly Property ShowsDetailButtons As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overridable Sub FormatCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex >= shownColumns.Count Then Return
            Dim col = shownColumns(e.ColumnIndex)
            For Each fc In FormatConditions
                If fc.Column IsNot Nothing AndAlso fc.Column IsNot col AndAlso Not fc.ApplyToRow Then Continue For
                Dim target = If(fc.Column, col)
                If fc.Condition = FormatConditionEnum.Equal AndAlso CriteriaOperator.Compare(GetRowCellValue(e.RowIndex, target), fc.Value1) = 0 Then
                    If fc.Appearance.Options.UseBackColor Then e.CellStyle.BackColor = fc.Appearance.BackColor
                    If fc.Appearance.Options.UseForeColor Then e.CellStyle.ForeColor = fc.Appearance.ForeColor
                End If
            Next
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return visibleRows.Count
            End Get
        End Property

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return visibleRows.Count
            End Get
        End Property

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return ListIndexOf(rowHandle) >= 0
        End Function

        ''' <summary>The data source index of a row handle (also of the new item row while it is edited), else -1.</summary>
        Private Function ListIndexOf(rowHandle As Integer) As Integer
            If rowHandle = GridControl.NewItemRowHandle AndAlso newRow IsNot Nothing Then Return dataRows.IndexOf(newRow)
            Return If(rowHandle >= 0 AndAlso rowHandle < visibleRows.Count, visibleRows(rowHandle), -1)
        End Function

        Public Function IsGroupRow(rowHandle As Integer) As Boolean
            Return False
        End Function

        Public Function IsNewItemRow(rowHandle As Integer) As Boolean
            Return rowHandle = GridControl.NewItemRowHandle
        End Function

        Public Function GetVisibleRowHandle(rowVisibleIndex As Integer) As Integer
            Return If(IsValidRowHandle(rowVisibleIndex), rowVisibleIndex, GridControl.InvalidRowHandle)
        End Function

        Public Function GetDataSourceRowIndex(rowHandle As Integer) As Integer
            Return ListIndexOf(rowHandle)
        End Function

        Public Function GetRowHandle(dataSourceIndex As Integer) As Integer
            Dim i = visibleRows.IndexOf(dataSourceIndex)
            Return If(i < 0, GridControl.InvalidRowHandle, i)
        End Function

        Public Function GetRow(rowHandle As Integer) As Object
            Return If(IsValidRowHandle(rowHandle), dataRows(ListIndexOf(rowHandle)), Nothing)
        End Function


        Public Function GetFocusedRow() As Object
            Return GetRow(FocusedRowHandle)
        End Function


        Private Function ColumnOf(column As Object) As GridColumn
            If TypeOf column Is GridColumn Then Return DirectCast(column, GridColumn)
            Dim name = CStr(column)
            Return If(Columns.ColumnByFieldName(name), New GridColumn With {.FieldName = name})
        End Function

        Friend Function GetListSourceRowCellValue(listIndex As Integer, col As GridColumn) As Object
            If listIndex < 0 OrElse listIndex >= dataRows.Count Then Return Nothing
            ' A column marked unbound whose field the row holds shows that field.
            If col.UnboundType <> Data.UnboundColumnType.Bound AndAlso Not Data.DataHelper.HasField(dataRows(listIndex), col.FieldName) Then
                Dim key = Tuple.Create(listIndex, col)
                Dim stored As Object = Nothing
                unboundValues.TryGetValue(key, stored)
                Dim e As New CustomColumnDataEventArgs(col, listIndex, dataRows(listIndex), stored, True)
                RaiseEvent CustomUnboundColumnData(Me, e)
                Return e.Value
            End If
            Return Data.DataHelper.GetField(dataRows(listIndex), col.FieldName)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As Object) As Object
            If Not IsValidRowHandle(rowHandle) Then Return Nothing
            Return GetListSourceRowCellValue(ListIndexOf(rowHandle), ColumnOf(column))
        End Function

        Public Function GetListSourceRowCellValue(listSourceRowIndex As Integer, column As Object) As Object
            Return GetListSourceRowCellValue(listSourceRowIndex, ColumnOf(column))
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, column As Object) As String
            Dim col = ColumnOf(column)
            If Not IsValidRowHandle(rowHandle) OrElse col Is Nothing Then Return ""
            Dim v = GetRowCellValue(rowHandle, col)
            Dim text = If(col.ColumnEdit IsNot Nothing AndAlso col.DisplayFormat.FormatString = "", col.ColumnEdit.GetDisplayText(v), col.DisplayFormat.GetDisplayText(v))
            Dim e As New CustomColumnDisplayTextEventArgs(col, v, text, rowHandle, ListIndexOf(rowHandle))
            RaiseEvent CustomColumnDisplayText(Me, e)
            Return e.DisplayText
        End Function

        Public Function GetFocusedRowCellValue(column As Object) As Object
            Return GetRowCellValue(FocusedRowHandle, column)
        End Function

        Public Function GetFocusedRowCellDisplayText(column As Object) As String
            Return GetRowCellDisplayText(FocusedRowHandle, column)
        End Function


        ''' <summary>Writes a cell into the data source (or the unbound column's store).</summary>
        Public Sub SetRowCellValue(rowHandle As Integer, column As Object, value As Object)
            If Not IsValidRowHandle(rowHandle) Then Return
            Dim col = ColumnOf(column)
            Dim listIndex = ListIndexOf(rowHandle)
            Pushing = True
            Try
                If (col.UnboundType <> Data.UnboundColumnType.Bound AndAlso Not Data.DataHelper.HasField(dataRows(listIndex), col.FieldName)) OrElse String.IsNullOrEmpty(col.FieldName) Then
                    unboundValues(Tuple.Create(listIndex, col)) = value
                    RaiseEvent CustomUnboundColumnData(Me, New CustomColumnDataEventArgs(col, listIndex, dataRows(listIndex), value, False))
                Else
                    Data.DataHelper.SetField(dataRows(listIndex), col.FieldName, value)
                End If
            Finally
                Pushing = False
            End Try
            RefreshRow(rowHandle)
        End Sub


        Private Sub PushCell(rowHandle As Integer, col As GridColumn, value As Object)
            Dim row = GetRow(rowHandle)
            Dim editText = If(value, "").ToString()
            Dim parsed As Object = editText
            Dim lookup = TryCast(col.ColumnEdit, RepositoryItemLookUpEditBase)
            If lookup IsNot Nothing Then
                For Each r In lookup.GetRows()
                    If lookup.GetRowDisplay(r) = editText Then parsed = lookup.GetRowValue(r) : Exit For
                Next
            End If
            Try
                SetRowCellValue(rowHandle, col, parsed)
                Dim e As New ValidateRowEventArgs(rowHandle, row)
                RaiseEvent ValidateRow(Me, e)
                If e.Valid Then
                    RaiseEvent RowUpdated(Me, New RowObjectEventArgs(rowHandle, row))
                Else
                    RaiseInvalidRow(rowHandle, row, e.ErrorText, Nothing)
                End If
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is ArgumentException
                RaiseInvalidRow(rowHandle, row, ex.Message, ex)
            End Try
        End Sub

        Protected Sub RaiseRowUpdated(rowHandle As Integer)
            RaiseEvent RowUpdated(Me, New RowObjectEventArgs(rowHandle, GetRow(rowHandle)))
        End Sub

        Private Sub RaiseInvalidRow(rowHandle As Integer, row As Object, text As String, ex As Exception)
            Dim ie As New InvalidRowExceptionEventArgs(rowHandle, row, text) With {.Exception = ex}
            RaiseEvent InvalidRowException(Me, ie)
            If ie.ExceptionMode = ExceptionMode.DisplayError Then MessageBox.Show(ie.ErrorText, ie.WindowCaption)
        End Sub

        Public Property FocusedRowHandle As Integer
            Get
                Return _focused
            End Get
            Set(value As Integer)
                MoveFocus(If(IsValidRowHandle(value), value, If(visibleRows.Count = 0, GridControl.InvalidRowHandle, _focused)))
            End Set
        End Property

        Private Sub MoveFocus(handle As Integer)
            If handle = _focused Then Return
            _focused = handle
            ShowFocus()
            ' The focused row is the current one of the data source, for the form's other bindings to it.
            Dim gc = GridControl
            Dim i = ListIndexOf(handle)
            If gc Is Nothing OrElse ParentView IsNot Nothing OrElse gc.DataSource Is Nothing OrElse gc.BindingContext Is Nothing OrElse i < 0 Then Return
            Dim cm = gc.BindingContext(gc.DataSource, gc.DataMember)
            If i < cm.Count AndAlso cm.Position <> i Then cm.Position = i
        End Sub

        Private Sub ShowFocus()
            If layingOut OrElse _focused < 0 OrElse Not IsValidRowHandle(_focused) OrElse grid.ColumnCount = 0 OrElse grid.RowCount <= _focused Then Return
            layingOut = True
            Try
                If grid.CurrentCell Is Nothing OrElse grid.CurrentCell.RowIndex <> _focused Then
                    Dim ci = If(grid.CurrentCell Is Nothing, 0, grid.CurrentCell.ColumnIndex)
                    If grid.Columns(ci).Visible Then grid.CurrentCell = grid(ci, _focused)
                End If
            Catch ex As InvalidOperationException
            Finally
                layingOut = False
            End Try
        End Sub

        Public Property FocusedColumn As GridColumn
            Get
                If _focusedColumn Is Nothing Then Return shownColumns.FirstOrDefault()
                Return _focusedColumn
            End Get
            Set(value As GridColumn)
                _focusedColumn = value
            End Set
        End Property

        Public Sub MoveFirst()
            FocusedRowHandle = 0
        End Sub
        Public Sub MoveLast()
            FocusedRowHandle = RowCount - 1
        End Sub
        Public Sub MoveNext()
            FocusedRowHandle = FocusedRowHandle + 1
        End Sub

        Public Function GetSelectedRows() As Integer()
            Dim sel = grid.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).OrderBy(Function(i) i).ToArray()
            If sel.Length = 0 AndAlso IsValidRowHandle(_focused) Then Return {_focused}
            Return sel
        End Function

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return GetSelectedRows().Length
            End Get
        End Property



        Public Sub ClearSelection()
            grid.ClearSelection()
        End Sub

        Public Sub SelectAll()
            grid.SelectAll()
        End Sub

        ''' <summary>Removes a row from the data source after RowDeleting lets it.</summary>
        Public Sub DeleteRow(rowHandle As Integer)
            If Not IsValidRowHandle(rowHandle) Then Return
            Dim row = GetRow(rowHandle)
            Dim e As New Data.RowDeletingEventArgs(rowHandle, row)
            RaiseEvent RowDeleting(Me, e)
            If e.Cancel Then Return
            Pushing = True
            Try
                If TypeOf row Is DataRowView Then
                    DirectCast(row, DataRowView).Delete()
                ElseIf Not dataRows.IsFixedSize Then
                    Dim src = TryCast(ListBindingHelper.GetList(GridControl.DataSource, GridControl.DataMember), IList)
                    If src IsNot Nothing AndAlso Not src.IsFixedSize Then src.Remove(row) Else dataRows.Remove(row)
                End If
            Finally
                Pushing = False
            End Try
            Reload()
            RaiseEvent RowDeleted(Me, New Data.RowDeletedEventArgs(rowHandle, row))
        End Sub



        ''' <summary>Starts a row in the data source, focused as the new item row, and raises InitNewRow.</summary>
        Public Sub AddNewRow()
            Dim list = TryCast(ListBindingHelper.GetList(GridControl.DataSource, GridControl.DataMember), IBindingList)
            If list Is Nothing OrElse Not list.AllowNew Then Return
            Pushing = True
            Try
                newRow = list.AddNew()
            Finally
                Pushing = False
            End Try
            FocusedRowHandle = GridControl.NewItemRowHandle
            RaiseEvent InitNewRow(Me, New InitNewRowEventArgs(GridControl.NewItemRowHandle))
        End Sub

        ''' <summary>Ends the new item row: keep adds it to the rows (focused), else it is dropped.</summary>
        Protected Sub EndNewRow(keep As Boolean)
            Dim list = ListBindingHelper.GetList(GridControl.DataSource, GridControl.DataMember)
            Dim row = newRow
            newRow = Nothing
            Pushing = True
            Try
                If TypeOf list Is ICancelAddNew Then
                    If keep Then DirectCast(list, ICancelAddNew).EndNew(dataRows.IndexOf(row)) Else DirectCast(list, ICancelAddNew).CancelNew(dataRows.IndexOf(row))
                ElseIf Not keep Then
                    DirectCast(list, IList).Remove(row)
                End If
            Finally
                Pushing = False
            End Try
            Reload()
            FocusedRowHandle = GetRowHandle(dataRows.IndexOf(row))
        End Sub

        Public Function LocateByValue(fieldName As String, value As Object, ParamArray args As Object()) As Integer
            For h = 0 To visibleRows.Count - 1
                If CriteriaOperator.Compare(GetRowCellValue(h, fieldName), value) = 0 Then Return h
            Next
            Return GridControl.InvalidRowHandle
        End Function


        ''' <summary>The column filters and NonColumnFilter joined by And.</summary>
        Public Property ActiveFilterCriteria As CriteriaOperator
            Get
                Dim parts As New List(Of CriteriaOperator)
                If _filterCriteria IsNot Nothing Then parts.Add(_filterCriteria)
                If ActiveFilter IsNot Nothing AndAlso ActiveFilter.NonColumnFilter <> "" Then parts.Add(CriteriaOperator.Parse(ActiveFilter.NonColumnFilter))
                For Each c In Columns
                    If c.FilterInfo.FilterCriteria IsNot Nothing Then parts.Add(c.FilterInfo.FilterCriteria)
                Next
                If parts.Count = 0 Then Return Nothing
                If parts.Count = 1 Then Return parts(0)
                Return New GroupOperator(GroupOperatorType.And, parts.ToArray())
            End Get
            Set(value As CriteriaOperator)
                _filterCriteria = value
                RefreshData()
            End Set
        End Property

        Public Property ActiveFilterString As String
            Get
                Return CriteriaOperator.ToString(ActiveFilterCriteria)
            End Get
            Set(value As String)
                ActiveFilterCriteria = CriteriaOperator.Parse(value)
            End Set
        End Property

        Public Sub ClearColumnsFilter()
            _filterCriteria = Nothing
            ActiveFilter.Clear()
            RefreshData()
        End Sub

        Private Sub ToggleSort(col As GridColumn)
            If Not OptionsCustomizationAllowSort() Then Return
            Dim order = If(col.SortOrder = Data.ColumnSortOrder.Ascending, Data.ColumnSortOrder.Descending, Data.ColumnSortOrder.Ascending)
            For Each c In Columns
                c.SortOrder = Data.ColumnSortOrder.None
            Next
            col.SortOrder = order
            col.SortIndex = 0
            RefreshData()
        End Sub

        Protected Overridable Function OptionsCustomizationAllowSort() As Boolean
            Return True
        End Function

        ''' <summary>Writes each column's place, width, sort and filter, and the view's filter.</summary>
        Public Overrides Sub SaveLayoutToStream(stream As IO.Stream)
            Using w As New IO.StreamWriter(stream, Encoding.UTF8, 1024, True)
                w.WriteLine(If(ActiveFilter.NonColumnFilter, ""))
                For Each c In Columns
                    w.WriteLine(String.Join(vbTab, c.FieldName, c.VisibleIndex, c.Width, CInt(c.SortOrder), c.SortIndex, c.FilterInfo.FilterString))
                Next
            End Using
        End Sub

        ''' <summary>Puts back what SaveLayoutToStream wrote, for the columns of the same field names.</summary>
        Public Overrides Sub RestoreLayoutFromStream(stream As IO.Stream)
            Using r As New IO.StreamReader(stream, Encoding.UTF8, False, 1024, True)
                Dim nonColumn = r.ReadLine()
                Do
                    Dim line = r.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim f = line.Split(CChar(vbTab))
                    Dim c = Columns.ColumnByFieldName(f(0))
                    If c Is Nothing OrElse f.Length < 6 Then Continue Do
                    c.VisibleIndex = CInt(f(1))
                    c.Width = CInt(f(2))
                    c.SortOrder = CType(CInt(f(3)), Data.ColumnSortOrder)
                    c.SortIndex = CInt(f(4))
                    c.FilterInfo = New ColumnFilterInfo(f(5))
                Loop
                ActiveFilter.NonColumnFilter = If(nonColumn, "")
            End Using
        End Sub

        Public Sub ClearSorting()
            For Each c In Columns
                c.SortOrder = Data.ColumnSortOrder.None
            Next
            RefreshData()
        End Sub

        Friend Sub BestFitColumn(col As GridColumn)
            Dim i = shownColumns.IndexOf(col)
            If i < 0 Then Return
            Dim w = TextRenderer.MeasureText(col.GetCaption(), grid.Font).Width
            For h = 0 To visibleRows.Count - 1
                w = Math.Max(w, TextRenderer.MeasureText(GetRowCellDisplayText(h, col), grid.Font).Width)
            Next
            col.Width = w + 12
        End Sub

        Public Sub BestFitColumns()
            For Each c In shownColumns.ToList()
                BestFitColumn(c)
            Next
        End Sub

        Public Sub CloseEditor()
            grid.EndEdit()
        End Sub



        Public Sub ShowEditor()
            grid.BeginEdit(True)
        End Sub



        Public Sub Invalidate()
            grid.Invalidate()
        End Sub

        ''' <summary>Writes the visible columns and rows as a spreadsheet.</summary>
        Public Overrides Sub ExportToXls(filePath As String)
            XtraPrinting.SheetWriter.WriteXls(filePath, ExportTable())
        End Sub


        ''' <summary>Header and display texts of the visible columns, row by row.</summary>
        Friend Function ExportTable() As List(Of String())
            Dim cols = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            Dim t As New List(Of String())
            If OptionsView.ShowColumnHeaders Then t.Add(cols.Select(Function(c) c.GetCaption()).ToArray())
            For h = 0 To visibleRows.Count - 1
                Dim hh = h
                t.Add(cols.Select(Function(c) GetRowCellDisplayText(hh, c)).ToArray())
            Next
            Return t
        End Function


        Public Overrides Sub Print()
            XtraPrinting.TablePrinter.Print(ExportTable(), ViewCaption)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    Public Enum GridMultiSelectMode
        RowSelect
        CheckBoxRowSelect
    End Enum
    Public Enum DrawFocusRectStyle
        None
        RowFocus
    End Enum
    Public Enum NewItemRowPosition
        None
        Top
        Bottom
    End Enum
    Public Enum GridEditingMode
        [Default]
        Inplace
        EditForm
        EditFormInplace
    End Enum
    Public Enum EditFormModifiedAction
        [Default]
        Save
        Cancel
        [Nothing]
    End Enum
    Public Enum ShowFilterPanelMode
        [Default]
        Never
    End Enum
    Public Enum GridMenuType
        User
        Summary
        Column
        Group
        Row
    End Enum

    ''' <summary>A user control whose controls are bound to fields of the row being edited.</summary>
    Public Class EditFormUserControl
        Inherits XtraEditors.XtraUserControl
        Friend ReadOnly BoundFields As New Dictionary(Of Control, String)
        Private ReadOnly boundProps As New Dictionary(Of Control, String)
        Public Sub SetBoundFieldName(control As Control, fieldName As String)
            BoundFields(control) = fieldName
        End Sub
        Public Sub SetBoundPropertyName(control As Control, propertyName As String)
            boundProps(control) = propertyName
        End Sub
        Private Function Prop(control As Control) As PropertyDescriptor
            Dim name As String = Nothing
            If Not boundProps.TryGetValue(control, name) OrElse String.IsNullOrEmpty(name) Then name = If(TypeOf control Is XtraEditors.BaseEdit, "EditValue", "Text")
            Return TypeDescriptor.GetProperties(control).Find(name, False)
        End Function
        Friend Sub SetBoundValue(control As Control, value As Object)
            Dim p = Prop(control)
            If p IsNot Nothing Then p.SetValue(control, If(TypeOf value Is DBNull, Nothing, value))
        End Sub
        Friend Function GetBoundValue(control As Control) As Object
            Dim p = Prop(control)
            Return If(p Is Nothing, Nothing, p.GetValue(control))
        End Function
        ''' <summary>Raises the form's Validating, as the edit form's Update does; False when a handler cancels it.</summary>
        Friend Function ValidateEdit() As Boolean
            Dim e As New CancelEventArgs()
            OnValidating(e)
            Return Not e.Cancel
        End Function
    End Class

    Public Class InitNewRowEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
    End Class
    Public Delegate Sub InitNewRowEventHandler(sender As Object, e As InitNewRowEventArgs)

    Public Class RowClickEventArgs
        Inherits MouseEventArgs
        Public Sub New(e As MouseEventArgs, rowHandle As Integer)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public Property Handled As Boolean
        Public ReadOnly Property Location As Point
            Get
                Return New Point(X, Y)
            End Get
        End Property
    End Class
    Public Delegate Sub RowClickEventHandler(sender As Object, e As RowClickEventArgs)

    Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, appearance As AppearanceObject)
            Me.RowHandle = rowHandle : Me.Column = column : Me.Appearance = appearance
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Appearance As AppearanceObject
    End Class
    Public Delegate Sub RowCellStyleEventHandler(sender As Object, e As RowCellStyleEventArgs)

    Public Class GridViewMenu
        Inherits Utils.Menu.DXPopupMenu
        Public Property MenuType As GridMenuType
    End Class

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public Sub New(menu As GridViewMenu, rowHandle As Integer)
            Me.Menu = menu : Me.HitInfo = New ViewInfo.GridHitInfo With {.RowHandle = rowHandle}
        End Sub
        Public Property Menu As GridViewMenu
        Public ReadOnly Property MenuType As GridMenuType
            Get
                Return Menu.MenuType
            End Get
        End Property
        Public ReadOnly Property HitInfo As ViewInfo.GridHitInfo
        Public Property Allow As Boolean = True
        Public ReadOnly Property Point As Point
    End Class
    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    Public Class MasterRowEmptyEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property RelationIndex As Integer
        Public Property IsEmpty As Boolean
    End Class
    Public Delegate Sub MasterRowEmptyEventHandler(sender As Object, e As MasterRowEmptyEventArgs)
    Public Class MasterRowGetChildListEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property RelationIndex As Integer
        Public Property ChildList As IList
    End Class
    Public Delegate Sub MasterRowGetChildListEventHandler(sender As Object, e As MasterRowGetChildListEventArgs)
    Public Class MasterRowGetRelationNameEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property RelationIndex As Integer
        Public Property RelationName As String
    End Class
    Public Delegate Sub MasterRowGetRelationNameEventHandler(sender As Object, e As MasterRowGetRelationNameEventArgs)
    Public Class MasterRowGetRelationCountEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property RelationCount As Integer
    End Class
    Public Delegate Sub MasterRowGetRelationCountEventHandler(sender As Object, e As MasterRowGetRelationCountEventArgs)
    Public Class CustomMasterRowEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property RelationIndex As Integer
    End Class
    Public Delegate Sub CustomMasterRowEventHandler(sender As Object, e As CustomMasterRowEventArgs)

    Public Class FilterPopupListBoxEventArgs
        Inherits EventArgs
        Public Property Column As GridColumn
        Public Property ComboBox As RepositoryItemComboBox = New RepositoryItemComboBox()
    End Class
    Public Class FilterPopupDateEventArgs
        Inherits EventArgs
        Public Property Column As GridColumn
        Public ReadOnly Property List As New List(Of Object)
    End Class
    Public Delegate Sub FilterPopupDateEventHandler(sender As Object, e As FilterPopupDateEventArgs)

    ''' <summary>The table view: ColumnView plus group panel, row click, style and menu events.</summary>
    Public Class GridView
        Inherits ColumnView
        Public Property FocusRectStyle As DrawFocusRectStyle
        Public Property VertScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property RowHeight As Integer = -1
        Public ReadOnly Property GroupSummary As New GridGroupSummaryItemCollection
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsDetail As New GridOptionsDetail
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu
        Public ReadOnly Property OptionsPrint As New GridOptionsPrint
        Public ReadOnly Property OptionsEditForm As New GridOptionsEditForm
        Public Property CustomizationForm As Form
        Public Event RowClick As RowClickEventHandler
        Public Event RowCellStyle As RowCellStyleEventHandler
        Public Event PopupMenuShowing As PopupMenuShowingEventHandler
        Public Event MasterRowEmpty As MasterRowEmptyEventHandler
        Public Event MasterRowGetChildList As MasterRowGetChildListEventHandler
        Public Event MasterRowGetRelationName As MasterRowGetRelationNameEventHandler
        Public Event MasterRowGetRelationCount As MasterRowGetRelationCountEventHandler
        Public Event MasterRowExpanded As CustomMasterRowEventHandler
        Public Event ShowFilterPopupDate As FilterPopupDateEventHandler

        ''' <summary>An open detail: the relation shown and its detail view, in a host under the master row.</summary>
        Private Class MasterDetail
            Public RelationIndex As Integer
            Public View As GridView
            Public Host As Panel
        End Class
        Private ReadOnly details As New Dictionary(Of Object, MasterDetail)
        Private ReadOnly grown As New List(Of Integer)
        Private relations As New List(Of PropertyDescriptor)

        Public Sub New()
            AddHandler grid.MouseClick, AddressOf ClickDetailButton
            AddHandler grid.CellPainting, AddressOf PaintDetailButton
            AddHandler grid.Scroll, Sub() PlaceDetails()
            AddHandler grid.Resize, Sub() PlaceDetails()
        End Sub
        Public Sub New(grid As GridControl)
            Me.New()
            GridControl = grid
        End Sub

        Protected Overrides Function OptionsCustomizationAllowSort() As Boolean
            Return OptionsCustomization.AllowSort
        End Function

        ''' <summary>The column header menu: sort, hide, show all.</summary>
        Private Function ColumnMenu(col As GridColumn) As GridViewMenu
            Dim loc = Localization.GridLocalizer.Active
            Dim m As New GridViewMenu With {.MenuType = GridMenuType.Column}
            m.Items.Add(New Utils.Menu.DXMenuItem(loc.GetLocalizedString(Localization.GridStringId.MenuColumnSortAscending), Sub() SortBy(col, Data.ColumnSortOrder.Ascending)))
            m.Items.Add(New Utils.Menu.DXMenuItem(loc.GetLocalizedString(Localization.GridStringId.MenuColumnSortDescending), Sub() SortBy(col, Data.ColumnSortOrder.Descending)))
            m.Items.Add(New Utils.Menu.DXMenuItem(loc.GetLocalizedString(Localization.GridStringId.MenuColumnClearSorting), Sub() ClearSorting()))
            m.Items.Add(New Utils.Menu.DXMenuItem(loc.GetLocalizedString(Localization.GridStringId.MenuColumnRemoveColumn), Sub() col.Visible = False))
            m.Items.Add(New Utils.Menu.DXMenuItem(loc.GetLocalizedString(Localization.GridStringId.MenuColumnShowAllColumns), Sub()
                                                                                                                          For Each c In Columns
                                                                                                                              c.Visible = True
                                                                                                                          Next
                                                                                                                      End Sub))
            Return m
        End Function

        Private Sub SortBy(col As GridColumn, order As Data.ColumnSortOrder)
            For Each c In Columns
                c.SortOrder = Data.ColumnSortOrder.None
            Next
            col.SortOrder = order
            col.SortIndex = 0
            RefreshData()
        End Sub

        Protected Overrides Sub OnCellClick(e As DataGridViewCellMouseEventArgs, clicks As Integer)
            If e.RowIndex < 0 Then
                Dim col = ShownColumnAt(e.ColumnIndex)
                If col Is Nothing OrElse e.Button <> MouseButtons.Right OrElse Not OptionsMenu.EnableColumnMenu Then Return
                ShowMenu(New PopupMenuShowingEventArgs(ColumnMenu(col), GridControl.InvalidRowHandle))
                Return
            End If
            RaiseEvent RowClick(Me, New RowClickEventArgs(New MouseEventArgs(e.Button, clicks, e.X, e.Y, e.Delta), e.RowIndex))
            If e.Button = MouseButtons.Right AndAlso clicks = 1 Then
                ShowMenu(New PopupMenuShowingEventArgs(New GridViewMenu With {.MenuType = GridMenuType.Row}, e.RowIndex))
            End If
        End Sub

        Private Sub ShowMenu(pe As PopupMenuShowingEventArgs)
            RaiseEvent PopupMenuShowing(Me, pe)
            If Not pe.Allow OrElse pe.Menu Is Nothing OrElse Not pe.Menu.Items.Any(Function(i) i.Visible) Then Return
            Dim cms As New ContextMenuStrip()
            For Each it In pe.Menu.Items.Where(Function(i) i.Visible)
                Dim item = it
                cms.Items.Add(it.Caption, Nothing, Sub() item.PerformClick()).Enabled = it.Enabled
            Next
            cms.Show(Cursor.Position)
        End Sub

        Protected Overrides Sub FormatCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.ColumnIndex < 0 Then Return
            MyBase.FormatCell(sender, e)
            If e.RowIndex < 0 Then Return
            If details.Count > 0 AndAlso DetailAt(e.RowIndex) IsNot Nothing Then
                Dim a = e.CellStyle.Alignment
                e.CellStyle.Alignment = If(a = DataGridViewContentAlignment.MiddleCenter OrElse a = DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopCenter,
                    If(a = DataGridViewContentAlignment.MiddleRight OrElse a = DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.TopLeft))
            End If
            Dim shown = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            If e.ColumnIndex >= shown.Count Then Return
            Dim ap As New AppearanceObject
            RaiseEvent RowCellStyle(Me, New RowCellStyleEventArgs(e.RowIndex, shown(e.ColumnIndex), ap))
            If Not ap.BackColor.IsEmpty Then e.CellStyle.BackColor = ap.BackColor
            If Not ap.ForeColor.IsEmpty Then e.CellStyle.ForeColor = ap.ForeColor
            If ap.Font IsNot Nothing Then e.CellStyle.Font = ap.Font
        End Sub

        Friend Overrides ReadOnly Property ShowsDetailButtons As Boolean
            Get
                Return OptionsDetail.EnableMasterViewMode AndAlso (relations.Count > 0 OrElse MasterRowGetRelationCountEvent IsNot Nothing)
            End Get
        End Property

        ''' <summary>The relations of the data source: its rows' list properties (a DataView's relations).</summary>
        Private Function SourceRelations() As List(Of PropertyDescriptor)
            Return ListBindingHelper.GetListItemProperties(SourceRows).Cast(Of PropertyDescriptor)().Where(Function(p) GetType(IList).IsAssignableFrom(p.PropertyType) AndAlso Not p.PropertyType.IsArray).ToList()
        End Function

        Private Function RelationCount(rowHandle As Integer) As Integer
            Dim e As New MasterRowGetRelationCountEventArgs With {.RowHandle = rowHandle, .RelationCount = relations.Count}
            RaiseEvent MasterRowGetRelationCount(Me, e)
            Return e.RelationCount
        End Function

        Private Function RelationName(rowHandle As Integer, relationIndex As Integer) As String
            Dim e As New MasterRowGetRelationNameEventArgs With {.RowHandle = rowHandle, .RelationIndex = relationIndex, .RelationName = If(relationIndex < relations.Count, relations(relationIndex).Name, "")}
            RaiseEvent MasterRowGetRelationName(Me, e)
            Return e.RelationName
        End Function

        Private Function ChildList(rowHandle As Integer, relationIndex As Integer) As IList
            Dim e As New MasterRowGetChildListEventArgs With {.RowHandle = rowHandle, .RelationIndex = relationIndex}
            If relationIndex < relations.Count Then e.ChildList = TryCast(relations(relationIndex).GetValue(GetRow(rowHandle)), IList)
            RaiseEvent MasterRowGetChildList(Me, e)
            Return e.ChildList
        End Function

        ''' <summary>A detail that is not the data source's relation is empty unless MasterRowEmpty says otherwise.</summary>
        Private Function DetailEmpty(rowHandle As Integer, relationIndex As Integer) As Boolean
            Dim e As New MasterRowEmptyEventArgs With {.RowHandle = rowHandle, .RelationIndex = relationIndex, .IsEmpty = True}
            If relationIndex < relations.Count Then
                Dim l = TryCast(relations(relationIndex).GetValue(GetRow(rowHandle)), IList)
                e.IsEmpty = l Is Nothing OrElse l.Count = 0
            End If
            RaiseEvent MasterRowEmpty(Me, e)
            Return e.IsEmpty
        End Function

        ''' <summary>The first relation of the row whose detail is not empty, else -1.</summary>
        Private Function FirstDetail(rowHandle As Integer) As Integer
            If Not OptionsDetail.EnableMasterViewMode OrElse Not IsValidRowHandle(rowHandle) Then Return -1
            For r = 0 To RelationCount(rowHandle) - 1
                If Not DetailEmpty(rowHandle, r) Then Return r
            Next
            Return -1
        End Function

        Private Function DetailAt(rowHandle As Integer) As MasterDetail
            Dim row = GetRow(rowHandle)
            Dim d As MasterDetail = Nothing
            If row IsNot Nothing Then details.TryGetValue(row, d)
            Return d
        End Function

        Private Function HandleOf(row As Object) As Integer
            For h = 0 To RowCount - 1
                If GetRow(h) Is row Then Return h
            Next
            Return GridControl.InvalidRowHandle
        End Function

        ''' <summary>Master rows show their buttons in the rows' header; an open detail's row grows to
        ''' hold it (its cells' text at the top).</summary>
        Friend Overrides Sub ShowMasterRows()
            relations = SourceRelations()
            For Each row In details.Keys.ToList()
                If HandleOf(row) < 0 Then CloseDetail(row)
            Next
            grid.RowHeadersVisible = OptionsView.ShowIndicator OrElse ShowsDetailButtons
            For Each h In grown
                If h < grid.RowCount Then grid.Rows(h).Height = grid.RowTemplate.Height
            Next
            grown.Clear()
            For Each kv In details
                Dim h = HandleOf(kv.Key)
                grid.Rows(h).Height = grid.RowTemplate.Height + DetailHeight(kv.Value)
                grown.Add(h)
            Next
            PlaceDetails()
        End Sub

        Private Function DetailHeight(d As MasterDetail) As Integer
            Dim v = d.View.grid
            Dim rows = Math.Max(1, d.View.RowCount) * v.RowTemplate.Height
            Return Math.Min(350, 18 + If(v.ColumnHeadersVisible, v.ColumnHeadersHeight, 0) + rows + 6)
        End Function

        ''' <summary>Puts each open detail under its master row, where the row is shown.</summary>
        Private Sub PlaceDetails()
            Dim right = grid.ClientSize.Width - grid.Controls.OfType(Of System.Windows.Forms.VScrollBar)().Where(Function(b) b.Visible).Sum(Function(b) b.Width)
            For Each kv In details
                Dim h = HandleOf(kv.Key)
                Dim r = If(h < 0, Rectangle.Empty, grid.GetRowDisplayRectangle(h, False))
                Dim top = r.Top + grid.RowTemplate.Height
                Dim left = If(grid.RowHeadersVisible, grid.RowHeadersWidth, 0)
                kv.Value.Host.Visible = r.Height > grid.RowTemplate.Height AndAlso top >= If(grid.ColumnHeadersVisible, grid.ColumnHeadersHeight, 0)
                If kv.Value.Host.Visible Then kv.Value.Host.SetBounds(left, top, Math.Max(20, right - left - 2), r.Height - grid.RowTemplate.Height)
            Next
        End Sub

        ''' <summary>Draws the button of a master row whose detail is not empty, a box with "+" ("-" while
        ''' open), at the top of the row's header.</summary>
        Private Sub PaintDetailButton(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If e.ColumnIndex >= 0 OrElse e.RowIndex < 0 OrElse e.RowIndex >= RowCount OrElse Not ShowsDetailButtons Then Return
            Dim isOpen = DetailAt(e.RowIndex) IsNot Nothing
            If Not isOpen AndAlso FirstDetail(e.RowIndex) < 0 Then Return
            e.Paint(e.CellBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border)
            Dim box = DetailButton(e.CellBounds)
            e.Graphics.FillRectangle(Brushes.White, box)
            e.Graphics.DrawRectangle(Pens.Gray, box)
            e.Graphics.DrawLine(Pens.Black, box.Left + 2, box.Top + 5, box.Right - 2, box.Top + 5)
            If Not isOpen Then e.Graphics.DrawLine(Pens.Black, box.Left + 5, box.Top + 2, box.Left + 5, box.Bottom - 2)
            e.Handled = True
        End Sub

        ''' <summary>The button's box in the top of a row's header.</summary>
        Private Function DetailButton(header As Rectangle) As Rectangle
            Return New Rectangle(header.X + 6, header.Y + (grid.RowTemplate.Height - 10) \ 2, 10, 10)
        End Function

        ''' <summary>A left click on a master row's button opens or closes its detail; elsewhere in the
        ''' row's header it only selects the row (the grid's own click). Taken from the grid's
        ''' MouseClick, as Mono's DataGridView raises no RowHeaderMouseClick.</summary>
        Private Sub ClickDetailButton(sender As Object, e As MouseEventArgs)
            Dim hit = grid.HitTest(e.X, e.Y)
            If e.Button = MouseButtons.Left AndAlso hit.Type = DataGridViewHitTestType.RowHeader AndAlso Rectangle.Inflate(DetailButton(grid.GetCellDisplayRectangle(-1, hit.RowIndex, False)), 1, 1).Contains(e.Location) Then ToggleDetail(hit.RowIndex)
        End Sub

        Private Sub ToggleDetail(rowHandle As Integer)
            If DetailAt(rowHandle) IsNot Nothing Then
                SetMasterRowExpanded(rowHandle, False)
            ElseIf ShowsDetailButtons Then
                SetMasterRowExpanded(rowHandle, True)
            End If
        End Sub

        ''' <summary>The open detail view of the master row for that relation, else Nothing.</summary>
        Public Function GetDetailView(rowHandle As Integer, relationIndex As Integer) As BaseView
            Dim d = DetailAt(rowHandle)
            Return If(d IsNot Nothing AndAlso d.RelationIndex = relationIndex, d.View, Nothing)
        End Function

        ''' <summary>Opens (the first relation whose detail is not empty) or closes a master row's detail;
        ''' an opened one raises MasterRowExpanded.</summary>
        Public Sub SetMasterRowExpanded(rowHandle As Integer, expand As Boolean)
            Dim row = GetRow(rowHandle)
            If row Is Nothing Then Return
            If Not expand Then
                If details.ContainsKey(row) Then CloseDetail(row)
                ShowMasterRows()
                Return
            End If
            Dim rel = FirstDetail(rowHandle)
            If rel < 0 OrElse details.ContainsKey(row) Then Return
            Dim view As New GridView With {.ParentView = Me, .DetailSource = ChildList(rowHandle, rel), .ViewCaption = RelationName(rowHandle, rel)}
            view.GridControl = GridControl
            view.Reload()
            Dim host As New Panel With {.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
            host.Controls.Add(New Label With {.Text = view.ViewCaption, .Dock = DockStyle.Top, .Height = 18})
            host.Controls.Add(view.Display)
            view.Display.Dock = DockStyle.Fill
            view.Display.BringToFront()
            grid.Controls.Add(host)
            details(row) = New MasterDetail With {.RelationIndex = rel, .View = view, .Host = host}
            ShowMasterRows()
            RaiseEvent MasterRowExpanded(Me, New CustomMasterRowEventArgs With {.RowHandle = rowHandle, .RelationIndex = rel})
        End Sub

        Private Sub CloseDetail(row As Object)
            Dim d = details(row)
            details.Remove(row)
            d.Host.Dispose()
            d.View.Dispose()
        End Sub

        Public Sub CollapseAllDetails()
            For Each row In details.Keys.ToList()
                CloseDetail(row)
            Next
            ShowMasterRows()
        End Sub
        Public Sub HideCustomization()
        End Sub
        ''' <summary>Edits the focused row in OptionsEditForm.CustomEditFormLayout, shown as a dialog
        ''' (or in place when there is none); OK, once the form's Validating passes, writes the bound
        ''' controls back into the row (a new item row then joins the rows, Cancel drops it).</summary>
        Public Sub ShowEditForm()
            Dim form = TryCast(OptionsEditForm.CustomEditFormLayout, EditFormUserControl)
            Dim h = FocusedRowHandle
            If form Is Nothing OrElse Not IsValidRowHandle(h) Then
                ShowEditor()
                Return
            End If
            For Each kv In form.BoundFields
                form.SetBoundValue(kv.Key, GetRowCellValue(h, kv.Value))
            Next
            Dim caption = If(OptionsEditForm.FormCaptionFormat <> "", OptionsEditForm.FormCaptionFormat, ViewCaption)
            Dim args As New XtraEditors.XtraDialogArgs With {.Content = form, .Caption = caption}
            AddHandler args.Showing, Sub(s, e) AddHandler e.Form.FormClosing, Sub(f, c) If e.Form.DialogResult = DialogResult.OK AndAlso Not form.ValidateEdit() Then c.Cancel = True
            Dim ok = XtraEditors.XtraDialog.Show(args) = DialogResult.OK
            If ok Then
                For Each kv In form.BoundFields
                    SetRowCellValue(h, kv.Value, form.GetBoundValue(kv.Key))
                Next
            End If
            If IsNewItemRow(h) Then
                EndNewRow(ok)
                h = FocusedRowHandle
            End If
            If ok Then RaiseRowUpdated(h)
        End Sub

        ''' <summary>A click on the new item row adds a row; in the edit form modes the edit form opens on it.</summary>
        Friend Overrides Sub NewItemRowClick()
            AddNewRow()
            If Not IsNewItemRow(FocusedRowHandle) Then Return
            If OptionsBehavior.EditingMode = GridEditingMode.EditForm OrElse OptionsBehavior.EditingMode = GridEditingMode.EditFormInplace Then ShowEditForm()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
    Public Class GridHitInfo
        Public Property RowHandle As Integer = GridControl.InvalidRowHandle
        Public Property Column As GridColumn
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Tile
    Public Enum TileViewLayoutMode
        [Default]
        List
    End Enum
    Public Class TileViewItemElement
        Inherits XtraEditors.TileItemElement
        Public Property Column As GridColumn
        Public Property ImageAlignment As XtraEditors.TileItemContentAlignment
    End Class
    Public Class TileViewColumns
        Public Property CheckedColumn As GridColumn
    End Class
    Public Class TileViewOptionsTiles
        Public Property AllowItemHover As Boolean
        Public Property AllowPressAnimation As Boolean = True
        Public Property ItemSize As Size = New Size(248, 120)
        Public Property LayoutMode As TileViewLayoutMode
        Public Property Orientation As Orientation = Orientation.Horizontal
        Public Property RowCount As Integer
        Public Property ColumnCount As Integer
    End Class
    Public Class TileViewItem
        Public ReadOnly Property Elements As New List(Of XtraEditors.TileItemElement)
        Public Property Checked As Boolean
    End Class
    Public Class TileViewItemCustomizeEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, item As TileViewItem)
            Me.RowHandle = rowHandle : Me.Item = item
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Item As TileViewItem
    End Class
    Public Delegate Sub TileViewItemCustomizeEventHandler(sender As Object, e As TileViewItemCustomizeEventArgs)

    ''' <summary>Rows shown as tiles: each tile lists its template elements' column texts.</summary>
    Public Class TileView
        Inherits ColumnView
        Public ReadOnly Property TileTemplate As New List(Of TileViewItemElement)
        Public ReadOnly Property ColumnSet As New TileViewColumns
        Public ReadOnly Property OptionsTiles As New TileViewOptionsTiles
        Public Event ItemCustomize As TileViewItemCustomizeEventHandler
        Public Event ItemClick As EventHandler
        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            GridControl = grid
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Extensions
    Public Interface IColumnViewSettings(Of T)
        ReadOnly Property Columns As ColumnsSettings(Of T)
    End Interface

    ''' <summary>Adds to a view one column for each member of T named by an expression.</summary>
    Public Class ColumnsSettings(Of T)
        Private ReadOnly view As ColumnView
        Friend Sub New(view As ColumnView)
            Me.view = view
        End Sub
        Public Function Add(Of TValue)(member As System.Linq.Expressions.Expression(Of Func(Of T, TValue)), caption As String) As GridColumn
            Return Add(member, Sub(ByRef c As GridColumn) c.Caption = caption)
        End Function
        Public Function Add(Of TValue)(member As System.Linq.Expressions.Expression(Of Func(Of T, TValue)), configure As Action(Of GridColumn)) As GridColumn
            Return Add(member, If(configure Is Nothing, Nothing, New ColumnSetup(Sub(ByRef c As GridColumn) configure(c))))
        End Function
        ''' <summary>A column for the member; configure (a lambda or a method taking the column ByRef) then sets it up.</summary>
        Public Function Add(Of TValue)(member As System.Linq.Expressions.Expression(Of Func(Of T, TValue)), Optional configure As ColumnSetup = Nothing) As GridColumn
            Dim body = member.Body
            If TypeOf body Is System.Linq.Expressions.UnaryExpression Then body = DirectCast(body, System.Linq.Expressions.UnaryExpression).Operand
            Dim name = DirectCast(body, System.Linq.Expressions.MemberExpression).Member.Name
            Dim caption = System.Text.RegularExpressions.Regex.Replace(name, "(?<=[a-z])(?=[A-Z])", " ")
            Dim col As New GridColumn With {.FieldName = name, .Name = "col" & name, .Caption = caption}
            view.Columns.Add(col)
            col.Visible = True
            If configure IsNot Nothing Then configure(col)
            Return col
        End Function
    End Class

    Public Delegate Sub ColumnSetup(ByRef column As GridColumn)
    Public Delegate Sub ColumnViewSettingsHandler(settings As Object)

    Public Class ColumnViewSettings(Of T)
        Implements IColumnViewSettings(Of T)
        Public Sub New(view As ColumnView)
            Columns = New ColumnsSettings(Of T)(view)
        End Sub
        Public ReadOnly Property Columns As ColumnsSettings(Of T) Implements IColumnViewSettings(Of T).Columns
    End Class

End Namespace

' The With extensions are reached from files that import DevExpress.XtraGrid, .Views.Base or
' .Extensions, so their module stands in the global namespace.
Namespace Global
    Public Module ColumnViewExtensions
        ''' <summary>Lets configure add columns for the members of T.</summary>
        <Runtime.CompilerServices.Extension>
        Public Sub [With](Of T)(view As DevExpress.XtraGrid.Views.Base.ColumnView, configure As Action(Of DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of T)))
            configure(New DevExpress.XtraGrid.Extensions.ColumnViewSettings(Of T)(view))
        End Sub

        ''' <summary>For a method given by AddressOf without (Of T): T is read from the settings type
        ''' that the method (or the stub Visual Basic puts before it) takes.</summary>
        <Runtime.CompilerServices.Extension>
        Public Sub [With](view As DevExpress.XtraGrid.Views.Base.ColumnView, configure As DevExpress.XtraGrid.Extensions.ColumnViewSettingsHandler)
            Dim t = SettingsItemType(configure.Method, 0)
            If t Is Nothing Then Throw New ArgumentException("The method does not take an IColumnViewSettings(Of T).")
            configure(Activator.CreateInstance(GetType(DevExpress.XtraGrid.Extensions.ColumnViewSettings(Of )).MakeGenericType(t), view))
        End Sub

        Private Function SettingsItemType(m As Reflection.MethodBase, depth As Integer) As Type
            For Each p In m.GetParameters()
                Dim pt = p.ParameterType
                If pt.IsGenericType AndAlso pt.GetGenericTypeDefinition() Is GetType(DevExpress.XtraGrid.Extensions.IColumnViewSettings(Of )) Then Return pt.GetGenericArguments()(0)
            Next
            Dim body = m.GetMethodBody()
            If depth > 1 OrElse body Is Nothing Then Return Nothing
            Dim il = body.GetILAsByteArray()
            For i = 0 To il.Length - 5
                If il(i) <> &H28 AndAlso il(i) <> &H6F Then Continue For
                Try
                    Dim called = m.Module.ResolveMethod(BitConverter.ToInt32(il, i + 1))
                    Dim t = SettingsItemType(called, depth + 1)
                    If t IsNot Nothing Then Return t
                Catch ex As ArgumentException
                End Try
            Next
            Return Nothing
        End Function
    End Module
End Namespace

Namespace DevExpress.XtraGrid.Localization
    Public Enum GridStringId
        MenuColumnSortAscending
        MenuColumnSortDescending
        MenuColumnClearSorting
        MenuColumnRemoveColumn
        MenuColumnShowAllColumns
        MenuColumnShowColumnChooser
        MenuColumnFilter
        MenuColumnFilterEditor
        MenuColumnShowVisualEditor
    End Enum

    ''' <summary>The captions of the grid's menu items.</summary>
    Public Class GridLocalizer
        Public Shared Property Active As GridLocalizer = New GridLocalizer()
        Public Overridable Function GetLocalizedString(id As GridStringId) As String
            Select Case id
                Case GridStringId.MenuColumnSortAscending : Return "Sort Ascending"
                Case GridStringId.MenuColumnSortDescending : Return "Sort Descending"
                Case GridStringId.MenuColumnClearSorting : Return "Clear Sorting"
                Case GridStringId.MenuColumnRemoveColumn : Return "Remove This Column"
                Case GridStringId.MenuColumnShowAllColumns : Return "Show All Columns"
                Case GridStringId.MenuColumnShowColumnChooser : Return "Column Chooser"
                Case GridStringId.MenuColumnFilter : Return "Filter..."
                Case GridStringId.MenuColumnFilterEditor : Return "Filter Editor..."
                Case Else : Return "Visual Editor..."
            End Select
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Controls
End Namespace
