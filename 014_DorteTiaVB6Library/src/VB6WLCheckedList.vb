' Wraps the .NET CheckedListBox so code written against a classic checkbox-style list can keep
' using list-style members. Entries are ListBoxItem objects that carry the text and an integer of
' item data, and AddItem, List, ItemData, RemoveItem and ItemDataValues read and write them, with
' NewIndex recording where the last AddItem put its entry. Selected and SelCount read and write
' check states rather than the highlight. While the list is changed from code, IgnoreChangeEvent
' is raised so OnSelectedIndexChanged skips Click, DataChanged and the push to the bound data
' source. Events are raised by name through the dispatchers, and geometry, fonts, help, cursors
' and drag-drop are handed to VB6Utils.
Option Explicit On

Imports System.ComponentModel
Imports System.Text
Imports DorteTia.VB6Library.MSWLess
Imports DorteTia.VB6Library.Events

<ToolboxItem(False)>
<DefaultEvent("Click")>
<VB6Object("MSWLess.WLList***", DefaultMember:="Text", IgnoreMembers:="Style|List|ItemData")>
Public Class VB6WLCheckedList
	Inherits CheckedListBox
	Implements IVB6Control
	Implements IVB6BoundControl
	Implements IVB6DragDropSource
	Implements IClassicDragDrop

	''' <summary>
	''' Each entry in Items is one of these, so the item data stays attached to its text when other
	''' entries are inserted or removed ahead of it.
	''' </summary>
	Private Class ListBoxItem
		Public Value As String
		Public ItemData As Integer
		''' <summary>
		''' The base list draws each entry's ToString, so this makes Value the text that is shown;
		''' after Value is changed the row has to be refreshed before the new text appears.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Value
		End Function
	End Class

#Region "ItemDataValues Property"
	''' <summary>
	''' Keeps the string exactly as it was assigned, including Nothing, whether or not any items
	''' were loaded from it.
	''' </summary>
	Private m_ItemDataValues As String = ""
	<EditorBrowsable(EditorBrowsableState.Advanced)>
	<Browsable(False)>
	<DefaultValue("")>
	Public Property ItemDataValues() As String
		Get
			Return m_ItemDataValues
		End Get
		Set(ByVal Value As String)
			' The field is assigned before the Nothing check, so reading the property back returns
			' what was set even when no items are added.
			m_ItemDataValues = Value
			If Value Is Nothing Then Return
			' The array is read as pairs of text and item data, and each pair is appended after
			' any items already in the list, because nothing is cleared first. For example
			' {"A","1","B","x"} adds A with data 1, then B with data 0, because "x" fails CInt and
			' the swallowed exception leaves the default 0 in place.
			Dim values() As String = Functions.CodeStringToArray(Value)
			For i As Integer = 0 To values.Length - 1 Step 2
				AddItem(values(i), -1)
				Try
					' With an odd count, the last entry has no partner, so values(i + 1) throws,
					' the catch takes it, and that item keeps data 0.
					Me.ItemData(NewIndex) = CInt(values(i + 1))
				Catch ex As Exception
				End Try
			Next i
			' Resets the marker so the bulk load does not leave NewIndex pointing at its last
			' item.
			m_NewIndex = -1
		End Set
	End Property
#End Region

#Region "IVB6Component Members"
	''' <summary>
	''' Shadows the base Name only so the interface member can be bound to it; both directions go
	''' straight to the base control's Name.
	''' </summary>
	Public Shadows Property Name() As String Implements IVB6Component.Name
		Get
			Return MyBase.Name
		End Get
		Set(ByVal Value As String)
			MyBase.Name = Value
		End Set
	End Property
#End Region

#Region "IVB6Control Members"
	''' <summary>
	''' The position of this control within its control array is worked out by VB6Utils each time it
	''' is read; nothing is stored on the control.
	''' </summary>
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property Index() As Short Implements IVB6Component.Index
		Get
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Property Container() As Object Implements IVB6Control.Container
		Get
			Return VB6Utils.GetControlContainer(Me)
		End Get
		Set(ByVal Value As Object)
			VB6Utils.ChangeContainer(Me, Value)
		End Set
	End Property
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	ReadOnly Property Parent() As Object Implements IVB6Component.Parent
		Get
			Return VB6Utils.GetControlParent(Me)
		End Get
	End Property
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property NetObject() As CheckedListBox
		Get
			Return Me
		End Get
	End Property
#End Region

#Region "Appearance Property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property Appearance() As AppearanceConstants
		Get
			' Only Fixed3D reads back as wl3D; both None and FixedSingle read as wlFlat.
			Return If(Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D, AppearanceConstants.wl3D, AppearanceConstants.wlFlat)
		End Get
		Set(ByVal Value As AppearanceConstants)
			' Values other than the two constants are reported through InvalidPropertyValue before
			' the border is set.
			If Value <> AppearanceConstants.wl3D AndAlso Value <> AppearanceConstants.wlFlat Then VB6Errors.InvalidPropertyValue(Nothing)
			Me.BorderStyle = If(Value = AppearanceConstants.wl3D, System.Windows.Forms.BorderStyle.Fixed3D, System.Windows.Forms.BorderStyle.FixedSingle)
		End Set
	End Property
#End Region

#Region "ItemCheck Event"
	''' <summary>
	''' Replaces the base ItemCheck with a handler that gets the index of the row being toggled.
	''' </summary>
	Public Shadows Event ItemCheck As VB6ByrefShortEventHandler
	''' <summary>
	''' True only while this override is running its own SetItemChecked call.
	''' </summary>
	Private ItemCheckHandlerIsRunning As Boolean
	Protected Overrides Sub OnItemCheck(ByVal e As System.Windows.Forms.ItemCheckEventArgs)
		MyBase.OnItemCheck(e)

		'Avoid recursion
		If ItemCheckHandlerIsRunning Then Return
		' SetItemChecked raises ItemCheck again, and that nested call would re-enter this method
		' without the flag.
		ItemCheckHandlerIsRunning = True
		Try
			' Applies the new state before the event is raised, so a handler that reads
			' Selected(e.Index) sees the value the user just chose.
			Me.SetItemChecked(e.Index, e.NewValue = System.Windows.Forms.CheckState.Checked)
			VB6ByrefShortEventDispatcher.Raise(Me, "ItemCheck", CShort(e.Index))
			' Reads the state back after the handlers have run, so a handler that set Selected
			' differently wins when the base applies e.NewValue. An Indeterminate request
			' therefore ends up as Unchecked.
			e.NewValue = Functions.IIF(Me.GetItemChecked(e.Index), System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
		Finally
			ItemCheckHandlerIsRunning = False
		End Try
	End Sub
#End Region

#Region "Object Property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<VB6Annotation(WarningID:=VB6WarningID.Object)>
	<Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
	Public ReadOnly Property [Object]() As Object
		Get
			' Returns the control itself and not any wrapped object.
			Return Me
		End Get
	End Property
#End Region

#Region "Style property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows ReadOnly Property Style() As StyleListConstants
		Get
			' Always reports the checkbox style; there is no setter, so the style cannot be
			' changed.
			Return StyleListConstants.wllCheckbox
		End Get
	End Property
#End Region

#Region "Items property"
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows ReadOnly Property Items() As CheckedListBox.ObjectCollection
		Get
			' Gives the same collection as the base Items, hidden from designer serialization so
			' that items are not written into the designer code.
			Return MyBase.Items
		End Get
	End Property
#End Region

#Region "MultiSelect property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Shadows Property MultiSelect() As VBRUN.MultiSelectConstants
		Get
			' A multi-select mode is kept in m_MultiSelect, as CheckedListBox takes no multi-select
			' SelectionMode; the checks carry the selection (see Selected and SelCount).
			If m_MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone Then Return m_MultiSelect
			' Reached only when no multi-select mode has been stored, which means the original
			' mode is read from the base SelectionMode.
			Select Case MyBase.SelectionMode
				Case Windows.Forms.SelectionMode.None, Windows.Forms.SelectionMode.One
					Return VBRUN.MultiSelectConstants.vbMultiSelectNone
				Case Windows.Forms.SelectionMode.MultiSimple
					Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
				Case Windows.Forms.SelectionMode.MultiExtended
					Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
			End Select
		End Get
		Set(ByVal Value As VBRUN.MultiSelectConstants)
			Select Case Value
				' Every accepted mode leaves the base at SelectionMode.One, so the mode given only
				' changes what the getter reports afterwards.
				Case VBRUN.MultiSelectConstants.vbMultiSelectNone : MyBase.SelectionMode = Windows.Forms.SelectionMode.One
				Case VBRUN.MultiSelectConstants.vbMultiSelectSimple : MyBase.SelectionMode = Windows.Forms.SelectionMode.One
				Case VBRUN.MultiSelectConstants.vbMultiSelectExtended : MyBase.SelectionMode = Windows.Forms.SelectionMode.One
				' Anything outside the three constants is reported through InvalidPropertyValue,
				' and the value is stored below in the same way as a valid one.
				Case Else : VB6Errors.InvalidPropertyValue(Nothing)
			End Select
			m_MultiSelect = Value
		End Set
	End Property
	Private m_MultiSelect As VBRUN.MultiSelectConstants = VBRUN.MultiSelectConstants.vbMultiSelectNone
#End Region

#Region "Selected property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Default Public Shadows Property Selected(ByVal index As Integer) As Boolean
		Get
			Return MyBase.GetItemChecked(index)
		End Get
		Set(ByVal Value As Boolean)
			MyBase.SetItemChecked(index, Value)
		End Set
	End Property
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public ReadOnly Property SelCount() As Integer
		Get
			' Counts the rows that are checked, not the rows that are highlighted.
			Return MyBase.CheckedItems.Count
		End Get
	End Property
#End Region

#Region "ListCount property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	ReadOnly Property ListCount() As Integer
		Get
			' Includes every entry, checked or not.
			Return MyBase.Items.Count
		End Get
	End Property
#End Region

#Region "ListIndex property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Shadows Property ListIndex() As Integer
		Get
			' The highlighted row and not a checked one; -1 when nothing is highlighted.
			Return MyBase.SelectedIndex
		End Get
		Set(ByVal Value As Integer)
			MyBase.SelectedIndex = Value
		End Set
	End Property
#End Region

#Region "List property"
	Property List(ByVal index As Short) As String
		Get
			' Reading outside the range gives "" instead of raising.
			If index >= 0 AndAlso index < MyBase.Items.Count Then
				Return DirectCast(MyBase.Items(index), ListBoxItem).Value
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			Try
				' Appending or renaming must not fire Click or mark the data as changed, so the
				' selection handler is told to ignore the change until the Finally block.
				Me.IgnoreChangeEvent = True
				' Writing one past the end appends, which lets code fill the list with consecutive
				' writes to List(ListCount).
				If index = ListCount Then
					AddItem(Value, -1)
				ElseIf index >= 0 AndAlso index < MyBase.Items.Count Then
					DirectCast(MyBase.Items(index), ListBoxItem).Value = Value
					' Value is changed on the item object, which the base list does not notice, so
					' the row is redrawn to show the new text.
					MyBase.RefreshItem(index)
				Else
					' An index of -1 is silently ignored; any other out-of-range index is
					' reported.
					If index <> -1 Then VB6Errors.InvalidPropertyArrayIndex(Nothing)
				End If
			Finally
				Me.IgnoreChangeEvent = False
			End Try
		End Set
	End Property
#End Region

#Region "Clear method"
	''' <summary>
	''' Empties the list without raising Click or DataChanged for the lost selection, and clears
	''' NewIndex because no added item remains.
	''' </summary>
	Public Overloads Sub Clear()
		Me.IgnoreChangeEvent = True
		Items.Clear()
		m_NewIndex = -1
		Me.IgnoreChangeEvent = False
	End Sub
#End Region

#Region "AddItem method"
	''' <summary>
	''' A negative index appends at the end; any other index inserts there and shifts later items
	''' down by one, with their item data.
	''' </summary>
	Public Overloads Sub AddItem(ByVal item As String, Optional ByVal index As Short = -1)
		Dim objItem As New ListBoxItem
		' The text is passed through FixNullString before it is stored, so an entry whose text was
		' given as Nothing keeps whatever that returns.
		objItem.Value = Functions.FixNullString(item)
		Try
			Me.IgnoreChangeEvent = True
			If index < 0 Then
				' The position returned by Add is folded into the signed 16-bit range that
				' NewIndex holds. For example 5 stays 5, while 40000 gives 40000 Mod 65536 =
				' 40000, which is above 32767 and becomes -25536.
				Dim i As Integer = MyBase.Items.Add(objItem) Mod 65536
				If i > 32767 Then i -= 65536
				m_NewIndex = CShort(i)
			Else
				MyBase.Items.Insert(index, objItem)
				' An insert reports the index it was given, because that is where the item now
				' sits.
				m_NewIndex = index
			End If
		Finally
			Me.IgnoreChangeEvent = False
		End Try
	End Sub
#End Region

#Region "RemoveItem method"
	Public Overloads Sub RemoveItem(ByVal index As Short)
		Try
			Me.IgnoreChangeEvent = True
			' Later items move up by one. An index out of range is passed to RemoveAt, and the
			' Finally still clears the ignore flag.
			MyBase.Items.RemoveAt(index)
		Finally
			Me.IgnoreChangeEvent = False
		End Try
		' After a removal the previous NewIndex may point at a different item, so it is cleared.
		m_NewIndex = -1
	End Sub
#End Region

#Region "NewIndex Property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	ReadOnly Property NewIndex() As Short
		Get
			Return m_NewIndex
		End Get
	End Property
	''' <summary>
	''' Shared by AddItem, RemoveItem, Clear and the List setter; OnSelectedIndexChanged checks it.
	''' </summary>
	Private IgnoreChangeEvent As Boolean
	''' <summary>
	''' -1 means no item has been added since the last clear, removal or bulk load.
	''' </summary>
	Private m_NewIndex As Short = -1
#End Region

#Region "ItemData Property"
	Property ItemData(ByVal index As Short) As Integer
		Get
			' Expects the entry to be a ListBoxItem, as AddItem and List create; an object added
			' straight to Items fails the cast. There is no range check here, unlike the List
			' getter.
			Return DirectCast(MyBase.Items(index), ListBoxItem).ItemData
		End Get
		Set(ByVal Value As Integer)
			DirectCast(MyBase.Items(index), ListBoxItem).ItemData = Value
		End Set
	End Property
#End Region

#Region "Scroll Event"
	Public Event Scroll As VB6EventHandler
	''' <summary>
	''' After the default handling of the two message numbers listed below, checks whether the first
	''' visible row moved so that Scroll can be raised.
	''' </summary>
	Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.DefWndProc(m)
		If (m.Msg = 32 OrElse m.Msg = 522) Then
			CheckScroll()
		End If
	End Sub
	''' <summary>
	''' The order matters: the base first, then the skip for changes made from code, then the
	''' changed flag, Click, a scroll check for when moving the selection scrolled the list, and
	''' last the write to the bound source.
	''' </summary>
	Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
		MyBase.OnSelectedIndexChanged(e)
		If IgnoreChangeEvent Then Return
		DataChanged = True
		VB6EventDispatcher.Raise(Me, "Click")
		CheckScroll()
		' Only a bound control writes back; an unbound list just raises its events.
		If Not Me.RealDataSource Is Nothing Then Me.RealDataSource.UpdateDataSource(Me)
	End Sub
	''' <summary>
	''' Starts at 0, matching an unscrolled list, so Scroll fires only on a real move.
	''' </summary>
	Private SaveTopIndex As Integer = 0
	Private Sub CheckScroll()
		' Raises Scroll once for each change of the first visible row, however it came about, and
		' records the new row so a repeat check stays quiet.
		If Me.SaveTopIndex <> MyBase.TopIndex Then
			Me.SaveTopIndex = MyBase.TopIndex
			VB6EventDispatcher.Raise(Me, "Scroll")
		End If
	End Sub
#End Region

#Region "Columns Property"
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property Columns() As Short
		Get
			' A single-column list reports 0 columns.
			If Not MyBase.MultiColumn Then Return 0
			' Worked out from the current width. For example a client width of 300 with
			' ColumnWidth 100 gives 3, so a later resize changes the value read back.
			Return CShort(MyBase.ClientRectangle.Width \ MyBase.ColumnWidth)
		End Get
		Set(ByVal Value As Short)
			If Value = 0 Then
				MyBase.MultiColumn = False
			Else
				MyBase.MultiColumn = True
				' Divides the current width evenly, e.g. 300 wide with 4 columns gives ColumnWidth
				' 75; Math.Max keeps it at least 1 when the number exceeds the width, e.g. 2 wide
				' with 5 columns would give 0.
				MyBase.ColumnWidth = Math.Max(1, MyBase.ClientRectangle.Width \ Value)
			End If
		End Set
	End Property
#End Region

#Region "Validate Event"
	Public Shadows Event Validate As VB6CancelEventHandler
	Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
		MyBase.OnValidating(e)
		' The base handler runs first, then VB6Utils raises Validate with the same arguments, so a
		' handler that cancels there cancels the .NET validation too.
		VB6Utils.DispatchValidate(Me, e)
	End Sub
#End Region

#Region "Left, Top, Width, Height Properties"
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property Left() As Single
		Get
			' The four position properties convert between the units of the form and pixels
			' through VB6Utils, passing it flags for width and height, while the base stores
			' pixels.
			Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
		End Get
		Set(ByVal Value As Single)
			MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
		End Set
	End Property
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property Top() As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
		End Get
		Set(ByVal Value As Single)
			MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
		End Set
	End Property
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Shadows Property Width() As Single
		Get
			Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
		End Get
		Set(ByVal Value As Single)
			MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
		End Set
	End Property
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property Height() As Single
		Get
			Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
		End Get
		Set(ByVal Value As Single)
			MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
		End Set
	End Property
	''' <summary>
	''' Single.MinValue marks an argument that was left out, so that argument keeps its current
	''' value; left is always required.
	''' </summary>
	Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
		' The current values are read in converted units and then converted back with the new
		' ones, so all four edges are applied together in one SetBounds.
		If top = Single.MinValue Then top = Me.Top
		If width = Single.MinValue Then width = Me.Width
		If height = Single.MinValue Then height = Me.Height
		MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
	End Sub
#End Region

#Region "ZOrder method"
	Public Sub ZOrder(Optional ByVal position As Integer = 0)
		VB6Utils.ZOrder(Me, position)
	End Sub
#End Region

#Region "FontName Property"
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property FontName() As String
		Get
			Return MyBase.Font.Name
		End Get
		Set(ByVal Value As String)
			' A new Font is built only when the name really changes, and it keeps the current size
			' and style.
			If Value <> Me.FontName Then
				MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
			End If
		End Set
	End Property
#End Region

#Region "FontSize Property"
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property FontSize() As Single
		Get
			Return MyBase.Font.Size
		End Get
		Set(ByVal Value As Single)
			' As with FontName, the size change builds a new Font with the same name and style,
			' and only when the value differs.
			If Value <> Me.FontSize Then
				MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
			End If
		End Set
	End Property
#End Region

#Region "FontBold, FontItalic, FontStrikethru, FontUnderline Properties"
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property FontBold() As Boolean
		Get
			Return Font.Bold
		End Get
		Set(ByVal Value As Boolean)
			' The style flags are turned on or off one at a time through VB6Utils; reading them
			' goes straight to the current Font.
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
		End Set
	End Property
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property FontItalic() As Boolean
		Get
			Return Font.Italic
		End Get
		Set(ByVal Value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
		End Set
	End Property
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property FontStrikethru() As Boolean
		Get
			Return Font.Strikeout
		End Get
		Set(ByVal Value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
		End Set
	End Property
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property FontUnderline() As Boolean
		Get
			Return Font.Underline
		End Get
		Set(ByVal Value As Boolean)
			VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
		End Set
	End Property
#End Region

#Region "Click event"
	''' <summary>
	''' Raised by name from OnSelectedIndexChanged, and not from a mouse click handler.
	''' </summary>
	Public Shadows Event Click As VB6EventHandler
