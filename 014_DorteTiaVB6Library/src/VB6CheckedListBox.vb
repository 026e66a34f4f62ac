' Wraps the Windows Forms CheckedListBox in a VB6-style ListBox surface. Each entry is a private
' ListBoxItem that holds display text and an integer ItemData, and List, AddItem, RemoveItem,
' ItemData and ItemDataValues read and write those wrappers by index. The Selected indexer and
' SelCount work on check state rather than on selection. Programmatic edits set IgnoreChangeEvent,
' so OnSelectedIndexChanged does not raise Click, set DataChanged or push to RealDataSource while
' items change. Size and position are converted through VB6Utils, and the mouse, key, focus, help
' and drag overrides call the base handler first and then pass the event on to VB6-style
' dispatchers.
Imports System.Diagnostics.CodeAnalysis
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Text
Imports DorteTia.VB6Library.Events

<VB6Object("VB.ListBox***", DefaultMember:="Text", IgnoreMembers:="Style|List|ItemData")> _
<DefaultEvent("Click")> _
<ToolboxItem(True)> _
Public Class VB6CheckedListBox
   Inherits System.Windows.Forms.CheckedListBox
   Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

<Browsable(False)> _
<EditorBrowsable(EditorBrowsableState.Advanced)> _
<DefaultValue("")> _
Public Property ItemDataValues() As String
   Get
      Return m_ItemDataValues
   End Get
   Set(value As String)
      ' The raw string is kept as given, so the getter returns it unchanged even after later item
      ' edits.
      m_ItemDataValues = value
      If value Is Nothing Then Return
      Dim Values() As String = Functions.CodeStringToArray(value)
      For i As Integer = 0 To Values.Length - 1 Step 2
         AddItem(Values(i))
         Try
            ' NewIndex is the position AddItem just recorded, which keeps each ItemData paired
            ' with the item it follows, even in a sorted list.
            ItemData(NewIndex) = CInt(Values(i + 1))
         Catch ex As Exception
         End Try
      Next
      ' Reset after the bulk load so NewIndex does not report the last item loaded this way.
      m_NewIndex = -1
   End Set
End Property
Private m_ItemDataValues As String = ""
Public Shadows Property Name() As String Implements IVB6Component.Name
   Get
      Return MyBase.Name
   End Get
   Set(value As String)
      MyBase.Name = value
   End Set
End Property
<Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Index As Short Implements IVB6Component.Index
  Get
    Return VB6Utils.GetControlIndex(Me)
  End Get
End Property
<Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Shadows Property Container As Object Implements IVB6Control.Container
  Get
    Return VB6Utils.GetControlContainer(Me)
  End Get
  Set(value As Object)
    VB6Utils.ChangeContainer(Me, value)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
  Get
    Return VB6Utils.GetControlParent(Me)
  End Get
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property NetObject() As CheckedListBox
  Get
    ' Returns the control typed as its base class, so members shadowed here, such as BorderStyle
    ' or Left, resolve to the Windows Forms versions through this reference.
    Return Me
  End Get
End Property
<Category("Appearance")>
<DefaultValue(GetType(VB6AppearanceConstants), "1")> _
<Localizable(True)>
Public Property Appearance As VB6AppearanceConstants
   Get
      Return m_Appearance
   End Get
   Set(value As VB6AppearanceConstants)
      ' Only Flat and ThreeD are accepted. Any other value is reported through
      ' VB6Errors.InvalidPropertyValue.
      If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then VB6Errors.InvalidPropertyValue(Nothing)
      ' The base border is recomputed only on a real change, because it depends on both Appearance
      ' and BorderStyle.
      If m_Appearance <> value Then m_Appearance = value : SetBorderStyle()
   End Set
End Property
Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
<Category("Appearance")>
<Localizable(True)>
<DefaultValue(GetType(VB6BorderStyleConstants), "1")>
Public Shadows Property BorderStyle() As VB6BorderStyleConstants
   Get
      Return m_BorderStyle
   End Get
   Set(value As VB6BorderStyleConstants)
      ' Only None and FixedSingle are accepted, matching the two VB6 border values.
      If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then VB6Errors.InvalidPropertyValue(Nothing)
      If m_BorderStyle <> value Then m_BorderStyle = value : SetBorderStyle()
   End Set
