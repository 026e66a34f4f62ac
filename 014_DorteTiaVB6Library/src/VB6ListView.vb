Option Explicit On
Imports DorteTia.VB6Library.Events
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Represents a collection of <see cref="VB6ColumnHeader">VB6ColumnHeader</see> objects. This class emulates a VB6 column header collections.
''' </summary>
<VB6Object("MSComctlLib.ColumnHeaders", DefaultMember:="Item")>
Public Class VB6ColumnHeaders
    Inherits VB6ControlItemCollectionBase(Of VB6ListView, VB6ColumnHeader, ListView.ColumnHeaderCollection, ColumnHeader)

    ''' <summary>
    ''' Wraps ListView.Columns of the given control, so control.ListView must exist at construction.
    ''' </summary>
    Friend Sub New(ByVal control As VB6ListView)
        MyBase.New(control, control.ListView.Columns)
    End Sub

    ''' <summary>
    ''' Adds a new column header to the column header list. The position of the column header
    ''' depends on the index parameter.
    ''' </summary>
    ''' <param name="index">If the index argument is specified, the new object is inserted at the
    ''' position (ZeroIndex + Index). By default, the object is appended to the end of the
    ''' collection.</param>
    ''' <param name="key">Optional. A string expression that uniquely identifies the column
    ''' header.</param>
    ''' <param name="text">Optional. A string expression that is to be used as the text
    ''' displayed in the column header.</param>
    ''' <param name="width">Optional. Specifies the width of the column. Assigning the value -1
    ''' (default) will make the column autoscale to the maximum width of the column entries.</param>
    ''' <param name="alignment">Optional. Specifies the text alignment of the column header.</param>
    ''' <param name="icon">Optional. A string or long expression that specifies an image from a
    ''' ImageList control to be displayed in the column header.</param>
    Public Function Add(Optional [index] As Integer = -1, Optional [key] As String = Nothing, Optional [Text] As String = Nothing,
                Optional [width] As Single = -1, Optional [alignment] As Integer = 0, Optional [icon] As Object = 0) As VB6ColumnHeader
        ' Runs before the .NET column is created or inserted.
        OnAddItem([index], [key])
        ' Only the converted value is used below. A Nothing result skips the icon assignment.
        icon = VB6Utils.ConvertImageListIndex(icon, True)

        Dim item = New ColumnHeader
        ' The caller's text is applied afterwards through the wrapper, which passes it through
        ' FixNullString.
        item.Text = ""
        ' A negative width (the default -1) leaves the .NET default width. Zero or larger is
        ' converted from VB6 units to pixels.
        If [width] >= 0 Then
            item.Width = VB6Utils.ToPixelX(ParentControl, [width], True)
        End If
        ' -1 appends. Otherwise the VB6 index is shifted by BaseIndex to the zero-based .NET
        ' position.
        If [index] = -1 Then
            Collection.Add(item)
        Else
            Collection.Insert([index] - BaseIndex, item)
        End If

        Dim header = New VB6ColumnHeader(item, Me)
        If [Text] IsNot Nothing Then header.Text = [Text]
        If [key] IsNot Nothing Then header.Key = [key]
        If icon IsNot Nothing Then header.Icon = icon
        ' Alignment 0 leaves the .NET default. Other values go through the Alignment setter, which
        ' rejects anything outside the three constants.
        If alignment > 0 Then
            header.Alignment = CType(alignment, MSComctlLib.ListColumnAlignmentConstants)
        End If
        ' Receives the VB6 index as passed, -1 for an append, not the .NET position.
        UpdateTables([index], item, header)
        Return header
    End Function

    ''' <summary>
    ''' Wraps a column already in ListView.Columns without inserting it or calling OnAddItem. The
    ''' wrapper starts with no key and is appended at the end of ItemList.
    ''' </summary>
    Friend Function Add(ByVal item As ColumnHeader) As VB6ColumnHeader
        Dim header = New VB6ColumnHeader(item, Me)
        ItemList.Add(header)
        ItemTable.Add(item, header)
        Return header
    End Function

    Public Shared Shadows Widening Operator CType(ByVal var As VB6Variant) As VB6ColumnHeaders
        Return VB6Variant.ConvertToType(Of VB6ColumnHeaders)(var)
    End Operator

    Public Shared Shadows Widening Operator CType(ByVal obj As VB6ColumnHeaders) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class

