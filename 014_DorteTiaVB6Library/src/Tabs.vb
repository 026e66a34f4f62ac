' Exposes a TabControl's pages as a one-based, keyed collection of VB6Tab wrappers, each mapping
' its properties onto one TabPage. When a tab is added, the page is inserted first, then its
' wrapper is built, passed to UpdateTables and has its events registered with the parent strip.
' Removing or clearing tabs unregisters events before the base class drops the items. Tab geometry
' comes from the parent's tab rectangles converted from pixels, and images are given as a
' one-based index or a string key. Both classes convert to and from VB6Variant.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

<VB6Object("MSComctlLib.Tabs", DefaultMember:="Item")>
Public Class VB6Tabs
	Inherits VB6ControlItemCollectionBase(Of VB6TabStrip, VB6Tab, TabControl.TabPageCollection, TabPage)

	Friend Sub New(ByVal control As VB6TabStrip)
		MyBase.New(control, control.TabPages, 1) ' always one-based
	End Sub

	''' <summary>
	''' An index of -1 appends the page. Any other index is one-based and has BaseIndex subtracted,
	''' so index 2 inserts at position 1. UpdateTables still receives the caller's original index.
	''' </summary>
	Public Overloads Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal caption As String = Nothing, Optional ByVal image As Object = 0) As VB6Tab
		OnAddItem(index, key)
		' Refresh image list if anything changed
		ParentControl.ImageList = ParentControl.ImageList
		image = VB6Utils.ConvertImageListIndex(image, True)

		Dim newItem As New TabPage()
		' The saved value is at least 0, so a strip with no selection (-1) is restored to its
		' first tab after the insert.
		Dim saveSelectedIndex As Integer = Math.Max(ParentControl.SelectedIndex, 0)
		If index = -1 Then
			Collection.Add(newItem)
		Else
			Collection.Insert(index - BaseIndex, newItem)
		End If
		' restore the selected tab
		If ParentControl.SelectedIndex <> saveSelectedIndex Then
			' The flag is set only around the programmatic reselection, so the strip's click
			' handling ignores it.
			ParentControl.IgnoreClickEvents = True
			ParentControl.SelectedIndex = saveSelectedIndex
			ParentControl.IgnoreClickEvents = False
		End If

		' create the VB6Tab object
		Dim item As New VB6Tab(newItem, Me)
		' set the properties
		If caption IsNot Nothing Then item.Caption = caption
		If key IsNot Nothing Then item.Key = key
		If image IsNot Nothing Then item.Image = image

		UpdateTables(index, newItem, item)
		ParentControl.RegisterItemEvents(item, True)

		Return item
	End Function

	''' <summary>
	''' Wraps a TabPage without inserting it into the page collection, records it at the end of the
	''' tables (-1) and hooks its events.
	''' </summary>
	Friend Overloads Function Add(ByVal item As TabPage) As VB6Tab
		Dim newItem As New VB6Tab(item, Me)
		UpdateTables(-1, item, newItem)
		ParentControl.RegisterItemEvents(newItem, True)
		Return newItem
	End Function

	Public Overrides Sub Clear()
		' Each wrapper's events are detached while the wrappers are still listed, before the base
		' Clear empties the tables.
		For Each item As VB6Tab In ItemList
			ParentControl.RegisterItemEvents(item, False)
		Next
		MyBase.Clear()
	End Sub

	Public Overrides Sub Remove(ByVal indexOrKey As Object)
		Dim tab As VB6Tab = FindItem(indexOrKey, False)
		' Events are unhooked before removal, and click events are suppressed while the page goes
		' away. The Finally block resets the flag even if the base Remove throws.
		ParentControl.RegisterItemEvents(tab, False)
		Try
			ParentControl.IgnoreClickEvents = True
			MyBase.Remove(indexOrKey)
		Finally
			ParentControl.IgnoreClickEvents = False
		End Try
	End Sub

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Tabs
		Return VB6Variant.ConvertToType(Of VB6Tabs)(var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6Tabs) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Tabs)(obj)
	End Operator

End Class

