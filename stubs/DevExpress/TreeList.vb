' Stand-in for DevExpress.XtraTreeList (DevExpress is not to be had): a TreeList shows its nodes in a
' Windows Forms ListView (children indented), filters them by criteria (set in code or picked from a
' column's value list by clicking its header) and keeps the focused node.
Namespace DevExpress.XtraTreeList
    Public Enum FilterMode
        [Default]
        Standard
        Smart
        Extended
        Matches
    End Enum
    Public Enum FilterPopupMode
        [Default]
        List
        CheckedList
        [Date]
        Excel
    End Enum
    Public Enum LineStyle
        None
        Percent50
        Dark
        Solid
        Light
        Wide
        Large
    End Enum
    Public Enum NodeChangeTypeEnum
        Add
        Remove
        Expanded
        Collapsed
        HasChildren
        ImageIndex
        Tag
        User1
        User2
        User3
    End Enum

    Public Class NodeChangedEventArgs
        Inherits EventArgs
        Public Sub New(node As TreeListNode, changeType As NodeChangeTypeEnum)
            Me.Node = node : Me.ChangeType = changeType
        End Sub
        Public ReadOnly Property Node As TreeListNode
        Public ReadOnly Property ChangeType As NodeChangeTypeEnum
    End Class
    Public Delegate Sub NodeChangedEventHandler(sender As Object, e As NodeChangedEventArgs)

    Public Class FocusedNodeChangedEventArgs
        Inherits EventArgs
        Public Sub New(oldNode As TreeListNode, node As TreeListNode)
            Me.OldNode = oldNode : Me.Node = node
        End Sub
        Public ReadOnly Property OldNode As TreeListNode
        Public ReadOnly Property Node As TreeListNode
    End Class
    Public Delegate Sub FocusedNodeChangedEventHandler(sender As Object, e As FocusedNodeChangedEventArgs)

    Public Class VirtualTreeGetChildNodesInfo
        Public Sub New(node As Object)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As Object
        Public Property Children As IList
    End Class
    Public Class VirtualTreeGetCellValueInfo
        Public Sub New(node As Object, column As TreeListColumn, isCheckState As Boolean)
            Me.Node = node : Me.Column = column : Me.IsCheckState = isCheckState
        End Sub
        Public ReadOnly Property Node As Object
        Public ReadOnly Property Column As TreeListColumn
        Public ReadOnly Property IsCheckState As Boolean
        Public Property CellData As Object
    End Class
    Public Class VirtualTreeSetCellValueInfo
        Public Sub New(node As Object, column As TreeListColumn, oldCellData As Object, newCellData As Object)
            Me.Node = node : Me.Column = column : Me.OldCellData = oldCellData : Me.NewCellData = newCellData
        End Sub
        Public ReadOnly Property Node As Object
        Public ReadOnly Property Column As TreeListColumn
        Public ReadOnly Property OldCellData As Object
        Public ReadOnly Property NewCellData As Object
        Public Property Cancel As Boolean
    End Class

    Public Class TreeListOptionsView
        Public Property ShowRoot As Boolean = True
        Public Property ShowIndicator As Boolean = True
        Public Property ShowHorzLines As Boolean = True
        Public Property ShowVertLines As Boolean = True
        Public Property AutoWidth As Boolean = True
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowColumns As Boolean = True
        Public Property ShowCheckBoxes As Boolean
    End Class
    Public Class TreeListOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property EnableFiltering As Boolean
        Public Property AllowBoundCheckBoxesInVirtualMode As Boolean
    End Class
    Public Class TreeListOptionsSelection
        Public Property MultiSelect As Boolean
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
    End Class
    Public Class TreeListOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
        Public Property AllowMRUFilterList As Boolean = True
        Public Property FilterMode As FilterMode
    End Class
    Public Class TreeListAppearanceCollection
        Public ReadOnly Property HeaderPanel As New AppearanceObject
        Public ReadOnly Property FocusedRow As New AppearanceObject
        Public ReadOnly Property SelectedRow As New AppearanceObject
        Public ReadOnly Property Row As New AppearanceObject
    End Class

    Public Class TreeListFilterInfo
        Public Sub New(criteria As CriteriaOperator)
            FilterCriteria = criteria
        End Sub
        Public ReadOnly Property FilterCriteria As CriteriaOperator
        Public ReadOnly Property FilterString As String
            Get
                Return CriteriaOperator.ToString(FilterCriteria)
            End Get
        End Property
    End Class

    Public Class TreeList
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly view As New ListView With {.View = System.Windows.Forms.View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False, .Dock = DockStyle.Fill}
        Private ReadOnly shown As New List(Of TreeListNode)
        Private _focused As TreeListNode
        Private _dataSource As Object
        Private _extraFilter As CriteriaOperator
        Private updateCount As Integer
        Private loaded As Boolean
        Private syncing As Boolean
        Friend NextId As Integer
        Public ReadOnly Property Columns As TreeListColumnCollection
        Public ReadOnly Property Nodes As TreeListNodes
        Public ReadOnly Property FormatConditions As New StyleFormatConditions.StyleFormatConditionCollection
        Public ReadOnly Property OptionsView As New TreeListOptionsView
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly Property OptionsSelection As New TreeListOptionsSelection
        Public ReadOnly Property OptionsFilter As New TreeListOptionsFilter
        Public ReadOnly Property Appearance As New TreeListAppearanceCollection
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel
        Public Property TreeLineStyle As LineStyle
        Public Event FocusedNodeChanged As FocusedNodeChangedEventHandler
        Public Event NodeChanged As NodeChangedEventHandler
        Public Event ColumnFilterChanged As EventHandler

        ''' <summary>The data a virtual tree's nodes hand over.</summary>
        Public Interface IVirtualTreeListData
            Sub VirtualTreeGetChildNodes(info As VirtualTreeGetChildNodesInfo)
            Sub VirtualTreeGetCellValue(info As VirtualTreeGetCellValueInfo)
            Sub VirtualTreeSetCellValue(info As VirtualTreeSetCellValueInfo)
        End Interface

        Public Sub New()
            Columns = New TreeListColumnCollection(Me)
            Nodes = New TreeListNodes(Me, Nothing)
            Controls.Add(view)
            Size = New Size(200, 150)
            AddHandler view.SelectedIndexChanged, Sub()
                                                      If syncing Then Return
                                                      FocusedNode = If(view.SelectedIndices.Count > 0, shown(view.SelectedIndices(0)), Nothing)
                                                  End Sub
            AddHandler view.ColumnClick, AddressOf ShowFilterList
            ' The rows' mouse and keys reach the tree list, as a real tree list receives them itself
            AddHandler view.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler view.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler view.ItemChecked, Sub(s, e)
                                             If Not syncing Then shown(e.Item.Index).Checked = e.Item.Checked
                                         End Sub
        End Sub

        Public Sub ForceInitialize()
            If loaded Then Return
            loaded = True
            OnLoaded()
            RefreshView()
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
        Public Sub BeginUpdate()
            updateCount += 1
        End Sub
        Public Sub EndUpdate()
            updateCount = Math.Max(0, updateCount - 1)
            RefreshView()
        End Sub

        ''' <summary>The root object of a virtual tree (IVirtualTreeListData), or a list of them.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                BeginUpdate()
                Nodes.Clear()
                Dim root = TryCast(value, IVirtualTreeListData)
                If root IsNot Nothing Then
                    AddVirtualChildren(root, Nodes)
                ElseIf value IsNot Nothing Then
                    For Each r In Data.DataHelper.GetRows(value)
                        Dim n = Nodes.Add()
                        For i = 0 To Columns.Count - 1
                            n.SetValue(i, Data.DataHelper.GetField(r, Columns(i).FieldName))
                        Next
                        n.Tag = r
                    Next
                End If
                EndUpdate()
            End Set
        End Property

        Private Sub AddVirtualChildren(parent As IVirtualTreeListData, target As TreeListNodes)
            Dim info As New VirtualTreeGetChildNodesInfo(parent)
            parent.VirtualTreeGetChildNodes(info)
            If info.Children Is Nothing Then Return
            For Each child In info.Children
                Dim data = TryCast(child, IVirtualTreeListData)
                Dim n = target.Add()
                n.Tag = child
                If data Is Nothing Then Continue For
                For i = 0 To Columns.Count - 1
                    Dim ci As New VirtualTreeGetCellValueInfo(child, Columns(i), False)
                    data.VirtualTreeGetCellValue(ci)
                    n.SetValue(i, ci.CellData)
                Next
                Dim ck As New VirtualTreeGetCellValueInfo(child, If(Columns.Count > 0, Columns(0), Nothing), True)
                data.VirtualTreeGetCellValue(ck)
                If TypeOf ck.CellData Is Boolean Then n.Checked = CBool(ck.CellData)
                AddVirtualChildren(data, n.Nodes)
            Next
        End Sub

        Public Property FocusedNode As TreeListNode
            Get
                Return _focused
            End Get
            Set(value As TreeListNode)
                If value Is _focused Then Return
                Dim old = _focused
                _focused = value
                SyncSelection()
                RaiseFocusedNodeChanged(old, value)
            End Set
        End Property

        Protected Overridable Sub RaiseFocusedNodeChanged(oldNode As TreeListNode, newNode As TreeListNode)
            RaiseEvent FocusedNodeChanged(Me, New FocusedNodeChangedEventArgs(oldNode, newNode))
        End Sub

        Protected Overridable Sub RaiseNodeChanged(e As NodeChangedEventArgs)
            RaiseEvent NodeChanged(Me, e)
        End Sub

        Protected Overridable Sub RaiseColumnFilterChanged()
            RaiseEvent ColumnFilterChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub NodeAdded(n As TreeListNode)
            RaiseNodeChanged(New NodeChangedEventArgs(n, NodeChangeTypeEnum.Add))
            If _focused Is Nothing AndAlso Nodes.Count > 0 Then FocusedNode = Nodes(0)
            RefreshView()
        End Sub

        Friend Sub NodeRemoved(n As TreeListNode)
            RaiseNodeChanged(New NodeChangedEventArgs(n, NodeChangeTypeEnum.Remove))
            If _focused Is n OrElse (n Is Nothing AndAlso _focused IsNot Nothing) Then FocusedNode = Nothing
            RefreshView()
        End Sub

        ''' <summary>The node's values, by column.</summary>
        Public Function GetRow(nodeId As Integer) As Object
            Dim n = FindNodeByID(nodeId)
            Return If(n Is Nothing, Nothing, n.Values)
        End Function

        Public Function FindNodeByID(nodeId As Integer) As TreeListNode
            Return AllNodes(Nodes).FirstOrDefault(Function(n) n.Id = nodeId)
        End Function


        Friend Shared Iterator Function AllNodes(list As TreeListNodes) As IEnumerable(Of TreeListNode)
            For Each n In list
                Yield n
                For Each c In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function

        ''' <summary>The column a criteria property names: by field name, caption or name.</summary>
        Friend Function ColumnByAnyName(name As String) As TreeListColumn
            Return If(Columns.FirstOrDefault(Function(c) String.Equals(c.FieldName, name, StringComparison.OrdinalIgnoreCase)),
                If(Columns.FirstOrDefault(Function(c) String.Equals(c.GetCaption(), name, StringComparison.OrdinalIgnoreCase)),
                   Columns.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))))
        End Function

        Public Property ActiveFilterCriteria As CriteriaOperator
            Get
                Dim parts As New List(Of CriteriaOperator)
                If _extraFilter IsNot Nothing Then parts.Add(_extraFilter)
                parts.AddRange(Columns.Where(Function(c) c.FilterInfo IsNot Nothing).Select(Function(c) c.FilterInfo))
                If parts.Count = 0 Then Return Nothing
                If parts.Count = 1 Then Return parts(0)
                Return New GroupOperator(GroupOperatorType.And, parts.ToArray())
            End Get
            Set(value As CriteriaOperator)
                _extraFilter = value
                For Each c In Columns
                    c.FilterInfo = Nothing
                Next
                FilterChanged()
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

        ''' <summary>Nothing while no filter is set.</summary>
        Public ReadOnly Property ActiveFilterInfo As TreeListFilterInfo
            Get
                Dim c = ActiveFilterCriteria
                Return If(c Is Nothing, Nothing, New TreeListFilterInfo(c))
            End Get
        End Property

        Public Sub ClearColumnsFilter()
            _extraFilter = Nothing
            For Each c In Columns
                c.FilterInfo = Nothing
            Next
            FilterChanged()
        End Sub

        Friend Sub FilterChanged()
            FilterNodes()
            RaiseColumnFilterChanged()
        End Sub

        ''' <summary>Hides the nodes the active filter rejects.</summary>
        Public Sub FilterNodes()
            Dim crit = ActiveFilterCriteria
            For Each n In AllNodes(Nodes)
                Dim node = n
                n.Visible = CriteriaOperator.Fits(crit, Function(name)
                                                    Dim col = ColumnByAnyName(name)
                                                    Return If(col Is Nothing, Nothing, CObj(node.GetDisplayText(col)))
                                                End Function)
            Next
            RefreshView()
        End Sub

        ''' <summary>A list of the column's values; picking one filters the column by it.</summary>
        Private Sub ShowFilterList(sender As Object, e As ColumnClickEventArgs)
            Dim cols = VisibleColumns()
            If e.Column >= cols.Count Then Return
            Dim col = cols(e.Column)
            Dim menu As New ContextMenuStrip()
            menu.Items.Add("(All)", Nothing, Sub()
                                                 col.FilterInfo = Nothing
                                                 FilterChanged()
                                             End Sub)
            For Each v In AllNodes(Nodes).Select(Function(n) n.GetDisplayText(col)).Distinct().OrderBy(Function(s) s)
                Dim value = v
                menu.Items.Add(v, Nothing, Sub()
                                               col.FilterInfo = New BinaryOperator(New OperandProperty(col.GetCaption()), New OperandValue(value), BinaryOperatorType.Equal)
                                               FilterChanged()
                                           End Sub)
            Next
            menu.Show(view, view.PointToClient(Cursor.Position))
        End Sub

        Private Function VisibleColumns() As List(Of TreeListColumn)
            Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
        End Function

        ''' <summary>Shows the visible nodes (children indented under their parent).</summary>
        Friend Sub RefreshView()
            If updateCount > 0 Then Return
            syncing = True
            view.BeginUpdate()
            Try
                view.Columns.Clear()
                view.Items.Clear()
                shown.Clear()
                Dim cols = VisibleColumns()
                For Each c In cols
                    view.Columns.Add(c.GetCaption(), Math.Max(c.MinWidth, c.Width))
                Next
                view.HeaderStyle = If(OptionsView.ShowColumns, ColumnHeaderStyle.Clickable, ColumnHeaderStyle.None)
                view.GridLines = OptionsView.ShowHorzLines OrElse OptionsView.ShowVertLines
                view.CheckBoxes = OptionsView.ShowCheckBoxes OrElse OptionsBehavior.AllowBoundCheckBoxesInVirtualMode
                view.MultiSelect = OptionsSelection.MultiSelect
                AddRows(Nodes, 0, cols)
            Finally
                view.EndUpdate()
                syncing = False
            End Try
            SyncSelection()
        End Sub

        Private Sub AddRows(list As TreeListNodes, level As Integer, cols As List(Of TreeListColumn))
            For Each n In list
                If Not n.Visible Then Continue For
                Dim texts = cols.Select(Function(c) n.GetDisplayText(c)).ToArray()
                If texts.Length = 0 Then texts = {""}
                texts(0) = New String(" "c, level * 4) & texts(0)
                Dim item As New ListViewItem(texts) With {.Checked = n.Checked}
                For Each fc In FormatConditions
                    If fc.Column IsNot Nothing AndAlso fc.Condition = XtraGrid.FormatConditionEnum.Equal AndAlso
                        CriteriaOperator.Compare(n.GetDisplayText(fc.Column), fc.Value1) = 0 AndAlso fc.Appearance.Options.UseBackColor Then
                        item.UseItemStyleForSubItems = False
                        Dim i = cols.IndexOf(fc.Column)
                        If i >= 0 Then item.SubItems(i).BackColor = fc.Appearance.BackColor
                    End If
                Next
                view.Items.Add(item)
                shown.Add(n)
                If n.Expanded Then AddRows(n.Nodes, level + 1, cols)
            Next
        End Sub

        Private Sub SyncSelection()
            syncing = True
            Try
                view.SelectedIndices.Clear()
                Dim i = If(_focused Is Nothing, -1, shown.IndexOf(_focused))
                If i >= 0 Then view.Items(i).Selected = True : view.Items(i).Focused = True
            Finally
                syncing = False
            End Try
        End Sub

        ''' <summary>The position in Nodes of the first node shown, or -1.</summary>
        Public ReadOnly Property TopVisibleNodeIndex As Integer
            Get
                For i = 0 To Nodes.Count - 1
                    If Nodes(i).Visible Then Return i
                Next
                Return -1
            End Get
        End Property

        Public Sub ShowLoadingPanel()
            Cursor = Cursors.WaitCursor
        End Sub

        Public Sub HideLoadingPanel()
            Cursor = Cursors.Default
        End Sub

        Public ReadOnly Property VisibleNodesCount As Integer
            Get
                Return AllNodes(Nodes).Count(Function(n) n.Visible)
            End Get
        End Property


    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Nodes
    Public Class TreeListNode
        Private ReadOnly cells As New Dictionary(Of Integer, Object)
        Private _checked As Boolean
        Friend ReadOnly Tree As TreeList
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property ParentNode As TreeListNode
        Public ReadOnly Property Nodes As TreeListNodes
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Expanded As Boolean = True
        Friend Sub New(tree As TreeList, parent As TreeListNode)
            Me.Tree = tree : ParentNode = parent
            Id = tree.NextId
            tree.NextId += 1
            Nodes = New TreeListNodes(tree, Me)
        End Sub
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
            End Set
        End Property
        Private Function IndexOf(column As Object) As Integer
            If TypeOf column Is TreeListColumn Then Return Tree.Columns.IndexOf(DirectCast(column, TreeListColumn))
            If TypeOf column Is String Then Return Tree.Columns.IndexOf(Tree.ColumnByAnyName(CStr(column)))
            Return CInt(column)
        End Function
        Public Sub SetValue(column As Object, value As Object)
            cells(IndexOf(column)) = value
            Tree.RefreshView()
        End Sub
        Public Function GetValue(column As Object) As Object
            Dim v As Object = Nothing
            cells.TryGetValue(IndexOf(column), v)
            Return v
        End Function
        Public Function GetDisplayText(column As Object) As String
            Return If(GetValue(column), "").ToString()
        End Function
        Default Public Property Item(column As Object) As Object
            Get
                Return GetValue(column)
            End Get
            Set(value As Object)
                SetValue(column, value)
            End Set
        End Property
        ''' <summary>The values by column position.</summary>
        Friend ReadOnly Property Values As Object()
            Get
                Return Enumerable.Range(0, Math.Max(Tree.Columns.Count, If(cells.Count = 0, 0, cells.Keys.Max() + 1))).Select(Function(i) GetValue(i)).ToArray()
            End Get
        End Property
        ''' <summary>The next node shown after this one (children first), or Nothing.</summary>
        Public ReadOnly Property NextVisibleNode As TreeListNode
            Get
                Dim all = TreeList.AllNodes(Tree.Nodes).Where(Function(n) n.Visible).ToList()
                Dim i = all.IndexOf(Me)
                Return If(i >= 0 AndAlso i + 1 < all.Count, all(i + 1), Nothing)
            End Get
        End Property
        Public Property Selected As Boolean
            Get
                Return Tree.FocusedNode Is Me
            End Get
            Set(value As Boolean)
                If value Then Tree.FocusedNode = Me Else If Tree.FocusedNode Is Me Then Tree.FocusedNode = Nothing
            End Set
        End Property
        Public ReadOnly Property HasChildren As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property
        Public ReadOnly Property Level As Integer
            Get
                Return If(ParentNode Is Nothing, 0, ParentNode.Level + 1)
            End Get
        End Property
    End Class

    Public Class TreeListNodes
        Inherits System.Collections.ObjectModel.Collection(Of TreeListNode)
        Private ReadOnly tree As TreeList
        Private ReadOnly parent As TreeListNode
        Friend Sub New(tree As TreeList, parent As TreeListNode)
            Me.tree = tree : Me.parent = parent
        End Sub
        ''' <summary>A new empty node at the end.</summary>
        Public Overloads Function Add() As TreeListNode
            Dim n As New TreeListNode(tree, parent)
            MyBase.Add(n)
            Return n
        End Function
        Public Overloads Function Add(values As Object()) As TreeListNode
            Dim n As New TreeListNode(tree, parent)
            For i = 0 To values.Length - 1
                n.SetValue(i, values(i))
            Next
            MyBase.Add(n)
            Return n
        End Function
        Public ReadOnly Property FirstNode As TreeListNode
            Get
                Return If(Count > 0, Me(0), Nothing)
            End Get
        End Property
        Public ReadOnly Property LastNode As TreeListNode
            Get
                Return If(Count > 0, Me(Count - 1), Nothing)
            End Get
        End Property
        Protected Overrides Sub InsertItem(index As Integer, item As TreeListNode)
            MyBase.InsertItem(index, item)
            tree.NodeAdded(item)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Dim n = Me(index)
            MyBase.RemoveItem(index)
            tree.NodeRemoved(n)
        End Sub
        Protected Overrides Sub ClearItems()
            Dim had = Count > 0
            MyBase.ClearItems()
            If parent Is Nothing Then tree.NextId = 0
            If had Then tree.NodeRemoved(Nothing)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Columns
    Public Class TreeListOptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowMove As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class
    Public Class TreeListOptionsColumnFilter
        Public Property AllowFilter As Boolean = True
        Public Property FilterPopupMode As FilterPopupMode
    End Class

    Public Class TreeListColumn
        Private _caption As String = ""
        Private _width As Integer = 75
        Private _minWidth As Integer = 20
        Private _visibleIndex As Integer = -1
        Friend Tree As TreeList
        Public Property Name As String = ""
        Public Property FieldName As String = ""
        Public Property Tag As Object
        Public Property FilterMode As XtraGrid.ColumnFilterMode
        Public Property ColumnEdit As RepositoryItem
        Public Property UnboundType As Data.UnboundColumnType
        ''' <summary>This column's filter; Nothing when it has none.</summary>
        Public Property FilterInfo As CriteriaOperator
        Public ReadOnly Property OptionsColumn As New TreeListOptionsColumn
        Public ReadOnly Property OptionsFilter As New TreeListOptionsColumnFilter
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property AppearanceHeader As New AppearanceObject
        Public ReadOnly Property Format As New FormatInfo
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Tree?.RefreshView()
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
                Tree?.RefreshView()
            End Set
        End Property
        Public Overridable Property MinWidth As Integer
            Get
                Return _minWidth
            End Get
            Set(value As Integer)
                _minWidth = value
            End Set
        End Property
        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = value
                Tree?.RefreshView()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visibleIndex >= 0
            End Get
            Set(value As Boolean)
                If value = Visible Then Return
                VisibleIndex = If(value, If(Tree Is Nothing, 0, Tree.Columns.Where(Function(c) c.Visible).Count()), -1)
            End Set
        End Property
        Public Sub ClearFilter()
            FilterInfo = Nothing
            Tree?.FilterChanged()
        End Sub
        Public Sub BestFit()
        End Sub
        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    Public Class TreeListColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of TreeListColumn)
        Private ReadOnly tree As TreeList
        Friend Sub New(tree As TreeList)
            Me.tree = tree
        End Sub
        Public Overloads Function Add() As TreeListColumn
            Dim c As New TreeListColumn()
            Add(c)
            Return c
        End Function
        Public Sub AddRange(columns As TreeListColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub
        Public Function AddField(fieldName As String) As TreeListColumn
            Dim c As New TreeListColumn With {.FieldName = fieldName}
            Add(c)
            Return c
        End Function
        ''' <summary>The column with this field name (or, for columns without one, this caption or name).</summary>
        Default Public Overloads ReadOnly Property Item(fieldName As String) As TreeListColumn
            Get
                Return tree.ColumnByAnyName(fieldName)
            End Get
        End Property
        Public Function ColumnByFieldName(fieldName As String) As TreeListColumn
            Return Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
        End Function
        Protected Overrides Sub InsertItem(index As Integer, item As TreeListColumn)
            item.Tree = tree
            MyBase.InsertItem(index, item)
            tree.RefreshView()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            tree.RefreshView()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            tree.RefreshView()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.StyleFormatConditions
    Public Class StyleFormatCondition
        Public Property Condition As XtraGrid.FormatConditionEnum
        Public Property Column As TreeListColumn
        Public Property Value1 As Object
        Public Property Value2 As Object
        Public Property Expression As String
        Public Property ApplyToRow As Boolean
        Public ReadOnly Property Appearance As New AppearanceObject
    End Class
    Public Class StyleFormatConditionCollection
        Inherits List(Of StyleFormatCondition)
    End Class
End Namespace