End Property
Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
''' <summary>
''' Folds the two VB6 properties into one base BorderStyle. None wins whatever the Appearance is,
''' FixedSingle with Flat gives a single line, and FixedSingle with ThreeD gives Fixed3D. The method
''' runs only from the two setters, so until one of them changes, the base keeps its own border.
''' </summary>
Private Sub SetBorderStyle()
   If BorderStyle = VB6BorderStyleConstants.None Then
      MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
   ElseIf Appearance = VB6AppearanceConstants.Flat Then
      MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
   Else
      MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
   End If
End Sub
<Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Style() As VBRUN.ListBoxConstants
  Get
    ' Always reports the checkbox style, because this control is always a checked list.
    Return VBRUN.ListBoxConstants.vbListBoxCheckbox
  End Get
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Property [MultiSelect]() As VBRUN.MultiSelectConstants
  Get
    ' Always reports no multi-selection, and the setter discards its value.
    Return VBRUN.MultiSelectConstants.vbMultiSelectNone
  End Get
  Set(value As VBRUN.MultiSelectConstants)
    ' ignored
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
<SuppressMessage("Microsoft.Design", "CA1043:UseIntegralOrStringArgumentsForIndexers")>
Default Public Property Selected(index As Integer) As Boolean
  Get
    Return Me.GetItemChecked(index)
  End Get
  Set(value As Boolean)
    Me.SetItemChecked(index, value)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public ReadOnly Property SelCount() As Integer
  Get
    ' Counts checked items, matching Selected above.
    Return Me.CheckedItems.Count
  End Get
End Property
''' <summary>
''' Shadows the base event so VB6 code receives the item index as a Short passed by reference.
''' </summary>
Public Shadows Event ItemCheck As VB6ByrefShortEventHandler
Private ItemCheckHandlerIsRunning As Boolean
''' <summary>
''' Lets VB6 handlers see and override a check change. The new state is applied first, so Selected
''' already shows it inside the handler. The index is then raised, and whatever state the item ends
''' up in is written back into e.NewValue. For example, a click on unchecked item 3 sets it checked,
''' raises ItemCheck(3), and leaves it checked unless the handler sets Selected(3) = False, in which
''' case NewValue becomes Unchecked. An Indeterminate NewValue is applied as unchecked.
''' </summary>
Protected Overrides Sub OnItemCheck(e As System.Windows.Forms.ItemCheckEventArgs)
  MyBase.OnItemCheck(e)
  ' SetItemChecked below re-enters this method. The flag makes that nested call stop after the
  ' base handler, so the event is raised only once per change.
  If ItemCheckHandlerIsRunning = True Then Return
  ItemCheckHandlerIsRunning = True
  SetItemChecked(e.Index, e.NewValue = CheckState.Checked)
  VB6ByrefShortEventDispatcher.Raise(Me, "ItemCheck", CShort(e.Index))
  e.NewValue = Functions.IIF(Of CheckState)(GetItemChecked(e.Index) = True, CheckState.Checked, CheckState.Unchecked)
  ItemCheckHandlerIsRunning = False
End Sub
''' <summary>
''' Every entry in the base Items collection is expected to be one of these. List and ItemData cast
''' entries back to this type, so items must be added through AddItem, List or ItemDataValues.
''' ToString supplies the text the base list draws.
''' </summary>
Private Class ListBoxItem
  Public Value As String
  Public ItemData As Integer
  Public Overrides Function ToString() As String
    Return Value
  End Function
End Class
<Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Shadows ReadOnly Property Items() As ObjectCollection
  Get
    Return MyBase.Items
  End Get
End Property
<SuppressMessage("Microsoft.Design", "CA1043:UseIntegralOrStringArgumentsForIndexers")>
Public Property List(index As Short) As String
  Get
    ' An out-of-range index returns an empty string instead of raising an error.
    Return If(index >= 0 AndAlso index < MyBase.Items.Count, CType(MyBase.Items(index), ListBoxItem).Value, "")
  End Get
  Set(value As String)
    Try
      IgnoreChangeEvent = True
      ' Assigning at an index equal to ListCount appends, so with three items List(3) = "x" adds a
      ' fourth. An index in range replaces the text in place, an index of -1 is ignored, and any
      ' other index is reported as an invalid array index. The Finally block clears
      ' IgnoreChangeEvent even when that report raises.
      If index = ListCount Then
        AddItem(value)
      ElseIf index >= 0 AndAlso index < MyBase.Items.Count Then
        CType(MyBase.Items(index), ListBoxItem).Value = value
        ' The wrapper object stays the same, so the base list would not know the text changed
        ' without this redraw.
        MyBase.RefreshItem(index)
      ElseIf index <> -1 Then
        VB6Errors.InvalidPropertyArrayIndex()
      End If
    Finally
      IgnoreChangeEvent = False
    End Try
  End Set