''' <summary>
''' Represents a collection of <see cref="VB6ListItem">VB6ListItem</see> objects. This class emulates a VB6 list item collections.
''' </summary>
<VB6Object("MSComctlLib.ListItems", DefaultMember:="Item")>
Public Class VB6ListItems
    Inherits VB6ControlItemCollectionBase(Of VB6ListView, VB6ListItem, ListView.ListViewItemCollection, ListViewItem)

    Friend Sub New(ByVal control As VB6ListView)
        MyBase.New(control, control.ListView.Items)
    End Sub

    ''' <summary>
    ''' Adds a new list item to the list. The position of the list item
    ''' depends on the index parameter.
    ''' </summary>
    ''' <param name="index">If the index argument is specified, the new object is inserted at the
    ''' position (ZeroIndex + Index). By default, the object is appended to the end of the
    ''' collection.</param>
    ''' <param name="key">Optional. A string expression that uniquely identifies the list item.</param>
    ''' <param name="text">Optional. A string expression that is to be used as the text displayed
    ''' in the list item.</param>
    ''' <param name="icon">Optional. A string or long expression that specifies an image from a
    ''' ListImages collection to be displayed in the list item when the View property is set to
    ''' lvwIcon. Alternately, you can set the Icon property to a StdPicture object or set the
    ''' Picture property to a string specifying an icon from an ImageList control.</param>
    ''' <param name="smallIcon">Optional. A string or long expression that specifies an image
    ''' from a ListImages collection to be displayed in the list item when the View property
    ''' is set to lvwSmallIcon. Alternately, you can set the SmallIcon property to a StdPicture
    ''' object or set the Picture property to a string specifying an icon from an ImageList control.</param>
    Public Function Add(Optional [index] As Integer = -1, Optional [key] As String = Nothing, Optional [Text] As String = Nothing,
                Optional [icon] As Object = 0, Optional [smallIcon] As Object = 0) As VB6ListItem
        ' Runs before any .NET item is created or inserted.
        OnAddItem([index], [key])
        ' Runs the Icons and SmallIcons setters again with their current values before any icon of
        ' this item is converted or checked against those lists.
        ParentControl.Icons = ParentControl.Icons
        ParentControl.SmallIcons = ParentControl.SmallIcons
        icon = VB6Utils.ConvertImageListIndex(icon, True)
        smallIcon = VB6Utils.ConvertImageListIndex(smallIcon, True)

        Dim item = New ListViewItem()
        ' -1 appends. Otherwise the VB6 index is shifted by BaseIndex; with BaseIndex 1, index 3
        ' inserts at .NET position 2.
        If [index] = -1 Then
            Collection.Add(item)
        Else
            Collection.Insert([index] - BaseIndex, item)
        End If

        ' The wrapper is created after insertion, so the Text, Key and icon setters act on an item
        ' already in the ListView.
        Dim listItem = New VB6ListItem(item, Me)
        If [Text] IsNot Nothing Then listItem.Text = [Text]
        If [key] IsNot Nothing Then listItem.Key = [key]
        If icon IsNot Nothing Then listItem.Icon = icon
        If smallIcon IsNot Nothing Then listItem.SmallIcon = smallIcon
        ' The position is read from the .NET item after Text is set, because in a sorted list the
        ' Text setter may already have moved it. Appends (index -1) still get their real position
        ' this way.
        UpdateTables(item.Index + BaseIndex, item, listItem)

        ' The first item added to an empty list becomes selected. Later adds leave the selection
        ' unchanged.
        If Collection.Count = 1 Then
            item.Selected = True
        End If

        Return listItem
    End Function

    Friend Overrides Function FindItem(indexOrKey As Object, Optional itemObjIsOK As Boolean = False) As VB6ListItem
        ' String keys, and any lookup in an unsorted list, use the base lookup. In a sorted list a
        ' number means the item's current visual position in the .NET ListView.
        If TypeOf indexOrKey Is String OrElse Not ParentControl.Sorted Then
            Return MyBase.FindItem(indexOrKey, itemObjIsOK)
        End If

        ' Find VB6 ListItem by its position in the sorted .NET ListView
        Dim index = CInt(indexOrKey)
        ' Out-of-range numbers are left to the base lookup so they get its handling. With
        ' BaseIndex 1, index 1 maps to ListView.Items(0).
        If index <= 0 OrElse index > ParentControl.ListItems.Count Then
            Return MyBase.FindItem(index, False)
        End If

        Dim columnItem = ParentControl.ListView.Items(index - BaseIndex)
        Return FindVB6Item(columnItem)
    End Function


    ''' <summary>
    ''' Rereads the items of the underlying .NET ListView object and adds a VB6 ListItem object
    ''' for each item of the .NET ListView.Items collection.
    ''' </summary>
    Public Sub Resync()
        ' Pre-allocate the array of new VB6ListItem objects
        Dim newItems(ParentControl.NetObject.Items.Count - 1) As VB6ListItem
        Dim i = 0
        ' Each .NET item gets a new wrapper, and only its Text is copied. Keys and icons are not
        ' restored.
        For Each column As ListViewItem In ParentControl.NetObject.Items
            Dim item = New VB6ListItem(column, Me)
            item.Text = column.Text
            newItems(i) = item
            i += 1
            ' ItemTable and ItemList are not cleared first, so the items must not already have
            ' wrappers here.
            ItemTable.Add(column, item)
        Next
        ' Wrappers are appended in .NET item order, after all existing entries of ItemList.
        ItemList.AddRange(newItems)
    End Sub

    ''' <summary>
    ''' Rebuilds ItemList in the current .NET item order so that numeric indexes follow the sorted
    ''' display. .NET items without a wrapper in ItemTable are skipped. ItemTable itself is not
    ''' changed.
    ''' </summary>
    Friend Sub RebuildSortedItemTable()
        Dim newList As New List(Of VB6ListItem)
        For Each columnItem As ListViewItem In ParentControl.ListView.Items
            Dim item As VB6ListItem = Nothing
            If ItemTable.TryGetValue(columnItem, item) Then
                newList.Add(item)
            End If
        Next
        ' The list is replaced, not reordered in place, so any reference held to the old list
        ' keeps the old order.
        ItemList = newList
    End Sub

    Public Shared Shadows Widening Operator CType(ByVal var As VB6Variant) As VB6ListItems
        Return VB6Variant.ConvertToType(Of VB6ListItems)(var)
    End Operator

    Public Shared Shadows Widening Operator CType(ByVal obj As VB6ListItems) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class