#End Region

#Region "DblClick event"
	Public Shadows Event DblClick As VB6EventHandler
	''' <summary>
	''' Base handling first, then the DblClick event by name.
	''' </summary>
	Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseDoubleClick(e)
		VB6EventDispatcher.Raise(Me, "DblClick")
	End Sub
#End Region

#Region "MouseDown event"
	Public Shadows Event MouseDown As VB6MouseEventHandler
	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseDown(e)
		' The three mouse events convert the .NET arguments in DispatchMouseEvent after the base
		' has run.
		VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
	End Sub
#End Region

#Region "MouseUp event"
	Public Shadows Event MouseUp As VB6MouseEventHandler
	Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseUp(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
	End Sub
#End Region

#Region "MouseMove event"
	Public Shadows Event MouseMove As VB6MouseEventHandler
	Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseMove(e)
		VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
	End Sub
#End Region

#Region "MousePointer, MouseIcon Properties"
	Private m_MousePointer As MousePointerConstants = MousePointerConstants.wlDefault
	<Browsable(False)>
	<DefaultValue(GetType(MousePointerConstants), "0")>
	Public Shadows Property MousePointer() As MousePointerConstants
		Get
			Return m_MousePointer
		End Get
		Set(ByVal Value As MousePointerConstants)
			' The cursor depends on both the pointer and the icon, so each setter passes the other
			' property's current value and stores its own value only after the cursor has been
			' updated.
			VB6Utils.SetMouseCursor(Value, Me.MouseIcon, MyBase.Cursor)
			m_MousePointer = Value
		End Set
	End Property

	Private m_MouseIcon As Drawing.Icon
	<Browsable(False)>
	<DefaultValue(GetType(Drawing.Icon), Nothing)>
	<VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
	Public Shadows Property MouseIcon() As Drawing.Icon
		Get
			Return m_MouseIcon
		End Get
		Set(ByVal Value As Drawing.Icon)
			VB6Utils.SetMouseCursor(Me.MousePointer, Value, MyBase.Cursor)
			m_MouseIcon = Value
		End Set
	End Property
#End Region

#Region "ToolTipText Property"
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public Shadows Property ToolTipText() As String
		Get
			' The tooltip text is kept by VB6Utils rather than in a field of the control.
			Return VB6Utils.GetTooltip(Me)
		End Get
		Set(ByVal Value As String)
			VB6Utils.SetTooltip(Me, Value)
		End Set
	End Property
#End Region

#Region "KeyDown, KeyUp, KeyPress Events"
	Public Shadows Event KeyDown As VB6KeyEventHandler
	Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyDown(e)
		' Key events are raised after the base handling, through the VB6Utils dispatchers.
		VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
	End Sub
	Public Shadows Event KeyUp As VB6KeyEventHandler
	Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
		MyBase.OnKeyUp(e)
		VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
	End Sub
	Public Shadows Event KeyPress As VB6KeyPressEventHandler
	Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
		MyBase.OnKeyPress(e)
		VB6Utils.DispatchKeyPressEvent(Me, e)
	End Sub
#End Region

#Region "SetFocus Method, GotFocus/LostFocus Events"
	Public Sub SetFocus()
		' Focus is asked for, and its result is not returned.
		Me.Focus()
	End Sub
	Public Shadows Event GotFocus As VB6EventHandler
	Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
		MyBase.OnGotFocus(e)
		VB6EventDispatcher.Raise(Me, "GotFocus")
	End Sub
	Public Shadows Event LostFocus As VB6EventHandler
	Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
		MyBase.OnLostFocus(e)
		VB6EventDispatcher.Raise(Me, "LostFocus")
	End Sub
#End Region

#Region "RightToLeft Property (VB6 BiDi Mode)"
	<Category("Appearance")>
	<DefaultValue(False)>
	<Localizable(True)>
	<Browsable(True)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
	Public Shadows Property RightToLeft() As Boolean
		Get
			Return VB6Utils.GetRightToLeft(Me)
		End Get
		Set(ByVal Value As Boolean)
			' The right-to-left setting is read and written through VB6Utils instead of the base
			' RightToLeft enumeration.
			VB6Utils.SetRightToLeft(Me, Value)
		End Set
	End Property
#End Region

#Region "DataBindings Property"
	<Browsable(False)>
	<VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
	<Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
	Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
		Get
			' Always Nothing.
			Return Nothing
		End Get
	End Property
#End Region

#Region "DataChanged Property"
	''' <summary>
	''' Set to True by a selection change made by the user in OnSelectedIndexChanged; nothing in
	''' this class clears it.
	''' </summary>
	Private m_DataChanged As Boolean = False
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
		Get
			Return m_DataChanged
		End Get
		Set(ByVal Value As Boolean)
			m_DataChanged = Value
		End Set
	End Property
#End Region

#Region "DataField Property"
	Private m_DataField As String = ""
	<DefaultValue("")>
	<Category("Data")>
	Public Property DataField() As String Implements IVB6BoundControl.DataField
		Get
			Return m_DataField
		End Get
		Set(ByVal Value As String)
			' The name is normalized with FixNullString0 and then registered through SetDataField.
			m_DataField = VB6Support.FixNullString0(Value)
			VB6Utils.SetDataField(Me)
		End Set
	End Property
#End Region

#Region "DataFormat Property"
	Private m_DataFormat As VB6StdDataFormat
	<Browsable(False)>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
		Get
			' Made the first time it is read, so the getter never returns Nothing unless Nothing
			' was assigned.
			If m_DataFormat Is Nothing Then
				m_DataFormat = New VB6StdDataFormat()
			End If
			Return m_DataFormat
		End Get
		Set(ByVal Value As VB6StdDataFormat)
			m_DataFormat = Value
		End Set
	End Property
#End Region

#Region "DataMember Property"
	Private m_DataMember As String = ""
	<Category("Data")>
	<DefaultValue("")>
	Public Property DataMember() As String Implements IVB6BoundControl.DataMember
		Get
			Return m_DataMember
		End Get
		Set(ByVal Value As String)
			m_DataMember = VB6Support.FixNullString0(Value)
			' The field is assigned first because SetRealDataSource reads the current DataSource
			' and DataMember; the setter for DataSource follows the same order.
			VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
		End Set
	End Property
#End Region

#Region "DataSource Property"
	Private m_DataSource As Object = Nothing
	<Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))>
	<TypeConverter(GetType(DataSourceConverter))>
	<DefaultValue(GetType(Object), Nothing)>
	<Category("Data")>
	Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
		Get
			Return m_DataSource
		End Get
		Set(ByVal Value As Object)
			m_DataSource = Value
			VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
		End Set
	End Property
#End Region

#Region "DataFormatValues Property"
	Private m_DataFormatValues As String = ""
	<DefaultValue("")>
	<Browsable(False)>
	Public Property DataFormatValues() As String
		Get
			Return m_DataFormatValues
		End Get
		Set(ByVal Value As String)
			' Stores whatever SetDataFormatValues returns, which may differ from the string that
			' was given.
			m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
		End Set
	End Property
#End Region

#Region "IVB6BoundControl Members"
	Private m_RealDataSource As IVB6DataSource = Nothing

	'The data bound to this control
	Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
		Get
			' Set through the interface by VB6Utils.SetRealDataSource; when it is Nothing, a
			' selection change is not written back anywhere.
			Return m_RealDataSource
		End Get
		Set(ByVal Value As IVB6DataSource)
			m_RealDataSource = Value
		End Set
	End Property

	'The current content of the control
	Private Property IVB6BoundControl_BoundValue() As Object Implements IVB6BoundControl.BoundValue
		Get
			' The bound value is the Text of the control, and incoming values are converted to
			' String before they are assigned.
			Return Me.Text
		End Get
		Set(ByVal Value As Object)
			Me.Text = VB6Utils.ValueToBoundProperty(Of String)(Value)
		End Set
	End Property
#End Region

#Region "HelpContextID Property"
	Private m_HelpContextID As Integer
	<DefaultValue(0)>
	<Category("Help")>
	<Localizable(True)>
	Public Shadows Property HelpContextID As Integer
		Get
			' Only stored here; ShowWhatsThis and OnHelpRequested pass it to VB6Utils together
			' with WhatsThisHelpID.
			Return m_HelpContextID
		End Get
		Set(ByVal Value As Integer)
			m_HelpContextID = Value
		End Set
	End Property
#End Region

#Region "WhatsThisHelpID property"
	Private m_WhatsThisHelpID As Integer
	<DefaultValue(0)>
	<Category("Help")>
	<Localizable(True)>
	Public Shadows Property WhatsThisHelpID As Integer
		Get
			Return m_WhatsThisHelpID
		End Get
		Set(ByVal Value As Integer)
			m_WhatsThisHelpID = Value
		End Set
	End Property

	Public Sub ShowWhatsThis()
		VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, Me.WhatsThisHelpID)
	End Sub

	Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
		' The base help handling runs only when ShowHelp returns False.
		If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, Me.WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
	End Sub
#End Region

#Region "OLEDragMode Property"
	Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
	<DefaultValue(GetType(VBRUN.OLEDragConstants), "0")>
	<Category("Behavior")>
	<Localizable(True)>
	Public Shadows Property OLEDragMode() As VBRUN.OLEDragConstants
		Get
			Return m_OLEDragMode
		End Get
		Set(value As VBRUN.OLEDragConstants)
			' The setter does not assign m_OLEDragMode itself; it passes the field, the value and
			' the MouseMove handler to SetOLEDragMode.
			VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Control_MouseMove)
		End Set
	End Property
#End Region

#Region "OLEStartDrag Event"
	Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
#End Region

#Region "OLECompleteDrag Event"
	Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
#End Region

#Region "OLEDragOver Event"
	Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
#End Region

#Region "OLEGiveFeedback Event"
	Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
#End Region

#Region "OLEDragDrop Event"
	Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
#End Region

#Region "OLESetData Event"
	Public Shadows Event OLESetData As VB6OLESetDataEventHandler
#End Region

#Region "OLEDrag Method"
	''' <summary>
	''' Begins a drag through VB6Utils with no data object passed.
	''' </summary>
	Public Shadows Sub OLEDrag()
		VB6Utils.StartOLEDragDrop(Me, Nothing)
	End Sub