End Property
<Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Shadows ReadOnly Property ListCount() As Integer
  Get
    Return MyBase.Items.Count
  End Get
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property ListIndex() As Integer
  Get
    ' The base SelectedIndex, which is -1 when nothing is selected, passes through a helper that
    ' converts it to the Short range.
    Return VB6Utils.GetConvertIndexIntegerToShort(MyBase.SelectedIndex, False)
  End Get
  Set(value As Integer)
    ' Passed straight to the base class, so a real change goes through OnSelectedIndexChanged and
    ' raises Click.
    MyBase.SelectedIndex = value
  End Set
End Property
Public Shadows Sub Clear()
  IgnoreChangeEvent = True
  Items.Clear()
  ' Positions from before the clear no longer exist, so NewIndex returns to -1.
  m_NewIndex = -1
  IgnoreChangeEvent = False
End Sub
Private IgnoreChangeEvent As Boolean
''' <summary>
''' With a negative index the item is appended; otherwise it is inserted at that position, which the
''' base collection rejects if it is past the end. Either way NewIndex records where the item
''' landed, and change events are muted while the collection changes.
''' </summary>
Public Sub AddItem(item As String, Optional index As Short = -1)
  Dim Item1 = New ListBoxItem()
  Item1.Value = Functions.FixNullString(item)
  Try
    IgnoreChangeEvent = True
    If index < 0 Then
      ' Items.Add returns the position the item actually took, which in a sorted list is not the
      ' end. That position is folded into the signed 16-bit range, so 40000 becomes 40000 - 65536
      ' = -25536 instead of overflowing CShort.
      Dim NewIndex = Items.Add(Item1) Mod 65536
      If NewIndex > 32767 Then NewIndex -= 65536
      m_NewIndex = CShort(NewIndex)
    Else
      Me.Items.Insert(index, Item1)
      m_NewIndex = index
    End If
  Finally
    IgnoreChangeEvent = False
  End Try
End Sub
Public Sub RemoveItem(index As Short)
  Try
    IgnoreChangeEvent = True
    Me.Items.RemoveAt(index)
  Finally
    IgnoreChangeEvent = False
  End Try
  ' Removing an item shifts the later positions, so the recorded NewIndex is dropped.
  m_NewIndex = -1
End Sub
<Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property NewIndex() As Short
  Get
    Return m_NewIndex
  End Get
End Property
Private m_NewIndex As Short = -1
<SuppressMessage("Microsoft.Design", "CA1043:UseIntegralOrStringArgumentsForIndexers")>
Public Property ItemData(index As Short) As Integer
  Get
    ' There is no range check here, so a bad index fails in the base collection.
    Return CType(Me.Items(index), ListBoxItem).ItemData
  End Get
  Set(value As Integer)
    CType(Me.Items(index), ListBoxItem).ItemData = value
  End Set
End Property
Public Event Scroll As VB6EventHandler
''' <summary>
''' Default processing runs first, so TopIndex already reflects its effect. For the two message
''' codes tested, TopIndex is then compared with its saved value to decide whether to raise Scroll.
''' </summary>
Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
  MyBase.DefWndProc(m)
  If m.Msg = &H20 OrElse m.Msg = &H20A Then CheckScroll()
End Sub
Protected Overrides Sub OnSelectedIndexChanged(e As System.EventArgs)
  MyBase.OnSelectedIndexChanged(e)
  ' Programmatic edits set this flag, so only user-driven or ListIndex changes reach the VB6 Click
  ' and the data binding.
  If IgnoreChangeEvent Then Return
  DataChanged = True
  VB6EventDispatcher.Raise(Me, "Click")
  ' A selection change can scroll the list, so Scroll is checked here as well as on window
  ' messages.
  CheckScroll()
  ' When the control is bound, the new value is written back to the data source after Click has
  ' run.
  If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
End Sub
Private Sub CheckScroll()
  ' Scroll is raised only when TopIndex differs from the last value seen. SaveTopIndex starts at
  ' 0, so the first check raises nothing while the list is at the top.
  If SaveTopIndex <> TopIndex Then SaveTopIndex = TopIndex : VB6EventDispatcher.Raise(Me, "Scroll")
End Sub
Private SaveTopIndex As Integer = 0
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Property Columns() As Short
  Get
    ' Returns 0 for a single-column list. Otherwise the count is derived from the current width:
    ' with a client width of 300 and a ColumnWidth of 100 it returns 3.
    If MultiColumn = False Then Return 0
    Return CShort(Me.ClientRectangle.Width \ ColumnWidth)
  End Get
  Set(value As Short)
    If value = 0 Then
      MultiColumn = False
    Else
      MultiColumn = True
      ' The column width is fixed from the current client width, so setting 3 on a 300-pixel list
      ' gives 100. A later resize changes what the getter reports but not the stored ColumnWidth.
      ColumnWidth = Me.ClientRectangle.Width \ value
    End If
  End Set
End Property
Public Event Validate As VB6CancelEventHandler
Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
  MyBase.OnValidating(e)
  ' Runs after the base handler, so VB6 Validate handlers can still act on the same
  ' CancelEventArgs.
  VB6Utils.DispatchValidate(Me, e)
End Sub
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property Left() As Single
  Get
    ' Converts between VB6 units and pixels through VB6Utils. Across these four properties, the
    ' boolean passed after the value is False for positions and True for sizes.
    Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
  End Get
  Set(value As Single)
    MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property Top() As Single
  Get
    Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
  End Get
  Set(value As Single)
    MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property Width() As Single
  Get
    Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
  End Get
  Set(value As Single)
    MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property Height() As Single
  Get
    Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
  End Get
  Set(value As Single)
    MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
  End Set
End Property
''' <summary>
''' Single.MinValue marks an omitted argument, which is replaced by the current value. Those values
''' come from the shadowed properties in VB6 units, so they go through the same conversion, and all
''' four bounds are applied in one SetBounds call.
''' </summary>
Public Sub Move(left As Single, Optional top As Single = Single.MinValue,
                Optional width As Single = Single.MinValue,
                Optional height As Single = Single.MinValue)
  If top = Single.MinValue Then top = Me.Top
  If width = Single.MinValue Then width = Me.Width
  If height = Single.MinValue Then height = Me.Height
  Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
               VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