''' <summary>
''' Represents an item in a <see cref="VB6ListView">VB6ListView</see> control. This class emulates the VB6 MSComctlLib.ListItem class.
''' </summary>
<VB6Object("MSComctlLib.ListItem", DefaultMember:="Text")>
Public Class VB6ListItem
    Inherits VB6ControlItemBase(Of VB6ListItems, ListViewItem)

    Private m_Key As String = ""
    Private m_Icon As Object
    Private m_SmallIcon As Object
    Private m_ListSubItems As VB6ListSubItems

    Friend Sub New(ByVal item As ListViewItem, ByVal collection As VB6ListItems)
        MyBase.New(item, collection)
        With item
            ' Needed so the Bold and ForeColor settings of each sub-item take effect. With True,
            ' .NET draws every sub-item with the item's own style.
            .UseItemStyleForSubItems = False
        End With
        m_ListSubItems = New VB6ListSubItems(Me)
    End Sub

    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Property [Text] As String
        Get
            Return Me.Object.Text
        End Get
        Set(ByVal value As String)
            ' Rebuild sorted table if the item had no text yet
            Dim updateSortOrder = String.IsNullOrEmpty(Me.Object.Text)

            Me.Object.Text = FixNullString(value)

            Dim listControl = Collection.ParentControl
            ' Only the item's own text drives sorting when SortKey is 0; sub-item columns re-sort
            ' from VB6ListSubItem.Text.
            If listControl.Sorted AndAlso listControl.SortKey = 0 Then
                ' Reorder item in .NET ListView control
                listControl.SetSortingOrder()
                ' An item created by Add gets its first text only after it is inserted, so it
                ' takes this path once and ItemList picks up its sorted position.
                If updateSortOrder Then
                    Collection.RebuildSortedItemTable()
                End If
            End If
        End Set
    End Property

    Public Property [Checked] As Boolean
        Get
            Return Me.Object.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.Object.Checked = value
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return Me.Object.Selected
        End Get
        Set(ByVal value As Boolean)
            Me.Object.Selected = value
            ' Selecting also gives the item focus. Deselecting leaves the focus unchanged.
            If value Then Me.Object.Focused = True
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return Me.Object.Tag
        End Get
        Set(ByVal value As Object)
            Me.Object.Tag = value
        End Set
    End Property

    Public Property ToolTipText() As String
        Get
            Return Me.Object.ToolTipText
        End Get
        Set(ByVal value As String)
            Me.Object.ToolTipText = value
        End Set
    End Property

    Public Property Bold As Boolean
        Get
            Return GetFont().Bold
        End Get
        Set(ByVal value As Boolean)
            ' Skips creating a new Font when the style already matches.
            If value = Me.Bold Then Exit Property

            Dim oldfont = GetFont()
            If value Then
                ' This Font constructor keeps the family and size and changes only the style.
                Me.Object.Font = New Font(oldfont, oldfont.Style Or FontStyle.Bold)
            Else
                Me.Object.Font = New Font(oldfont, oldfont.Style And Not FontStyle.Bold)
            End If
        End Set
    End Property

    Private Function GetFont() As Font
        Dim font As Font = Me.Object.Font
        If font Is Nothing Then
            ' An item without its own font reports the owning ListView's font.
            font = Me.Object.ListView.Font
        End If
        Return font
    End Function

    Public Property ForeColor As Color
        Get
            Return Me.Object.ForeColor
        End Get
        Set(ByVal value As Color)
            Me.Object.ForeColor = value
        End Set
    End Property

    Public Property Left As Single
        Get
            Return FromPixelX(Collection.ParentControl, Me.Object.Position.X, False)
        End Get
        Set(ByVal value As Single)
            ' Only X changes; the Y of the current position is kept.
            Me.Object.Position = New Point(ToPixelX(Collection.ParentControl, value, False), Me.Object.Position.Y)
        End Set
    End Property

    Public Property Top As Single
        Get
            Return FromPixelY(Collection.ParentControl, Me.Object.Position.Y, False, False)
        End Get
        Set(ByVal value As Single)
            ' Only Y changes; the X of the current position is kept.
            Me.Object.Position = New Point(Me.Object.Position.X, ToPixelY(Collection.ParentControl, value, False, False))
        End Set
    End Property

    Public ReadOnly Property Width As Single
        Get
            ' Read from the item's current bounds, so the value depends on the current view.
            Return FromPixelX(Collection.ParentControl, Me.Object.Bounds.Width, True)
        End Get
    End Property

    Public ReadOnly Property Height As Single
        Get
            Return FromPixelY(Collection.ParentControl, Me.Object.Bounds.Height, True, False)
        End Get
    End Property

    Public Property Icon As Object
        Get
            Return m_Icon
        End Get
        Set(ByVal value As Object)
            VB6ImageList.CheckImageIndex(Collection.ParentControl.Icons, value, Not Collection.ParentControl.ObjectIsInitializing)
            ' The value is stored as given, so the getter returns the same string key or number
            ' that was assigned.
            m_Icon = value
            If TypeOf value Is String Then
                ' If the property is set to a string, use it as the key of a ListImage object
                Me.Object.ImageKey = CStr(value)
            Else
                ' .NET image indexes are zero-based and VB6 ones start at 1. Icon 1 becomes
                ' ImageIndex 0, and Icon 0 becomes -1, which shows no image.
                Me.Object.ImageIndex = CInt(value) - 1 ' Offset index by 1
            End If
        End Set
    End Property

    Public Property SmallIcon As Object
        Get
            Return m_SmallIcon
        End Get
        Set(ByVal value As Object)
            ' Unlike Icon, the index or key is checked against the SmallIcons image list.
            VB6ImageList.CheckImageIndex(Collection.ParentControl.SmallIcons, value, Not Collection.ParentControl.ObjectIsInitializing)
            m_SmallIcon = value
            If TypeOf value Is String Then
                ' If the property is set to a string, use it as the key of a ListImage object
                Me.Object.ImageKey = CStr(value)
            Else
                Me.Object.ImageIndex = CInt(value) - 1 ' Offset index by 1
            End If
        End Set
    End Property

    Default Public Property [SubItems](index As Short) As String
        Get
            ' The valid range is 1 to ColumnHeaders.Count - 1. .NET SubItems(0) holds the item's
            ' own text, so VB6 and .NET sub-item indexes match without an offset.
            If index <= 0 OrElse index >= Collection.ParentControl.ColumnHeaders.Count Then
                InvalidPropertyValue(Nothing)
            End If
            ' A sub-item inside the column range that was never filled reads as an empty string.
            If index >= Me.Object.SubItems.Count Then Return ""
            Return Me.Object.SubItems(index).Text
        End Get
        Set(value As String)
            value = FixNullString(value)
            If index <= 0 OrElse index >= Collection.ParentControl.ColumnHeaders.Count Then
                InvalidPropertyValue(Nothing)
            ElseIf Me.Object.SubItems.Count <= index Then
                ' Add empty columns if necessary
                For i = Me.Object.SubItems.Count To index - 1
                    ListSubItems.Add(-1, Nothing, Nothing, Nothing, Nothing)
                Next
                ListSubItems.Add(-1, Nothing, value, Nothing, Nothing)
            Else
                Me.Object.SubItems(index).Text = value
            End If
        End Set
    End Property

    Public ReadOnly Property ListSubItems As VB6ListSubItems
        Get
            ' Recreates the collection if it is Nothing, so callers always get an instance.
            If m_ListSubItems Is Nothing Then m_ListSubItems = New VB6ListSubItems(Me)
            Return m_ListSubItems
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.ListView_Ghosted)>
    <Obsolete("The Ghosted property isn't supported. It always returns False. Assigning True to it throws an exception.")>
    Public Property Ghosted As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                UnsupportedMember(Me, "The Ghosted property isn't supported. It always returns False. Assigning True to it throws an exception.")
            End If
        End Set
    End Property

    Public Sub EnsureVisible()
        Me.Object.EnsureVisible()
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.TreeView_CreateDragImage)>
    <Obsolete("The CreateDrawImage method isn't supported. Invoking this method throws an exception.")>
    Public Function CreateDragImage() As Image
        UnsupportedMember(Me, "The CreateDrawImage method isn't supported. Invoking this method throws an exception.")
        Return Nothing
    End Function

    Public Shared Shadows Widening Operator CType(ByVal var As VB6Variant) As VB6ListItem
        Return VB6Variant.ConvertToType(Of VB6ListItem)(var)
    End Operator

    Public Shared Shadows Widening Operator CType(ByVal obj As VB6ListItem) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class

''' <summary>
''' Represents a collection of <see cref="VB6ListSubItem">VB6ListSubItem</see> objects. This class emulates a VB6 ListSubItems collection.
''' </summary>
<VB6Object("MSComctlLib.ListSubItems", DefaultMember:="Item")>
Public Class VB6ListSubItems
    Inherits VB6ControlItemCollectionBase(Of VB6ListItem, VB6ListSubItem, ListViewItem.ListViewSubItemCollection, ListViewItem.ListViewSubItem)

    ''' <summary>
    ''' Wraps the parent item's .NET SubItems, whose entry 0 is the item's own text.
    ''' </summary>
    Friend Sub New(ByVal control As VB6ListItem)
        MyBase.New(control, control.Object.SubItems)
    End Sub

    Public Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing,
            Optional ByVal [text] As String = Nothing, Optional reportIcon As Object = Nothing,
            Optional ByVal tooltipText As String = Nothing) As VB6ListSubItem
        OnAddItem(index, key)
        ' A non-Nothing report icon is rejected before anything is inserted.
        If reportIcon IsNot Nothing Then
            UnsupportedMember(Me, "The ReportIcon property isn't supported")
        End If
        Dim item = New ListViewItem.ListViewSubItem()
        If index = -1 Then
            Collection.Add(item)
        Else
            Collection.Insert(index, item)
        End If

        ' Text is set after insertion, so the sort check in the Text setter sees this sub-item's
        ' Index.
        Dim listSubItem = New VB6ListSubItem(item, Me)
        If [text] IsNot Nothing Then listSubItem.Text = [text]
        If key IsNot Nothing Then listSubItem.Key = key
        UpdateTables(index, item, listSubItem)
        Return listSubItem
    End Function

    Public Shared Shadows Widening Operator CType(ByVal var As VB6Variant) As VB6ListSubItems
        Return VB6Variant.ConvertToType(Of VB6ListSubItems)(var)
    End Operator

    Public Shared Shadows Widening Operator CType(ByVal obj As VB6ListSubItems) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
End Class

''' <summary>
''' Represents a sub item in a <see cref="VB6ListView">VB6ListView</see> or <see cref="VB6TreeView">VB6TreeView</see> control. This class emulates the VB6 MSComctlLib.ListSubItem class.
''' </summary>
<VB6Object("MSComctlLib.ListSubItem", DefaultMember:="Text")>
Public Class VB6ListSubItem
    Inherits VB6ControlItemBase(Of VB6ListSubItems, ListViewItem.ListViewSubItem)

    Private m_Key As String = ""

    Friend Sub New(ByVal item As ListViewItem.ListViewSubItem, collection As VB6ListSubItems)
        MyBase.New(item, collection)
    End Sub

    Public Overrides Property Key As String
        Get
            Return m_Key
        End Get
        Set(ByVal value As String)
            m_Key = Collection.ChangeItemKey(Me, value)
        End Set
    End Property

    Public Overrides ReadOnly Property Index As Short
        Get
            Return Collection.GetItemIndex(Me)
        End Get
    End Property

    Public Property [Text] As String
        Get
            Return Me.Object.Text
        End Get
        Set(value As String)
            Me.Object.Text = FixNullString(value)
            ' Reorder item in .NET ListView control
            Dim listControl = Collection.ParentControl.Collection.ParentControl
            ' Re-sorts only when this sub-item's column is the sort column. SortKey n matches
            ' sub-item index n, and 0 is the item text.
            If listControl.Sorted AndAlso listControl.SortKey = Index Then
                listControl.SetSortingOrder()
            End If
        End Set
    End Property

    Public Property Tag As Object
        Get
            Return Me.Object.Tag
        End Get
        Set(ByVal value As Object)
            Me.Object.Tag = value
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.ListSubItem_ToolTipText)>
    <Obsolete("The ToolTipText property isn't supported and always returns an empty string. Assigning a non-empty string to it throws an exception.")>
    Public Property ToolTipText As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                UnsupportedMember(Me, "The ToolTipText property isn't supported and always returns an empty string. Assigning a non-empty string to it throws an exception.")
            End If
        End Set
    End Property

    Public Property Bold As Boolean
        Get
            Return GetFont().Bold
        End Get
        Set(ByVal value As Boolean)
            If value = Bold Then Return

            Dim oldfont = GetFont()
            If value Then
                Me.Object.Font = New Font(oldfont, oldfont.Style Or FontStyle.Bold)
            Else
                Me.Object.Font = New Font(oldfont, oldfont.Style And Not FontStyle.Bold)
            End If
        End Set
    End Property

    Private Function GetFont() As Font
        Dim font As Font = Me.Object.Font
        If font Is Nothing Then
            font = Me.Object.Font
        End If
        Return font
    End Function

    Public Property ForeColor As Color
        Get
            Return Me.Object.ForeColor
        End Get
        Set(ByVal value As Color)
            Me.Object.ForeColor = value
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.ListSubItem_ReportIcon)>
    <Obsolete("The ReportIcon property isn't supported. It always returns the Icon property of the parent VB6ListItem object. Assigning a different, non-Nothing value to it throws an exception.")>
    Public Property ReportIcon As Object
        Get
            Return Collection.ParentControl.Icon
        End Get
        Set(ByVal value As Object)
            ' Nothing or the parent item's own icon is accepted and ignored.
            If value IsNot Nothing AndAlso Not value.Equals(Collection.ParentControl.Icon) Then
                UnsupportedMember(Me, "The ReportIcon property isn't supported. It always returns the Icon property of the parent VB6ListItem object. Assigning a different, non-Nothing value to it throws an exception.")
            End If
        End Set
    End Property

    Public Shared Shadows Widening Operator CType(ByVal var As VB6Variant) As VB6ListSubItem
        Return VB6Variant.ConvertToType(Of VB6ListSubItem)(var)
    End Operator

    Public Shared Shadows Widening Operator CType(ByVal obj As VB6ListSubItem) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