<VB6Object("MSComctlLib.Tab", DefaultMember:="Caption")>
Public Class VB6Tab
	Inherits VB6ControlItemBase(Of VB6Tabs, TabPage)

	''' <summary>
	''' Holds whatever ChangeItemKey returns, which may differ from the value assigned to Key.
	''' </summary>
	Private m_Key As String = ""

	Friend Sub New(ByVal item As TabPage, ByVal collection As VB6Tabs)
		MyBase.New(item, collection)
		' Intercept Tag property assignment
		item.Tag = VB6Utils.SplitAssignTagProperty(Me, item.Tag)
	End Sub

	Public Overrides Property Key() As String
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

	Public Property Image As Object
		Get
			' A set ImageIndex is reported one-based (0 becomes 1). Otherwise the ImageKey string
			' is returned.
			If [Object].ImageIndex >= 0 Then
				Return [Object].ImageIndex + 1
			Else
				Return [Object].ImageKey
			End If
		End Get
		Set(ByVal value As Object)
			' Validation runs against the parent's image list, with its last argument False while
			' the parent is initializing. A string then becomes the key, and anything else is
			' shifted to zero-based, so 3 sets ImageIndex 2.
			VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, Not Collection.ParentControl.ObjectIsInitializing)
			If TypeOf value Is String Then
				[Object].ImageKey = CStr(value)
			Else
				[Object].ImageIndex = CInt(value) - 1
			End If
		End Set
	End Property

	Public Property ImageKey As String
		Get
			Return [Object].ImageKey
		End Get
		Set(ByVal value As String)
			[Object].ImageKey = value
		End Set
	End Property

	Public Property Left As Single
		Get
			Dim tabCtl As VB6TabStrip = Collection.ParentControl

			' Index is one-based, so the rectangle is fetched at Index - 1. Its pixel offset is
			' converted and added to the strip's own Left.
			Return tabCtl.Left + VB6Utils.FromPixelX(tabCtl, tabCtl.GetTabRect(Index - 1).Left, False)
		End Get
		Set(ByVal value As Single)
			' do nothing, this property is read-only
			VB6Errors.ReadOnlyProperty(Nothing)
		End Set
	End Property

	Public Property Top As Single
		Get
			Dim tabCtl As VB6TabStrip = Collection.ParentControl

			Return tabCtl.Top + VB6Utils.FromPixelY(tabCtl, tabCtl.GetTabRect(Index - 1).Top, False, False)
		End Get
		Set(ByVal value As Single)
			' do nothing, this property is read-only
			VB6Errors.ReadOnlyProperty(Nothing)
		End Set
	End Property

	Public Property Width As Single
		Get
			Dim tabCtl As VB6TabStrip = Collection.ParentControl
			' The width includes horizontal padding on both sides, Padding.X * 2, before the pixel
			' conversion.
			Return VB6Utils.FromPixelX(tabCtl, tabCtl.GetTabRect(Index - 1).Width + tabCtl.Padding.X * 2, False)
		End Get
		Set(ByVal value As Single)
			' do nothing, this property is read-only
			VB6Errors.ReadOnlyProperty(Nothing)
		End Set
	End Property

	Public Property Height As Single
		Get
			Dim tabCtl As VB6TabStrip = Collection.ParentControl
			Return VB6Utils.FromPixelY(tabCtl, tabCtl.GetTabRect(Index - 1).Height + tabCtl.Padding.Y * 2, True, False)
		End Get
		Set(ByVal value As Single)
			' do nothing, this property is read-only
			VB6Errors.ReadOnlyProperty(Nothing)
		End Set
	End Property

	Public Property Selected As Boolean
		Get
			' Compares by reference with the parent's SelectedItem. Assigning False leaves the
			' selection unchanged.
			Return Me Is Collection.ParentControl.SelectedItem
		End Get
		Set(ByVal value As Boolean)
			If value Then Collection.ParentControl.SelectedItem = Me
		End Set
	End Property

	Public Property Caption As String
		Get
			Return [Object].Text
		End Get
		Set(ByVal value As String)
			value = VB6Support.FixNullString0(value)
			' Ampersand filtering is skipped while the parent is initializing, so those captions
			' are stored as given.
			If Not Collection.ParentControl.ObjectIsInitializing Then value = Functions.FilterAmpersands(value)
			[Object].Text = value
		End Set
	End Property

	Public Property Tag As Object
		Get
			Return [Object].Tag
		End Get
		Set(ByVal value As Object)
			[Object].Tag = value
		End Set
	End Property

	Public Property ToolTipText As String
		Get
			Return [Object].ToolTipText
		End Get
		Set(ByVal value As String)
			[Object].ToolTipText = value
		End Set
	End Property

	<Obsolete("The HighLighted property isn't supported. It always returns False, assigning True to it throws an exception."),
	VB6Annotation(WarningID:=VB6WarningID.TabStrip_HighLighted)>
	Public Property HighLighted As Boolean
		Get
			Return False
		End Get
		Set(ByVal value As Boolean)
			' we allow to set this property to False
			If value Then VB6Errors.UnsupportedMember(Me, "The HighLighted property isn't supported. It always returns False, assigning True to it throws an exception.")
		End Set
	End Property

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Tab
		Return VB6Variant.ConvertToType(Of VB6Tab)(var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6Tab) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6Tab)(obj)
	End Operator

End Class
