''' <summary>
''' The VB6 ListView (MSComctlLib.ListView) as a wrapper around a .NET ListView, like
''' VB6StatusBar: ListItems and ColumnHeaders hold the VB6 item objects, Icons and SmallIcons the
''' image lists, Sorted/SortKey/SortOrder the VB6 sorting.
''' </summary>
<ToolboxItem(True), DefaultEvent("Click")>
<VB6Object("MSComctlLib.ListView", DefaultMember:="SelectedItem")>
Public Class VB6ListView
    Inherits VB6ControlWrapper

    Private m_ListItems As VB6ListItems
    Private m_ColumnHeaders As VB6ColumnHeaders
    Private m_Icons As VB6ImageList
    Private m_SmallIcons As VB6ImageList
    Private m_Sorted As Boolean
    Private m_SortKey As Short
    Private m_SortOrder As MSComctlLib.ListSortOrderConstants = MSComctlLib.ListSortOrderConstants.lvwAscending

    Public Overrides Sub EndInit()
        If Not ObjectIsInitializing() Then Return
        If ListView Is Nothing Then
            Dim lv As New ListView()
            lv.Name = String.Format("{0}_Control", Name)
            lv.View = View.Details
            CType(MyBase.Parent, Control).Controls.Add(lv)
            ListView = lv
        End If
        MyBase.EndInit()
    End Sub

    ''' <summary>The .NET ListView that shows the items.</summary>
    <Browsable(False)>
    Public Property ListView() As ListView
        Get
            Return CType(MyBase.InnerControl, ListView)
        End Get
        Set(ByVal value As ListView)
            MyBase.InnerControl = value
            m_ColumnHeaders = New VB6ColumnHeaders(Me)
            m_ListItems = New VB6ListItems(Me)
            If value Is Nothing Then Return
            ' columns and items the designer already put in the ListView get their VB6 objects
            For Each column As ColumnHeader In value.Columns
                m_ColumnHeaders.Add(column)
            Next
            If value.Items.Count > 0 Then m_ListItems.Resync()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As ListView
        Get
            Return ListView
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListItems() As VB6ListItems
        Get
            Return m_ListItems
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ColumnHeaders() As VB6ColumnHeaders
        Get
            Return m_ColumnHeaders
        End Get
    End Property

    ''' <summary>Column headers show icons from SmallIcons when the ListView has a small image list.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ColumnHeaderIconsEnabled() As Boolean
        Get
            Return m_SmallIcons IsNot Nothing
        End Get
    End Property

    <DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property Icons() As VB6ImageList
        Get
            Return m_Icons
        End Get
        Set(ByVal value As VB6ImageList)
            m_Icons = value
            ListView.LargeImageList = If(value Is Nothing, Nothing, value.ImageList)
        End Set
    End Property

    <DefaultValue(GetType(VB6ImageList), Nothing)>
    Public Property SmallIcons() As VB6ImageList
        Get
            Return m_SmallIcons
        End Get
        Set(ByVal value As VB6ImageList)
            m_SmallIcons = value
            ListView.SmallImageList = If(value Is Nothing, Nothing, value.ImageList)
        End Set
    End Property

    ''' <summary>The selected item, Nothing when none is; setting it selects that item alone.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SelectedItem() As VB6ListItem
        Get
            ' Items are asked one by one: SelectedItems is only kept once the window exists
            For Each item As ListViewItem In ListView.Items
                If item.Selected Then Return m_ListItems.FindVB6Item(item)
            Next
            Return Nothing
        End Get
        Set(ByVal value As VB6ListItem)
            For Each item As ListViewItem In ListView.Items
                item.Selected = False
            Next
            If value IsNot Nothing Then
                value.Object.Selected = True
                value.Object.Focused = True
            End If
        End Set
    End Property

    <DefaultValue(False)>
    Public Property Sorted() As Boolean
        Get
            Return m_Sorted
        End Get
        Set(ByVal value As Boolean)
            m_Sorted = value
            If value Then SetSortingOrder()
        End Set
    End Property

    ''' <summary>0 sorts on the item text, n on the n-th sub-item.</summary>
    <DefaultValue(CShort(0))>
    Public Property SortKey() As Short
        Get
            Return m_SortKey
        End Get
        Set(ByVal value As Short)
            m_SortKey = value
            If m_Sorted Then SetSortingOrder()
        End Set
    End Property

    <DefaultValue(GetType(MSComctlLib.ListSortOrderConstants), "0")>
    Public Property SortOrder() As MSComctlLib.ListSortOrderConstants
        Get
            Return m_SortOrder
        End Get
        Set(ByVal value As MSComctlLib.ListSortOrderConstants)
            m_SortOrder = value
            If m_Sorted Then SetSortingOrder()
        End Set
    End Property

    ''' <summary>Puts the .NET items in the VB6 order: text of column SortKey, case-insensitive.</summary>
    Friend Sub SetSortingOrder()
        If ListView Is Nothing Then Return
        ' the items are put back in order by hand: ListView.Sort does nothing before the window
        ' exists on every platform, and sorting must hold from the first Add
        Dim items = ListView.Items.Cast(Of ListViewItem)().ToList()
        Dim selected = items.Where(Function(item) item.Selected).ToList()
        Dim ordered = items.OrderBy(Function(item) item, New ItemComparer(m_SortKey, m_SortOrder = MSComctlLib.ListSortOrderConstants.lvwDescending)).ToArray()
        ListView.BeginUpdate()
        ListView.Items.Clear()
        ListView.Items.AddRange(ordered)
        For Each item In selected
            item.Selected = True
        Next
        ListView.EndUpdate()
        If m_ListItems IsNot Nothing Then m_ListItems.RebuildSortedItemTable()
    End Sub

    Private Class ItemComparer
        Implements IComparer(Of ListViewItem)

        Private ReadOnly m_Column As Integer
        Private ReadOnly m_Descending As Boolean

        Public Sub New(ByVal column As Integer, ByVal descending As Boolean)
            m_Column = column
            m_Descending = descending
        End Sub

        Public Function Compare(ByVal x As ListViewItem, ByVal y As ListViewItem) As Integer Implements IComparer(Of ListViewItem).Compare
            Dim result As Integer = String.Compare(ColumnText(x), ColumnText(y), StringComparison.CurrentCultureIgnoreCase)
            Return If(m_Descending, -result, result)
        End Function

        Private Function ColumnText(ByVal item As ListViewItem) As String
            If m_Column = 0 Then Return item.Text
            If m_Column < item.SubItems.Count Then Return item.SubItems(m_Column).Text
            Return ""
        End Function
    End Class

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListView
        Return VB6Variant.ConvertToType(Of VB6ListView)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6ListView) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListView)(obj)
    End Operator
End Class