End Class

Namespace Events
'************************************************************************************************************************************
'List Item
'************************************************************************************************************************************
Public Class VB6ListItemEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Handler shape for control arrays; the array index is passed first.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal item As VB6ListItem)

    ''' <summary>
    ''' A negative index means the sender is not part of a control array, so the handler must be a
    ''' VB6ListItemEventHandler. Otherwise it must be an ArrayEventHandler, or DirectCast throws.
    ''' args(0) must be the VB6ListItem.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim item = DirectCast(args(0), VB6ListItem)
        If index < 0 Then
            DirectCast(handler, VB6ListItemEventHandler).Invoke(item)
        Else
            DirectCast(handler, ArrayEventHandler).Invoke(index, item)
        End If
    End Sub

    Public Sub EventHandler(ByVal item As VB6ListItem)
        Me.Interceptor.DispatchEvent(item)
    End Sub

    ''' <summary>
    ''' Raises the event on the given sender.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal item As VB6ListItem)
        DispatchEvent(sender, eventName, item)
    End Sub
End Class
'************************************************************************************************************************************
'Column Header
'************************************************************************************************************************************
Public Class VB6ColumnHeaderEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal header As VB6ColumnHeader)

    ''' <summary>
    ''' Same rule as the list item dispatcher: a negative index selects the plain handler, otherwise
    ''' the array handler. args(0) must be the VB6ColumnHeader.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim item = DirectCast(args(0), VB6ColumnHeader)
        If index < 0 Then
            DirectCast(handler, VB6ColumnHeaderEventHandler).Invoke(item)
        Else
            DirectCast(handler, ArrayEventHandler).Invoke(index, item)
        End If
    End Sub

    Public Sub EventHandler(ByVal header As VB6ColumnHeader)
        Me.Interceptor.DispatchEvent(header)
    End Sub

    ''' <summary>
    ''' Raises the event on the given sender.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal header As VB6ColumnHeader)
        DispatchEvent(sender, eventName, header)
    End Sub
End Class
End Namespace