End Sub
Public Sub ZOrder(Optional position As Integer = 0)
  VB6Utils.ZOrder(Me, position)
End Sub
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property FontName() As String
  Get
    Return MyBase.Font.Name
  End Get
  Set(value As String)
    ' A new Font is built because a Font object cannot be changed in place. It is replaced only
    ' when the name actually differs.
    If value <> FontName Then MyBase.Font = New System.Drawing.Font(value, MyBase.Font.Size, MyBase.Font.Style)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property FontSize() As Single
  Get
    Return MyBase.Font.Size
  End Get
  Set(value As Single)
    ' Same pattern as FontName: size and style are carried over, and the Font is replaced only
    ' when the size changes.
    If value <> FontSize Then MyBase.Font = New System.Drawing.Font(MyBase.Font.Name, value, MyBase.Font.Style)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property FontBold As Boolean
  Get
    Return MyBase.Font.Bold
  End Get
  Set(value As Boolean)
    ' The bold flag is toggled through VB6Utils.SetVB6FontStyle, as are italic, strikethrough and
    ' underline below.
    VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property FontItalic As Boolean
  Get
    Return MyBase.Font.Italic
  End Get
  Set(value As Boolean)
    VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property FontStrikethru As Boolean
  Get
    Return MyBase.Font.Strikeout
  End Get
  Set(value As Boolean)
    VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows Property FontUnderline As Boolean
  Get
    Return MyBase.Font.Underline
  End Get
  Set(value As Boolean)
    VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
  End Set
End Property
<Browsable(False)>
<DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
Public Shadows Property MousePointer As VBRUN.MousePointerConstants
  Get
    Return m_MousePointer
  End Get
  Set(value As VBRUN.MousePointerConstants)
    ' The cursor depends on both the pointer and the icon, so the helper gets the new pointer
    ' together with the stored icon before the field is updated.
    VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
    m_MousePointer = value
  End Set