#End Region

#Region "OLEDropMode Property"
	Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
	<DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
	<Category("Behavior")>
	<Localizable(True)>
	Public Shadows Property OLEDropMode() As VBRUN.OLEDropConstants
		Get
			Return m_OLEDropMode
		End Get
		Set(value As VBRUN.OLEDropConstants)
			m_OLEDropMode = value
			' Any drop mode other than none turns on AllowDrop, so the drag handlers below are
			' called at all.
			Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
		End Set
	End Property
#End Region

#Region "Drop support handlers and logic"
	Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
		MyBase.OnDragEnter(e)
		ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
	End Sub
	Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
		MyBase.OnDragOver(e)
		ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
	End Sub
	Protected Overrides Sub OnDragLeave(e As EventArgs)
		MyBase.OnDragLeave(e)
		'we cannot do much here... simulate an event with no data
		Dim dummy As New System.Windows.Forms.DragEventArgs(Nothing, 0,
								0, 0, System.Windows.Forms.DragDropEffects.All, System.Windows.Forms.DragDropEffects.All)
		ProcessDragOver(dummy, VBRUN.DragOverConstants.vbLeave)
	End Sub
	Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
		MyBase.OnDragDrop(e)
		ProcessDragDrop(e)
	End Sub

	Private Sub ProcessDragOver(e As System.Windows.Forms.DragEventArgs, state As VBRUN.DragOverConstants)
		VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
	End Sub

	Private Sub ProcessDragDrop(e As System.Windows.Forms.DragEventArgs)
		VB6Utils.DispatchOLEDragDropEvent(Me, e)
	End Sub
