' Stand-in for DevExpress.XtraGrid (DevExpress is not to be had): GridControl shows its main view
' through a Windows Forms DataGridView in virtual mode. The view keeps the rows of the data source,
' filters and sorts them, and answers row handles (positions in the filtered, sorted order).
Namespace DevExpress.XtraGrid
    Public Enum FormatConditionEnum
        None
        Equal
        NotEqual
        Between
        NotBetween
        Less
        Greater
        GreaterOrEqual
        LessOrEqual
        Expression
    End Enum
    Public Enum ColumnFilterMode
        Value
        DisplayText
    End Enum

    Public Class GridSummaryItem
        Public Property FieldName As String
        Public Property SummaryType As Data.SummaryItemType
        Public Property DisplayFormat As String
        Public Property Tag As Object
        Public Sub New()
        End Sub
        Public Sub New(summaryType As Data.SummaryItemType, fieldName As String, displayFormat As String)
            Me.SummaryType = summaryType : Me.FieldName = fieldName : Me.DisplayFormat = displayFormat
        End Sub
        ''' <summary>The summary of this field over rows.</summary>
        Public Function Calculate(values As IEnumerable(Of Object)) As Object
            Dim nums = values.Where(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull).ToList()
            Select Case SummaryType
                Case Data.SummaryItemType.Count : Return values.Count()
                Case Data.SummaryItemType.Sum : Return nums.Sum(Function(v) CDec(v))
                Case Data.SummaryItemType.Average : Return If(nums.Count = 0, 0D, nums.Average(Function(v) CDec(v)))
                Case Data.SummaryItemType.Min : Return nums.Min()
                Case Data.SummaryItemType.Max : Return nums.Max()
                Case Else : Return Nothing
            End Select
        End Function
    End Class

    Public Class GridGroupSummaryItem
        Inherits GridSummaryItem
        Public Property ShowInGroupColumnFooter As GridColumn
        Public Sub New()
        End Sub
        Public Sub New(summaryType As Data.SummaryItemType, fieldName As String, showInGroupColumnFooter As GridColumn, displayFormat As String)
            MyBase.New(summaryType, fieldName, displayFormat)
            Me.ShowInGroupColumnFooter = showInGroupColumnFooter
        End Sub
    End Class

    Public Class GridColumnSummaryItem
        Inherits GridSummaryItem
        Public ReadOnly Property Collection As New List(Of GridSummaryItem)
    End Class

    Public Class GridGroupSummaryItemCollection
        Inherits List(Of GridSummaryItem)
    End Class

    ''' <summary>An entry of a column's filter list.</summary>
    Public Class FilterItem
        Public Sub New(text As String, value As Object)
            Me.Text = text : Me.Value = value
        End Sub
        Public Property Text As String
        Public Property Value As Object
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class StyleFormatCondition
        Public Property Condition As FormatConditionEnum
        Public Property Column As GridColumn
        Public Property Value1 As Object
        Public Property Value2 As Object
        Public Property Expression As String
        Public Property ApplyToRow As Boolean
        Public ReadOnly Property Appearance As New AppearanceObject
    End Class

    Public Class ViewCollection
        Inherits List(Of BaseView)
        Public Overloads Sub AddRange(views As BaseView())
            MyBase.AddRange(views)
        End Sub
    End Class

    ''' <summary>Shows MainView's rows in a DataGridView.</summary>
    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize
        Public Const InvalidRowHandle As Integer = Integer.MinValue
        Public Const NewItemRowHandle As Integer = Integer.MinValue + 1
        Private _mainView As BaseView
        Private _dataSource As Object
        Private _dataMember As String = ""
        Private loaded As Boolean
        Private updateCount As Integer
        Public ReadOnly Property ViewCollection As New ViewCollection
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel
        Public Property UseEmbeddedNavigator As Boolean
        Public Event DataSourceChanged As EventHandler

        ''' <summary>The new item row of a view that lets rows be added: a click adds one.</summary>
        Friend ReadOnly NewItemRow As New Button With {.Text = "Click here to add a new row", .Dock = DockStyle.Top, .Visible = False, .TextAlign = ContentAlignment.MiddleLeft, .FlatStyle = FlatStyle.Flat}

        Public Sub New()
            Size = New Size(400, 200)
            Controls.Add(NewItemRow)
            AddHandler NewItemRow.Click, Sub() MainView.NewItemRowClick()
        End Sub

        Public Property MainView As BaseView
            Get
                If _mainView Is Nothing Then Me.MainView = New GridView()
                Return _mainView
            End Get
            Set(value As BaseView)
                If _mainView IsNot Nothing Then Controls.Remove(_mainView.Display)
                _mainView = value
                If value Is Nothing Then Return
                If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                value.GridControl = Me
                value.Display.Dock = DockStyle.Fill
                Controls.Add(value.Display)
                value.Display.BringToFront()
                value.Reload()
            End Set
        End Property

        Public ReadOnly Property DefaultView As BaseView
            Get
                Return MainView
            End Get
        End Property


        Public ReadOnly Property Views As ViewCollection
            Get
                Return ViewCollection
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If TypeOf _dataSource Is IBindingList Then RemoveHandler DirectCast(_dataSource, IBindingList).ListChanged, AddressOf SourceChanged
                _dataSource = value
                If TypeOf value Is IBindingList Then AddHandler DirectCast(value, IBindingList).ListChanged, AddressOf SourceChanged
                MainView.Reload()
                RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                MainView.Reload()
            End Set
        End Property

        Private Sub SourceChanged(sender As Object, e As ListChangedEventArgs)
            If updateCount = 0 AndAlso Not MainView.Pushing Then MainView.Reload()
        End Sub

        Public Sub RefreshDataSource()
            MainView.Reload()
        End Sub

        Public Sub BeginUpdate()
            updateCount += 1
        End Sub

        Public Sub EndUpdate()
            updateCount = Math.Max(0, updateCount - 1)
            If updateCount = 0 Then MainView.Reload()
        End Sub

        Public Sub ForceInitialize()
            If loaded Then Return
            loaded = True
            OnLoaded()
        End Sub

        ''' <summary>Runs once the control is set up (EndInit, handle creation or ForceInitialize).</summary>
        Protected Overridable Sub OnLoaded()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ForceInitialize()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ForceInitialize()
        End Sub

        Public Sub ExportToXls(filePath As String)
            MainView.ExportToXls(filePath)
        End Sub
        Public Sub ExportToXls(filePath As String, options As XtraPrinting.XlsExportOptions)
            MainView.ExportToXls(filePath)
        End Sub
        Public Sub Print()
            MainView.Print()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns
    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowGroup As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowMove As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowSort As DefaultBoolean = DefaultBoolean.Default
        Public Property [ReadOnly] As Boolean
        Public Property ShowInCustomizationForm As Boolean = True
    End Class
    Public Class OptionsColumnFilter
        Public Property AllowFilter As Boolean = True
        Public Property FilterPopupMode As Integer
    End Class
    Public Class OptionsColumnEditForm
        Public Property StartNewRow As Boolean
        Public Property Visible As DefaultBoolean = DefaultBoolean.Default
        Public Property Caption As String
        Public Property ColumnSpan As Integer = 1
    End Class

    Public Class ColumnFilterInfo
        Public Sub New()
        End Sub
        Public Sub New(filterString As String)
            FilterCriteria = CriteriaOperator.Parse(filterString)
        End Sub
        Public Sub New(criteria As CriteriaOperator)
            FilterCriteria = criteria
        End Sub
        Public Property FilterCriteria As CriteriaOperator
        Public ReadOnly Property FilterString As String
            Get
                Return CriteriaOperator.ToString(FilterCriteria)
            End Get
        End Property
        Public Shared ReadOnly Property Empty As New ColumnFilterInfo()
    End Class

    Public Class GridColumn
        Private _visibleIndex As Integer = -1
        Private _width As Integer = 75
        Private _caption As String = ""
        Private _filter As New ColumnFilterInfo()
        Friend View As ColumnView
        Public Property Name As String = ""
        Public Property FieldName As String = ""
        Public Property UnboundType As Data.UnboundColumnType
        Public Property ColumnEdit As RepositoryItem
        Public Property Tag As Object
        Public Property SortIndex As Integer = -1
        Public Property SortOrder As Data.ColumnSortOrder
        Public Property MinWidth As Integer = 20
        Public Property MaxWidth As Integer
        Public Property ToolTip As String
        Public Property FilterMode As ColumnFilterMode
        Public Property Fixed As Integer
        Public Property AllowSummaryMenu As Boolean = True
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property AppearanceHeader As New AppearanceObject
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter
        Public ReadOnly Property OptionsEditForm As New OptionsColumnEditForm
        Public ReadOnly Property SummaryItem As New GridColumnSummaryItem

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Changed()
            End Set
        End Property
        Public Function GetCaption() As String
            Return If(_caption <> "", _caption, FieldName)
        End Function
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Changed()
            End Set
        End Property
        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = value
                Changed()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visibleIndex >= 0
            End Get
            Set(value As Boolean)
                If value = Visible Then Return
                If value Then
                    _visibleIndex = If(View Is Nothing, 0, View.Columns.Where(Function(c) c.Visible).Count())
                Else
                    _visibleIndex = -1
                End If
                Changed()
            End Set
        End Property
        Public Property FilterInfo As ColumnFilterInfo
            Get
                Return _filter
            End Get
            Set(value As ColumnFilterInfo)
                _filter = If(value, New ColumnFilterInfo())
                If View IsNot Nothing Then View.RefreshData()
            End Set
        End Property
        Public Sub ClearFilter()
            FilterInfo = New ColumnFilterInfo()
        End Sub
        Public Sub BestFit()
            If View IsNot Nothing Then View.BestFitColumn(Me)
        End Sub
        Private Sub Changed()
            If View IsNot Nothing Then View.LayoutColumns()
        End Sub
        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    Public Class TileViewColumn
        Inherits GridColumn
    End Class

    Public Class GridColumnSortInfo
        Public Sub New(column As GridColumn, sortOrder As Data.ColumnSortOrder)
            Me.Column = column : Me.SortOrder = sortOrder
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As Data.ColumnSortOrder
    End Class

    Public Class GridColumnSortInfoCollection
        Inherits List(Of GridColumnSortInfo)
        Friend View As ColumnView
        Public Overloads Sub AddRange(items As GridColumnSortInfo())
            MyBase.AddRange(items)
            Dim i = 0
            For Each it In items
                it.Column.SortOrder = it.SortOrder
                it.Column.SortIndex = i
                i += 1
            Next
            If View IsNot Nothing Then View.RefreshData()
        End Sub
        Public Sub ClearAndAddRange(items As GridColumnSortInfo())
            For Each it In Me
                it.Column.SortOrder = Data.ColumnSortOrder.None
            Next
            Clear()
            AddRange(items)
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumn)
        Private ReadOnly view As ColumnView
        Friend Sub New(view As ColumnView)
            Me.view = view
        End Sub
        ''' <summary>A new unbound column, not yet visible.</summary>
        Public Overloads Function Add() As GridColumn
            Dim c As New GridColumn()
            Add(c)
            Return c
        End Function
        Public Function AddField(fieldName As String) As GridColumn
            Dim c As New GridColumn With {.FieldName = fieldName, .Name = "col" & fieldName}
            Add(c)
            Return c
        End Function
        Public Function AddVisible(fieldName As String, Optional caption As String = Nothing) As GridColumn
            Dim c = AddField(fieldName)
            If caption IsNot Nothing Then c.Caption = caption
            c.Visible = True
            Return c
        End Function
        Public Sub AddRange(columns As IEnumerable(Of GridColumn))
            For Each c In columns
                Add(c)
            Next
        End Sub
        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property
        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            Return Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
        End Function
        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.View = view
            MyBase.InsertItem(index, item)
            view.LayoutColumns()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            view.LayoutColumns()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            view.LayoutColumns()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Enum ScrollVisibility
        Never
        Always
        Auto
    End Enum

    Public Class CustomColumnDisplayTextEventArgs
        Inherits EventArgs
        Public Sub New(column As GridColumn, value As Object, displayText As String, rowHandle As Integer, listSourceRowIndex As Integer)
            Me.Column = column : Me.Value = value : Me.DisplayText = displayText : Me.RowHandle = rowHandle : Me.ListSourceRowIndex = listSourceRowIndex
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property ListSourceRowIndex As Integer
    End Class
    Public Delegate Sub CustomColumnDisplayTextEventHandler(sender As Object, e As CustomColumnDisplayTextEventArgs)

    Public Class CustomColumnDataEventArgs
        Inherits EventArgs
        Public Sub New(column As GridColumn, listSourceRowIndex As Integer, row As Object, value As Object, isGetData As Boolean)
            Me.Column = column : Me.ListSourceRowIndex = listSourceRowIndex : Me.Row = row : Me.Value = value : Me.IsGetData = isGetData
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property ListSourceRowIndex As Integer
        Public ReadOnly Property Row As Object
        Public Property Value As Object
        Public ReadOnly Property IsGetData As Boolean
    End Class
    Public Delegate Sub CustomColumnDataEventHandler(sender As Object, e As CustomColumnDataEventArgs)

    Public Class RowObjectEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, row As Object)
            Me.RowHandle = rowHandle : Me.Row = row
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Row As Object
    End Class
    Public Delegate Sub RowObjectEventHandler(sender As Object, e As RowObjectEventArgs)

    Public Class ValidateRowEventArgs
        Inherits RowObjectEventArgs
        Public Sub New(rowHandle As Integer, row As Object)
            MyBase.New(rowHandle, row)
        End Sub
        Public Property Valid As Boolean = True
        Public Property ErrorText As String = ""
    End Class
    Public Delegate Sub ValidateRowEventHandler(sender As Object, e As ValidateRowEventArgs)

    Public Class InvalidRowExceptionEventArgs
        Inherits RowObjectEventArgs
        Public Sub New(rowHandle As Integer, row As Object, errorText As String)
            MyBase.New(rowHandle, row)
            Me.ErrorText = errorText
        End Sub
        Public Property ErrorText As String
        Public Property WindowCaption As String = "Error"
        Public Property ExceptionMode As ExceptionMode = ExceptionMode.DisplayError
        Public Property Exception As Exception
    End Class
    Public Delegate Sub InvalidRowExceptionEventHandler(sender As Object, e As InvalidRowExceptionEventArgs)


    Public Class ColumnViewOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowDeleteRows As DefaultBoolean = DefaultBoolean.Default
        Public Property EditingMode As GridEditingMode
        Public Property AutoPopulateColumns As Boolean = True
    End Class
    Public Class ColumnViewOptionsView
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ColumnAutoWidth As Boolean = True
        Public Property ShowFooter As Boolean
        Public Property ShowAutoFilterRow As Boolean
        Public Property NewItemRowPosition As NewItemRowPosition
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
    End Class
    Public Class ColumnViewOptionsSelection
        Public Property MultiSelect As Boolean
        Public Property MultiSelectMode As GridMultiSelectMode
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
    End Class
    Public Class ColumnViewOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
        Public Property AllowMRUFilterList As Boolean = True
    End Class
    Public Class ColumnViewOptionsFind
        Public Property AllowFindPanel As Boolean = True
        Public Property AlwaysVisible As Boolean
        Public Property FindDelay As Integer = 1000
    End Class
    Public Class GridOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
    End Class
    Public Class GridOptionsDetail
        Public Property EnableMasterViewMode As Boolean = True
    End Class
    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
    End Class
    Public Class GridOptionsPrint
        Public Property PrintDetails As Boolean
        Public Property AutoWidth As Boolean = True
    End Class
    Public Class GridOptionsEditForm
        Public Property ActionOnModifiedRowChange As EditFormModifiedAction
        Public Property CustomEditFormLayout As Control
        Public Property FormCaptionFormat As String = ""
    End Class
    Public Class ActiveFilter
        Private ReadOnly view As ColumnView
        Private _nonColumn As String = ""
        Friend Sub New(view As ColumnView)
            Me.view = view
        End Sub
        Public Property NonColumnFilter As String
            Get
                Return _nonColumn
            End Get
            Set(value As String)
                _nonColumn = If(value, "")
                view.RefreshData()
            End Set
        End Property
        Public Sub Clear()
            _nonColumn = ""
            For Each c In view.Columns
                c.FilterInfo = New ColumnFilterInfo()
            Next
        End Sub
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return view.ActiveFilterCriteria Is Nothing
            End Get
        End Property
    End Class
    Public Class ViewAppearances
        Public ReadOnly Property Row As New AppearanceObject
        Public ReadOnly Property FocusedRow As New AppearanceObject
        Public ReadOnly Property SelectedRow As New AppearanceObject
        Public ReadOnly Property HeaderPanel As New AppearanceObject
        Public ReadOnly Property Empty As New AppearanceObject
    End Class

    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Friend Pushing As Boolean
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property GridControl As GridControl
        Public Property BorderStyle As BorderStyles
        Public ReadOnly Property Appearance As New ViewAppearances
        Public Property ViewCaption As String = ""
        Friend MustOverride ReadOnly Property Display As Control
        Friend MustOverride Sub Reload()
        Friend Overridable Sub NewItemRowClick()
        End Sub
        Public MustOverride Sub ExportToXls(filePath As String)
        Public MustOverride Sub SaveLayoutToStream(stream As IO.Stream)
        Public MustOverride Sub RestoreLayoutFromStream(stream As IO.Stream)
        Public MustOverride Sub Print()
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Sub ShowLoadingPanel()
            If GridControl IsNot Nothing Then GridControl.Cursor = Cursors.WaitCursor
        End Sub
        Public Sub HideLoadingPanel()
            If GridControl IsNot Nothing Then GridControl.Cursor = Cursors.Default
        End Sub
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
            Reload()
        End Sub
    End Class
End Namespace