End Property
Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
<Browsable(False)>
<DefaultValue(GetType(System.Drawing.Icon), Nothing)>
<VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
Public Shadows Property MouseIcon() As System.Drawing.Icon
  Get
    Return m_MouseIcon
  End Get
  Set(value As System.Drawing.Icon)
    ' This is the mirror of MousePointer: the stored pointer is combined with the new icon.
    VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
    m_MouseIcon = value
  End Set
End Property
Private m_MouseIcon As System.Drawing.Icon
Public Shadows Event Click As VB6EventHandler
Public Event DblClick As VB6EventHandler
Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
  MyBase.OnMouseDoubleClick(e)
  VB6EventDispatcher.Raise(Me, "DblClick")
End Sub
Public Shadows Event MouseDown As VB6MouseEventHandler
Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
  MyBase.OnMouseDown(e)
  VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
End Sub
Public Shadows Event MouseUp As VB6MouseEventHandler
Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
  MyBase.OnMouseUp(e)
  VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
End Sub
Public Shadows Event MouseMove As VB6MouseEventHandler
Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
  MyBase.OnMouseMove(e)
  VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
End Sub
<Browsable(False)> _
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Shadows Property ToolTipText() As String
  Get
    Return VB6Utils.GetTooltip(Me)
  End Get
  Set(value As String)
    VB6Utils.SetTooltip(Me, value)
  End Set
End Property
Public Shadows Event KeyDown As VB6KeyEventHandler
Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
  MyBase.OnKeyDown(e)
  VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
End Sub
Public Shadows Event KeyUp As VB6KeyEventHandler
Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
  MyBase.OnKeyUp(e)
  VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
End Sub
Public Shadows Event KeyPress As VB6KeyPressEventHandler
Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
  MyBase.OnKeyPress(e)
  VB6Utils.DispatchKeyPressEvent(Me, e)
End Sub
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Shadows ReadOnly Property hWnd() As Integer
  Get
    ' The window handle is returned as an Integer through VB6Utils.GetControlHandle.
    Return VB6Utils.GetControlHandle(Me)
  End Get
End Property
Public Sub SetFocus()
  Me.Focus()
End Sub
Public Shadows Event GotFocus As VB6EventHandler
Protected Overrides Sub OnGotFocus(e As System.EventArgs)
  MyBase.OnGotFocus(e)
  VB6EventDispatcher.Raise(Me, "GotFocus")
End Sub
Public Shadows Event LostFocus As VB6EventHandler
Protected Overrides Sub OnLostFocus(e As System.EventArgs)
  MyBase.OnLostFocus(e)
  VB6EventDispatcher.Raise(Me, "LostFocus")
End Sub
<DefaultValue(False)>
<Localizable(True)>
<Browsable(True)>
<Category("Appearance")>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
Public Shadows Property RightToLeft() As Boolean
  Get
    Return VB6Utils.GetRightToLeft(Me)
  End Get
  Set(value As Boolean)
    VB6Utils.SetRightToLeft(Me, value)
  End Set
End Property
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
  Get
    ' Set to True by OnSelectedIndexChanged and never cleared by this control itself.
    Return m_DataChanged
  End Get
  Set(value As Boolean)
    m_DataChanged = value
  End Set
End Property
Private m_DataChanged As Boolean = False
<Category("Data")>
<DefaultValue("")>
Public Property DataField() As String Implements IVB6BoundControl.DataField
  Get
    Return m_DataField
  End Get
  Set(value As String)
    ' The field name is normalized by VB6Support.FixNullString0 before VB6Utils.SetDataField is
    ' told about it.
    m_DataField = VB6Support.FixNullString0(value)
    VB6Utils.SetDataField(Me)
  End Set
End Property
Private m_DataField As String = ""
<Browsable(False)>
<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
  Get
    ' Created lazily, so the getter never returns Nothing, even after Nothing has been assigned.
    If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
    Return m_DataFormat
  End Get
  Set(value As VB6StdDataFormat)
    m_DataFormat = value
  End Set