#End Region

#Region "OLEDrag mechanism"
	Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		VB6Utils.CheckAutomaticOLEDrag(Me, Me.OLEDragMode, e)
	End Sub

	''' <summary>
	''' Puts the text of the highlighted rows on the data object, one line per row, or just the
	''' single selected row without a line break. With nothing highlighted, the method returns
	''' before any data or effects are set, so the caller's values stay as they were.
	''' </summary>
	Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
		Dim sb As New StringBuilder
		If Me.SelectedIndices.Count > 0 Then
			For Each idx As Short In Me.SelectedIndices
				sb.AppendLine(Me.List(idx))
			Next idx
		ElseIf MyBase.SelectedIndex >= 0 Then
			sb.Append(Me.List(CShort(MyBase.SelectedIndex)))
		End If
		If sb.Length = 0 Then Return

		' The text is stored under format 1, and the allowed effects are then set to 3.
		data.SetData(sb.ToString(), 1)
		effects = 3
	End Sub

	Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
		' Always reports 3, whatever the drop target is doing.
		effects = 3
	End Sub

	Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
		'Nothing to do
	End Sub

#End Region

#Region "DragIcon, DragMode Properties"
	<DefaultValue(GetType(Drawing.Icon), Nothing)>
	<Category("DragDrop")>
	<VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
	Public Property DragIcon() As Drawing.Bitmap Implements IClassicDragDrop.DragIcon
		Get
			Return m_DragIcon
		End Get
		Set(ByVal Value As Drawing.Bitmap)
			m_DragIcon = Value
		End Set
	End Property
	Private m_DragIcon As Drawing.Bitmap = Nothing

	<DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
	<Category("DragDrop")>
	Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
		Get
			Return m_DragMode
		End Get
		Set(value As VBRUN.DragModeConstants)
			' Same pattern as OLEDragMode: the field and the handler for automatic dragging are
			' passed to SetDragMode, which decides what changes.
			VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
		End Set
	End Property
	Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
#End Region

#Region "Drag events, methods and support logic"
	Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
		' The drag action is passed on as its integer value.
		VB6Utils.StartDragDrop(Me, CInt(action))
	End Sub

	Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
	Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

	Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		' Called on mouse moves once SetDragMode has attached it, and passes no extra argument to
		' CheckAutomaticDrag.
		VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
	End Sub
#End Region

#Region "VB6Variant conversions"
	''' <summary>
	''' Both conversions go through the generic helpers on VB6Variant, so the control can be stored
	''' in a variant and read back as this type.
	''' </summary>
	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WLCheckedList
		Return VB6Variant.ConvertToType(Of VB6WLCheckedList)(var)
	End Operator

	Public Shared Widening Operator CType(ByVal obj As VB6WLCheckedList) As VB6Variant
		Return VB6Variant.ConvertFromType(Of VB6WLCheckedList)(obj)
	End Operator
#End Region

End Class