End Property
Private m_DataFormat As VB6StdDataFormat
<Category("Data")>
<DefaultValue("")>
Public Property DataMember() As String Implements IVB6BoundControl.DataMember
  Get
    Return m_DataMember
  End Get
  Set(value As String)
    m_DataMember = VB6Support.FixNullString0(value)
    ' DataMember and DataSource both pass m_RealDataSource and the current DataSource and
    ' DataMember pair to VB6Utils.SetRealDataSource, so changing either one re-evaluates the
    ' binding with the other's current value.
    VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
  End Set
End Property
Private m_DataMember As String = ""
<Category("Data")>
<TypeConverter(GetType(DataSourceConverter))>
<Editor(GetType(DataSourceEditor), GetType(UITypeEditor))>
<DefaultValue(GetType(Object), Nothing)>
Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
  Get
    Return m_DataSource
  End Get
  Set(value As Object)
    m_DataSource = value
    VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
  End Set
End Property
Private m_DataSource As Object = Nothing
<Browsable(False)>
<DefaultValue("")>
Public Property DataFormatValues() As String
  Get
    Return m_DataFormatValues
  End Get
  Set(value As String)
    ' The stored value is whatever VB6Utils.SetDataFormatValues returns for the input, not the
    ' input itself.
    m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
  End Set
End Property
Private m_DataFormatValues As String = ""
''' <summary>
''' Private interface implementation. OnSelectedIndexChanged reads it to push user changes back to
''' the bound source.
''' </summary>
Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
  Get
    Return m_RealDataSource
  End Get
  Set(value As IVB6DataSource)
    m_RealDataSource = value
  End Set
End Property
Private m_RealDataSource As IVB6DataSource = Nothing
''' <summary>
''' The bound value is the control's Text. Incoming values are converted to String by
''' VB6Utils.ValueToBoundProperty.
''' </summary>
Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
  Get
    Return Me.Text
  End Get
  Set(value As Object)
    Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
  End Set
End Property
<DefaultValue(0)>
<Localizable(True)>
<Category("Help")>
Public Shadows Property HelpContextID() As Integer
  Get
    Return m_HelpContextID
  End Get
  Set(value As Integer)
    ' Only stored here. ShowWhatsThis and OnHelpRequested read it together with WhatsThisHelpID.
    m_HelpContextID = value
  End Set
End Property
Private m_HelpContextID As Integer = 0
<DefaultValue(0)>
<Localizable(True)>
<Category("Help")>
Public Shadows Property WhatsThisHelpID() As Integer
  Get
    Return m_WhatsThisHelpID
  End Get
  Set(value As Integer)
    m_WhatsThisHelpID = value
  End Set
End Property
Private m_WhatsThisHelpID As Integer = 0
Public Shadows Sub ShowWhatsThis()
  VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID)
End Sub
Protected Overrides Sub OnHelpRequested(e As System.Windows.Forms.HelpEventArgs)
  ' The base handler, and with it the HelpRequested event, runs only when VB6Utils.ShowHelp
  ' returns False.
  If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, WhatsThisHelpID) Then
    MyBase.OnHelpRequested(e)
  End If
End Sub
<Category("Behavior")>
<DefaultValue(GetType(VBRUN.OLEDragConstants), "0")>
<Localizable(True)>
Public Shadows Property OLEDragMode As VBRUN.OLEDragConstants
  Get
    Return m_OLEDragMode
  End Get
  Set(value As VBRUN.OLEDragConstants)
    ' The setter does not assign m_OLEDragMode itself. It hands the field, the new mode and
    ' Control_MouseMove to VB6Utils.SetOLEDragMode.
    VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Control_MouseMove)
  End Set
End Property
Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual
Public Event OLEStartDrag As VB6OLEStartDragEventHandler
Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
Public Event OLEDragOver As VB6OLEDragOverEventHandler
Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
Public Event OLEDragDrop As VB6OLEDragDropEventHandler
Public Event OLESetData As VB6OLESetDataEventHandler
Public Sub OLEDrag()
  VB6Utils.StartOLEDragDrop(Me, Nothing)
End Sub
<Category("Behavior")>
<DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
<Localizable(True)>
Public Shadows Property OLEDropMode As VBRUN.OLEDropConstants
  Get
    Return m_OLEDropMode
  End Get
  Set(value As VBRUN.OLEDropConstants)
    m_OLEDropMode = value
    ' Any mode other than None turns on AllowDrop, so the drag overrides below receive events.
    AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
  End Set
End Property
Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
Protected Overrides Sub OnDragEnter(e As System.Windows.Forms.DragEventArgs)
  MyBase.OnDragEnter(e)
  ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
End Sub
Protected Overrides Sub OnDragOver(e As System.Windows.Forms.DragEventArgs)
  MyBase.OnDragOver(e)
  ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
End Sub
Protected Overrides Sub OnDragLeave(e As System.EventArgs)
  MyBase.OnDragLeave(e)
  ' The base leave event carries no drag data. An empty DragEventArgs with zero keys and
  ' coordinates and all effects allowed is built, so leave can go through the same dispatch path
  ' as enter and over.
  Dim DragArgs As New System.Windows.Forms.DragEventArgs(CType(Nothing, System.Windows.Forms.IDataObject), 0, 0, 0,
                                                          System.Windows.Forms.DragDropEffects.All, System.Windows.Forms.DragDropEffects.All)
  ProcessDragOver(DragArgs, VBRUN.DragOverConstants.vbLeave)
End Sub
Protected Overrides Sub OnDragDrop(e As System.Windows.Forms.DragEventArgs)
  MyBase.OnDragDrop(e)
  ProcessDragDrop(e)
End Sub
Private Sub ProcessDragOver(e As System.Windows.Forms.DragEventArgs, state As VBRUN.DragOverConstants)
  VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
End Sub
Private Sub ProcessDragDrop(e As System.Windows.Forms.DragEventArgs)
  VB6Utils.DispatchOLEDragDropEvent(Me, e)
End Sub
Private Sub Control_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
  VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
End Sub
''' <summary>
''' Supplies the drag payload from the selected entries. Each selected index adds its text followed
''' by a line break, so item "B" alone gives "B" plus a newline. The fallback branch adds the single
''' SelectedIndex without a trailing break.
''' </summary>
Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
  Dim sb = New StringBuilder()
  If Me.SelectedIndices.Count > 0 Then
    For Each itemIndex As Short In Me.SelectedIndices
      sb.AppendLine(List(itemIndex))
    Next
  ElseIf Me.SelectedIndex >= 0 Then
    sb.Append(List(CShort(Me.SelectedIndex)))
  End If
  ' With nothing selected, both data and effects are left untouched.
  If sb.Length = 0 Then Return
  ' The text is stored under format code 1, and both copy and move are offered as effects.
  data.SetData(sb.ToString(), 1)
  effects = VBRUN.OLEDropEffectConstants.vbDropEffectCopy Or VBRUN.OLEDropEffectConstants.vbDropEffectMove
End Sub
Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
  ' Always allows copy or move and leaves defaultCursors as it was.
  effects = VBRUN.OLEDropEffectConstants.vbDropEffectCopy Or VBRUN.OLEDropEffectConstants.vbDropEffectMove
End Sub
Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
End Sub
<DefaultValue(GetType(System.Drawing.Icon), Nothing)>
<VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
Public Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
  Get
    Return m_DragIcon
  End Get
  Set(value As System.Drawing.Bitmap)
    m_DragIcon = value
  End Set
End Property
Private m_DragIcon As System.Drawing.Bitmap = Nothing
<DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
Public Shadows Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
  Get
    Return m_DragMode
  End Get
  Set(value As VBRUN.DragModeConstants)
    ' Works like OLEDragMode, with VB6Utils.SetDragMode handling the field and the
    ' Control_MouseMoveDD handler.
    VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
  End Set
End Property
Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
Public Shadows Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
   ' The VB6 action constant is passed to VB6Utils.StartDragDrop as an Integer.
   VB6Utils.StartDragDrop(Me, CInt(action))
End Sub
Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
Private Sub Control_MouseMoveDD(sender As Object, e As System.Windows.Forms.MouseEventArgs)
   VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
End Sub
''' <summary>
''' Lets a VB6Variant be assigned to this control type through VB6Variant.ConvertToType.
''' </summary>
Public Overloads Shared Widening Operator CType(var As VB6Variant) As VB6CheckedListBox
   Return VB6Variant.ConvertToType(Of VB6CheckedListBox)(var)
End Operator
''' <summary>
''' Lets the control be assigned to a VB6Variant through VB6Variant.ConvertFromType.
''' </summary>
Public Overloads Shared Widening Operator CType(obj As VB6CheckedListBox) As VB6Variant
   Return VB6Variant.ConvertFromType(obj)
End Operator
End Class
