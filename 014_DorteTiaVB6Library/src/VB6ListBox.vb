Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

''' <summary>
''' VB6ListBox mimics the built-in VB6 ListBox.
''' </summary>
<DefaultEvent("Click"), _
 VB6Object("VB.ListBox", IgnoreMembers:="Style|List|ItemData", DefaultMember:="Text"), _
 ToolboxItem(True)> _
Public Class VB6ListBox
  Inherits ListBox
  Implements IVB6Control
  Implements IVB6BoundControl
  Implements IVB6DragDropSource
  Implements IClassicDragDrop

  ''' <summary>
  ''' The ListBoxItem class is a wrapper for the item data in the native listbox.
  ''' </summary>
  ''' <remarks></remarks>
  Private Class ListBoxItem
    Inherits Object

    Public Value As String
    Public ItemData As Integer

    ''' <summary>
    ''' The ListBox displays each item through ToString, so the visible text is always Value.
    ''' Changing Value alone does not repaint the item, which is why the List setter calls
    ''' RefreshItem.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Value
    End Function
  End Class

#Region "Special properties"

  ''' <summary>
  ''' ItemDataValues assigns or retrieves the item and ItemData
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   EditorBrowsable(EditorBrowsableState.Advanced), _
   DefaultValue("")> _
  Public Property ItemDataValues() As String
    Get
      Return m_ItemDataValues
    End Get
    Set(ByVal value As String)
      ' The raw string is stored before parsing, so the getter returns exactly what was
      ' assigned, including Nothing.
      m_ItemDataValues = value
      If value Is Nothing Then Exit Property
      ' The array is read as alternating pairs of item text and ItemData. Each pair is appended
      ' to the items already in the list; nothing is cleared first.
      Dim values() As String = Functions.CodeStringToArray(value)
      Dim i As Integer
      For i = 0 To values.Length - 1 Step 2
        AddItem(values(i))
        ' The ItemData lookup is inside the Try, so an odd-length array, where the last text has
        ' no partner, still adds that item with ItemData 0. Data that cannot be converted by
        ' CInt also leaves ItemData at 0 without an error.
        Try
          ItemData(NewIndex) = CInt(values(i + 1))
        Catch ex As Exception
          'ignore exceptions during code conversion
        End Try
      Next i
      ' Each AddItem above updates NewIndex, so it is reset here, after the whole load, rather
      ' than left pointing at the last loaded item.
      m_NewIndex = -1
    End Set
  End Property
  Private m_ItemDataValues As String = ""

#End Region

#Region "IVB6Control interface"

  ''' <summary>
  ''' Name is overriden to be only sets the name of a VB6 Control
  ''' not the name propery of a .NET Componente
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Property Name() As String Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(ByVal value As String)
      MyBase.Name = value
    End Set
  End Property

  ''' <summary>
  ''' Index of a VB6 Control in a Control array
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  ReadOnly Property Index() As Short Implements IVB6Component.Index
    Get
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ''' <summary>
  ''' Container of a VB6 Control
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Container() As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(ByVal value As Object)
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  ''' <summary>
  ''' Returns the parent control or nothing if not applicable
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  ''' <summary>
  ''' Returns the VB6 ListBox as a standard .NET ListBox control
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property NetObject() As ListBox
    Get
      Return Me
    End Get
  End Property

#End Region

#Region "Visual Properties"

  ''' <summary>
  ''' Appearance property makes a control appear three-dimensional or flat
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Localizable(True), _
   Category("Appearance"), _
   DefaultValue(GetType(VB6AppearanceConstants), "1")> _
  Public Property Appearance() As VB6AppearanceConstants
    Get
      Return m_Appearance
    End Get
    Set(ByVal value As VB6AppearanceConstants)
      ' Invalid values are reported through VB6Errors before the check for a change. The border
      ' is only rebuilt when the stored value actually changes.
      If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
        VB6Errors.InvalidPropertyValue(Nothing)
      End If
      If m_Appearance <> value Then
        m_Appearance = value
        SetBorderStyle()
      End If
    End Set
  End Property
  Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD

  ''' <summary>
  ''' BorderStyle specifies whether or not a control has a border
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Localizable(True), _
   Category("Appearance"), _
   DefaultValue(GetType(VB6BorderStyleConstants), "1")> _
  Public Shadows Property BorderStyle() As VB6BorderStyleConstants
    Get
      Return m_BorderStyle
    End Get
    Set(ByVal value As VB6BorderStyleConstants)
      If value <> VB6BorderStyleConstants.None AndAlso _
         value <> VB6BorderStyleConstants.FixedSingle Then
        VB6Errors.InvalidPropertyValue(Nothing)
      End If
      If m_BorderStyle <> value Then
        m_BorderStyle = value
        SetBorderStyle()
      End If
    End Set
  End Property
  Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle

  'a helper method to set the correct .NET border style for the control
  Private Sub SetBorderStyle()
    ' A BorderStyle of None wins regardless of Appearance. Otherwise Flat maps to a single-line
    ' border and ThreeD to the sunken 3D border.
    If BorderStyle = VB6BorderStyleConstants.None Then
      MyBase.BorderStyle = Windows.Forms.BorderStyle.None
    ElseIf Appearance = VB6AppearanceConstants.Flat Then
      MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
    Else
      MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
    End If
  End Sub

  ''' <summary>
  ''' The Style property isn't supported for a VB6 ListBox
  ''' because it has only the Standard style
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  ReadOnly Property Style() As VBRUN.ListBoxConstants
    Get
      ' This is always the standard style, which is why Style is excluded from the members
      ' listed in the VB6Object attribute.
      Return VBRUN.ListBoxConstants.vbListBoxStandard
    End Get
  End Property

#End Region

#Region "ListBox specific properties"

  ''' <summary>
  ''' The Items property is shadowed to hide it
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows ReadOnly Property Items() As Windows.Forms.ListBox.ObjectCollection
    Get
      Return MyBase.Items
    End Get
  End Property

  ''' <summary>
  ''' Set/get if multiselect is enabled
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property MultiSelect() As VBRUN.MultiSelectConstants
    Get
      ' SelectionMode None and One both read back as vbMultiSelectNone. The setter only ever
      ' writes One, so None can only come from code that sets SelectionMode directly.
      Select Case SelectionMode
        Case System.Windows.Forms.SelectionMode.None, _
             System.Windows.Forms.SelectionMode.One
          Return VBRUN.MultiSelectConstants.vbMultiSelectNone
        Case System.Windows.Forms.SelectionMode.MultiSimple
          Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
        Case System.Windows.Forms.SelectionMode.MultiExtended
          Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
      End Select
    End Get
    Set(ByVal value As VBRUN.MultiSelectConstants)
      Select Case value
        Case VBRUN.MultiSelectConstants.vbMultiSelectNone
          SelectionMode = System.Windows.Forms.SelectionMode.One
        Case VBRUN.MultiSelectConstants.vbMultiSelectSimple
          SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Case VBRUN.MultiSelectConstants.vbMultiSelectExtended
          SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Case Else
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ''' <summary>
  ''' Selected is a "list" property array
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Default Public Shadows Property Selected(ByVal index As Integer) As Boolean
    Get
      Return GetSelected(index)
    End Get
    Set(ByVal value As Boolean)
      ' SetSelected is only called when the state actually differs, so assigning the current
      ' state does not touch the selection.
      If GetSelected(index) <> value Then
        SetSelected(index, value)
      End If
    End Set
  End Property

  ''' <summary>
  ''' SelCount returns the number of selected items
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property SelCount() As Integer
    Get
      Return SelectedItems.Count
    End Get
  End Property

  ''' <summary>
  ''' The List property provides access to the items in the VB6 ListBox
  ''' It should be called List_Get/List_Let to be recognized as property array in VB6
  ''' </summary>
  ''' <param name="index"></param>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property List(ByVal index As Short) As String
    Get
      If index >= 0 AndAlso index < Items.Count Then
        ' Items is assumed to hold only ListBoxItem objects. Anything added directly through
        ' Items would make this DirectCast, and the ones in ItemData, throw. An index outside
        ' the list returns "" instead of raising an error.
        Return DirectCast(Items(index), ListBoxItem).Value
      End If
      Return ""
    End Get
    Set(ByVal value As String)
      Try
        IgnoreChangeEvent = True
        ' An index equal to ListCount appends a new item, and an existing index replaces that
        ' item's text in place. -1 is silently ignored. Any other index is reported as an
        ' invalid property array index.
        If index = ListCount Then
          'add a new item
          AddItem(value)
        ElseIf index >= 0 AndAlso index < Items.Count Then
          'update item
          DirectCast(Items(index), ListBoxItem).Value = value
          ' RefreshItem makes the ListBox read the new text through ToString. Without it the old
          ' text would stay on screen.
          RefreshItem(index)
        ElseIf index = -1 Then
          'do nothing -> see testing results
        Else
          VB6Errors.InvalidPropertyArrayIndex(Nothing)
        End If
      Finally
        ' Because this is in Finally, the flag is cleared even when AddItem or the index error
        ' throws.
        IgnoreChangeEvent = False
      End Try
    End Set
  End Property

  ''' <summary>
  ''' ListCount returns the number of items
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property ListCount() As Integer
    Get
      Return VB6Utils.GetConvertIndexIntegerToShort(Items.Count, False)
    End Get
  End Property

  ''' <summary>
  ''' ListIndex returns the index of the selected item
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property ListIndex() As Integer
    Get
      Return VB6Utils.GetConvertIndexIntegerToShort(MyBase.SelectedIndex, False)
    End Get
    Set(ByVal value As Integer)
      ' With a single-selection mode, ListIndex is the selection itself. In the multi-select
      ' modes it only moves the focus rectangle, so the set of selected items is left unchanged.
      If MultiSelect = VBRUN.MultiSelectConstants.vbMultiSelectNone Then
        MyBase.SelectedIndex = value
      Else
        'set focused index without selecting the item in the list
        APIWrappers.SetListBoxFocusedIndex(Handle, value)
      End If
    End Set
  End Property

  Private IgnoreChangeEvent As Boolean

  ''' <summary>
  ''' Clear clears the items of the VB6 ListBox
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Clear()
    ' NewIndex is reset because no added item remains after the list is emptied.
    IgnoreChangeEvent = True
    Items.Clear()
    m_NewIndex = -1
    IgnoreChangeEvent = False
  End Sub

  Private m_NewIndex As Short = -1
  ''' <summary>
  ''' AddItem adds an item to the VB6 ListBox
  ''' </summary>
  ''' <param name="item"></param>
  ''' <param name="index"></param>
  ''' <remarks></remarks>
  Public Sub AddItem(ByVal item As String, Optional ByVal index As Short = -1)

    Dim listBoxItem As ListBoxItem = New ListBoxItem
    listBoxItem.Value = Functions.FixNullString(item)
    Try
      IgnoreChangeEvent = True
      If index < 0 Then
        'VB uses short for index
        Dim newIndex As Integer = Items.Add(listBoxItem) Mod 65536
        ' Together with the Mod on the line above, this folds the Integer index from Items.Add
        ' into the signed 16-bit range that NewIndex uses. For example, index 40000 becomes
        ' 40000 - 65536 = -25536, and index 70000 becomes 70000 Mod 65536 = 4464. Below 32768
        ' the index is kept unchanged.
        If newIndex > Short.MaxValue Then newIndex -= 65536
        m_NewIndex = CType(newIndex, Short)
      Else
        Items.Insert(index, listBoxItem)
        m_NewIndex = index
      End If
    Finally
      IgnoreChangeEvent = False
    End Try

  End Sub


  ''' <summary>
  ''' RemoveItem removes an item from the VB6 ListBox
  ''' </summary>
  ''' <param name="index"></param>
  ''' <remarks></remarks>
  Public Sub RemoveItem(ByVal index As Short)
    Try
      IgnoreChangeEvent = True
      ' This must be computed before RemoveAt, because removal shifts the later items down and
      ' changes SelectedIndex.
      Dim selectionChange As Boolean = index = MyBase.SelectedIndex
      Items.RemoveAt(index)
      ' This applies only in a multi-select mode, when the removed item was the current one and
      ' was not the first. Focus moves to the previous item, and that item is then deselected,
      ' so removal does not silently select a neighbour. Removing item 0 leaves the focus
      ' wherever the ListBox puts it.
      If selectionChange AndAlso MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone AndAlso index > 0 Then
        Dim newIndex As Integer = index - 1
        MyBase.SelectedIndex = newIndex
        ListIndex = newIndex
        If Selected(newIndex) Then Selected(newIndex) = False
      End If
    Finally
      IgnoreChangeEvent = False
    End Try
    ' After a removal, the index of the last added item no longer refers to a known item, so
    ' NewIndex becomes -1, as it does after Clear.
    m_NewIndex = -1
  End Sub

  ''' <summary>
  ''' NewIndex returns the index of the last item added
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  ReadOnly Property NewIndex() As Short
    Get
      Return m_NewIndex
    End Get
  End Property

  ''' <summary>
  ''' ItemData is a "list" property array providing access to the internal data
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property ItemData(ByVal index As Short) As Integer
    Get
      ' There is no bounds check here, so an index outside the list fails in the Items
      ' collection instead of through VB6Errors.
      Return DirectCast(Items(index), ListBoxItem).ItemData
    End Get
    Set(ByVal value As Integer)
      DirectCast(Items(index), ListBoxItem).ItemData = value
    End Set
  End Property

#End Region

#Region "ListBox events"

  ''' <summary>
  ''' Event raised when VB6 ListBox is scrolled
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event Scroll As VB6EventHandler

  Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
    MyBase.DefWndProc(m)
    ' The base handler runs first so that TopIndex already reflects any scrolling caused by
    ' these two messages before CheckScroll compares it.
    If m.Msg = &H20 OrElse m.Msg = &H20A Then
      CheckScroll()
    End If
  End Sub

  'The ListBox.SelectedIndexChanged event actually is raised when the selection
  'changes, but also when an item is scrolled into the visible region. To understand
  'this, just se a listbox with lots of items to extended selection. Select a few
  'items and then scroll down with the keyboard. You'll notice that the selection
  'changes as well. And when you to the the same with the mouse over the scrollbar,
  'the key here is that a MouseUp event is raised (this is what all the hooking is
  'about, but since overwriting the .NET listbox, we can use the DefWndProc method.
  'So when the MouseUp happens on the scroll bar, we check if TopIndex has changed,
  'and if it did indeed, we raise a scroll event. To add the functionality that this
  'event is also raised when the scroll bar is used with the keyboard (i.e. by
  'moving the selection down over items outside the visible region -> I missed this 
  'before), we just compare the current TopIndex with the last saved. If it changed
  'a scroll event is fired.
  Private SaveTopIndex As Integer = 0

  Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
    ' This order is relied on. DataChanged is set before the Click handlers run, so handlers see
    ' the flag. Scroll follows Click. A bound data source is updated last, after user code has
    ' seen the new selection.
    MyBase.OnSelectedIndexChanged(e)
    If IgnoreChangeEvent Then Exit Sub
    DataChanged = True
    VB6EventDispatcher.Raise(Me, "Click")
    CheckScroll()
    If m_RealDataSource IsNot Nothing Then
      m_RealDataSource.UpdateDataSource(Me)
    End If
  End Sub
  'raises the Scroll event if TopIndex has really changed
  Private Sub CheckScroll()
    ' SaveTopIndex starts at 0, so the first check fires only once the list has actually moved
    ' away from the top. Scroll is raised once per change of TopIndex, not once per message.
    If SaveTopIndex <> TopIndex Then
      SaveTopIndex = TopIndex
      VB6EventDispatcher.Raise(Me, "Scroll")
    End If
  End Sub


  ''' <summary>
  ''' Event raised when an item in a CheckedListBox is checked (not for ListBox)
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event ItemCheck As VB6ByrefShortEventHandler

  ''' <summary>
  ''' Event raised on click in the VB6 ListBox
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event Click As VB6EventHandler

#End Region

#Region "MDI"

  ''' <summary>
  ''' Columns property
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Columns() As Short
    Get
      ' The column count is derived from the client width. For example, a width of 300 pixels
      ' with a ColumnWidth of 100 gives 3 columns. Zero means single-column mode.
      If Not MultiColumn Then Return 0
      Return CType(ClientRectangle.Width \ ColumnWidth, Short)
    End Get
    Set(ByVal value As Short)
      If value = 0 Then
        MultiColumn = False
      Else
        MultiColumn = True
        ' This uses integer division, so setting 4 columns on a 302-pixel client gives a
        ' ColumnWidth of 75. Reading it back gives 302 \ 75 = 4, but after a resize the count
        ' read back follows the new width. A value of 0 turns multi-column mode off instead of
        ' dividing.
        ColumnWidth = ClientRectangle.Width \ value
      End If
    End Set
  End Property

#End Region

#Region "Validate"

  Public Shadows Event Validate As VB6CancelEventHandler

  Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
    ' The base handler runs before the Validate dispatch, which receives the same
    ' CancelEventArgs and can therefore cancel validation.
    MyBase.OnValidating(e)
    VB6Utils.DispatchValidate(Me, e)
  End Sub

#End Region

#Region "Screen position"

  ''' <summary>
  ''' The position/size properties are shadowed to hide them and
  ''' convert the value into twips
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Left() As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Top() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Width() As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property Height() As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

  ''' <summary>
  ''' Provides the Move method
  ''' </summary>
  ''' <param name="left"></param>
  ''' <param name="top"></param>
  ''' <param name="width"></param>
  ''' <param name="height"></param>
  ''' <remarks></remarks>
  Public Sub Move(ByVal left As Single, _
                  Optional ByVal top As Single = Single.MinValue, _
                  Optional ByVal width As Single = Single.MinValue, _
                  Optional ByVal height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument. Passing exactly that value therefore keeps the
    ' current value. The current Top, Width and Height are read in twips and converted back to
    ' pixels together with Left, so SetBounds moves and resizes in one step.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
              VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  ''' <summary>
  ''' Provides the ZOrder method
  ''' </summary>
  ''' <param name="position"></param>
  ''' <remarks></remarks>
  Public Sub ZOrder(Optional ByVal position As Integer = 0)
    VB6Utils.ZOrder(Me, position)
  End Sub

#End Region

#Region "Font"

  ''' <summary>
  ''' The font properties are shadowed to hide them and provide a wrappers
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontName() As String
    Get
      Return Font.Name
    End Get
    Set(ByVal value As String)
      ' A Font cannot be changed in place, so a new Font is built from the current size and
      ' style. It is only rebuilt when the name really differs.
      If value <> FontName Then Font = New Drawing.Font(value, Font.Size, Font.Style)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontSize() As Single
    Get
      Return Font.Size
    End Get
    Set(ByVal value As Single)
      If value <> FontSize Then Font = New Drawing.Font(Font.Name, value, Font.Style)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontBold() As Boolean
    Get
      Return Font.Bold
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Bold, value)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontItalic() As Boolean
    Get
      Return Font.Italic
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Italic, value)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontStrikethru() As Boolean
    Get
      Return Font.Strikeout
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, value)
    End Set
  End Property

  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property FontUnderline() As Boolean
    Get
      Return Font.Underline
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Underline, value)
    End Set
  End Property

#End Region

#Region "MouseIcon and MousePointer"

  Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
  ''' <summary>
  ''' Provides the MousePointer property
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DefaultValue(GetType(VBRUN.MousePointerConstants), "0")> _
  Public Overloads Property MousePointer() As VBRUN.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(ByVal value As VBRUN.MousePointerConstants)
      ' The cursor is computed from the new pointer and the current icon before the pointer is
      ' stored. MouseIcon does the reverse, so each setter combines its new value with the
      ' other's current value.
      VB6Utils.SetMouseCursor(value, m_MouseIcon, Cursor)
      m_MousePointer = value
    End Set
  End Property

  Private m_MouseIcon As Drawing.Icon = Nothing
  ''' <summary>
  ''' Provides the MouseIcon property
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), _
   DefaultValue(GetType(Drawing.Icon), Nothing)> _
  Public Overloads Property MouseIcon() As Drawing.Icon
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal value As Drawing.Icon)
      VB6Utils.SetMouseCursor(m_MousePointer, value, Cursor)
      m_MouseIcon = value
    End Set
  End Property

#End Region

#Region "Mouse events"

  ''' <summary>
  ''' Event raised when the VB6 ListBox is double clicked
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event DblClick As VB6EventHandler

  Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
    ' Clicks below the last item must not raise DblClick. The row is TopIndex + Y \ ItemHeight.
    ' For example, with TopIndex 10, an ItemHeight of 13 and Y 40, the row is 10 + 3 = 13, and
    ' the event fires only if 13 < Items.Count. This assumes equal item heights and ignores X.
    MyBase.OnMouseDoubleClick(e)
    'only raise the event if the double click happens on an actual item!
    If Items.Count > 0 AndAlso TopIndex + e.Y \ ItemHeight < Items.Count Then
      VB6EventDispatcher.Raise(Me, "DblClick")
    End If
  End Sub

  ''' <summary>
  ''' Event raised when the mouse button is pressed in the VB6 ListBox
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event MouseDown As VB6MouseEventHandler

  Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
    ' The base handler runs first, so the .NET MouseDown handlers see the event before the
    ' VB6-style MouseDown is dispatched. The other mouse, key and focus overrides follow the
    ' same order.
    MyBase.OnMouseDown(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  ''' <summary>
  ''' Event raised when the mouse button is released in the VB6 ListBox
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event MouseUp As VB6MouseEventHandler

  Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  ''' <summary>
  ''' Event raised when the mouse is moved over the VB6 ListBox
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event MouseMove As VB6MouseEventHandler

  Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub

#End Region

#Region "ToolTip"

  ''' <summary>
  ''' Provide the ToolTipText property
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property ToolTipText() As String
    Get
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(ByVal value As String)
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

#End Region

#Region "Key events"

  ''' <summary>
  ''' Event raised when a key is pressed while the VB6 ListBox has the focus
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event KeyDown As VB6KeyEventHandler

  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
  End Sub

  ''' <summary>
  ''' Event raised when a key is released while the VB6 ListBox has the focus
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event KeyUp As VB6KeyEventHandler

  Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
  End Sub

  ''' <summary>
  ''' Event raised when a keyboard character is pressed while the VB6 ListBox has the focus
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event KeyPress As VB6KeyPressEventHandler

  Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

#End Region

#Region "Focus: hWnd, SetFocus, GotFocus, LostFocus"

  ''' <summary>
  ''' Return the Windows handle of the VB6 ListBox
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads ReadOnly Property hWnd() As Integer
    Get
      Return VB6Utils.GetControlHandle(Me)
    End Get
  End Property

  ''' <summary>
  ''' Provides the SetFocus method
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub SetFocus()
    Focus()
  End Sub

  ''' <summary>
  ''' Event raised when the VB6 ListBox gets the focus
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event GotFocus As VB6EventHandler

  Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
    MyBase.OnGotFocus(e)
    VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub
  ''' <summary>
  ''' Event raised when the VB6 ListBox loses the focus
  ''' </summary>
  ''' <remarks></remarks>
  Public Shadows Event LostFocus As VB6EventHandler

  Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
    MyBase.OnLostFocus(e)
    VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

#End Region

#Region "RightToLeft"

  ''' <summary>
  ''' Provide the RightToLeft property of the VB6 ListBox
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Browsable(True), _
   Localizable(True), _
   DefaultValue(False), _
   Category("Appearance"), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
  Public Overloads Property RightToLeft As Boolean
    Get
      Return VB6Utils.GetRightToLeft(Me)
    End Get
    Set(value As Boolean)
      VB6Utils.SetRightToLeft(Me, value)
    End Set
  End Property

#End Region

#Region "Data Binding"

#Region "IVB6BoundControl"

  ''' <summary>
  ''' Flag set when the value changes during runtime
  ''' </summary>
  ''' <remarks>Not publicly available!</remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
    Get
      Return m_DataChanged
    End Get
    Set(value As Boolean)
      m_DataChanged = value
    End Set
  End Property
  Private m_DataChanged As Boolean

  ''' <summary>
  ''' The DataField property specifies which field of the
  ''' datasource gets bound to this control
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <DefaultValue(""), _
   Category("Data")> _
  Public Property DataField As String Implements IVB6BoundControl.DataField
    Get
      Return m_DataField
    End Get
    Set(value As String)
      m_DataField = VB6Support.FixNullString0(value)
      VB6Utils.SetDataField(Me)
    End Set
  End Property
  Private m_DataField As String = ""

  ''' <summary>
  ''' The DataFormat property specifies the type and displayformat
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <Browsable(False), _
   DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
    Get
      ' The format object is created on first read, so the getter never returns Nothing. An
      ' explicit assignment of Nothing is still replaced on the next read.
      If m_DataFormat Is Nothing Then
        m_DataFormat = New VB6StdDataFormat()
      End If
      Return m_DataFormat
    End Get
    Set(value As VB6StdDataFormat)
      m_DataFormat = value
    End Set
  End Property
  Private m_DataFormat As VB6StdDataFormat

  ''' <summary>
  ''' The DataMember property specifies which field of the
  ''' datasource as a table to use 
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <DefaultValue(""), _
   Category("Data")> _
  Public Property DataMember As String Implements IVB6BoundControl.DataMember
    Get
      Return m_DataMember
    End Get
    Set(value As String)
      ' The field is stored before SetRealDataSource runs, because it reads DataMember and
      ' DataSource through the properties. DataSource re-resolves the same way, so either
      ' property may be set first.
      m_DataMember = VB6Support.FixNullString0(value)
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property
  Private m_DataMember As String = ""

  ''' <summary>
  ''' The DataSource property specifies which datastore
  ''' is used for the databinding
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <DefaultValue(GetType(Object), Nothing), _
   TypeConverter(GetType(DataSourceConverter)), _
   Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor)), _
   Category("Data")> _
  Public Shadows Property DataSource As Object Implements IVB6BoundControl.DataSource
    Get
      Return m_DataSource
    End Get
    Set(value As Object)
      m_DataSource = value
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property
  Private m_DataSource As Object = Nothing

  ''' <summary>
  ''' DataFormatValues provides access to all VB attributes in Designer.vb file
  ''' </summary>
  ''' <remarks></remarks>
  <DefaultValue(""), _
   Browsable(False)> _
  Public Property DataFormatValues As String
    Get
      Return m_DataFormatValues
    End Get
    Set(value As String)
      m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
    End Set
  End Property
  Private m_DataFormatValues As String = ""

  Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
    Get
      Return m_RealDataSource
    End Get
    Set(value As IVB6DataSource)
      m_RealDataSource = value
    End Set
  End Property
  Private m_RealDataSource As IVB6DataSource = Nothing

  Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
    Get
      ' The bound value is the control's Text, so binding follows the selected item's text, not
      ' its ItemData.
      Return Text
    End Get
    Set(value As Object)
      Text = VB6Utils.ValueToBoundProperty(Of String)(value)
    End Set
  End Property

#End Region

#End Region

#Region "Help"

  ''' <summary>
  ''' HelpContextID is used for Help support
  ''' </summary>
  ''' <remarks></remarks>
  <Category("Help"), _
   Localizable(True), _
   DefaultValue(0)> _
  Public Property HelpContextID As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(value As Integer)
      m_HelpContextID = value
    End Set
  End Property
  Private m_HelpContextID As Integer

  ''' <summary>
  ''' WhatsThisHelpID is used for WhatsThisHelp support
  ''' </summary>
  ''' <remarks></remarks>
  <Category("Help"), _
   Localizable(True), _
   DefaultValue(0)> _
  Public Property WhatsThisHelpID As Integer
    Get
      Return m_WhatsThisHelpID
    End Get
    Set(value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property
  Private m_WhatsThisHelpID As Integer

  ''' <summary>
  ''' ShowWhatsThis displays the "What's This Help" topic for a Form or control
  ''' in a Help file that has been created with context-sensitive Help.
  ''' </summary>
  ''' <remarks>WhatsThisHelpID lets you specify the context for a
  ''' control. When set to True, the object's WhatsThisHelpID property
  ''' automatically shows help on clicking the object or pressing F1
  ''' in the control.</remarks>
  Public Overloads Sub ShowWhatsThis()
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  'Supports showing Help in a CommonDialog control
  Protected Overrides Sub OnHelpRequested(hlpevent As System.Windows.Forms.HelpEventArgs)
    ' The base handler, and with it any HelpRequested subscribers, runs only when ShowHelp
    ' reports that it showed nothing.
    If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
      MyBase.OnHelpRequested(hlpevent)
    End If
  End Sub

#End Region

#Region "Automatic OLE Drag"
  ''' <summary>
  ''' Provide the OLEDrag method
  ''' </summary>
  ''' <remarks></remarks>
  <DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), _
  Category("Behavior"), _
  Localizable(True)> _
  Public Property OLEDragMode() As VBRUN.OLEDragConstants
    Get
      Return m_OLEDragMode
    End Get
    Set(ByVal value As VBRUN.OLEDragConstants)
      ' The MouseMove handler is passed along so that automatic drag can be attached or detached
      ' as the mode changes. The field is passed ByRef so the helper stores the new mode.
      VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Control_MouseMove)
    End Set
  End Property
  Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

  ''' <summary>
  ''' Events raised when an OLE drag is initiated in the VB6 ListBox
  ''' </summary>
  ''' <remarks></remarks>
  Public Event OLEStartDrag As VB6OLEStartDragEventHandler
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
  Public Event OLEDragOver As VB6OLEDragOverEventHandler
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
  Public Event OLEDragDrop As VB6OLEDragDropEventHandler
  Public Event OLESetData As VB6OLESetDataEventHandler

  ''' <summary>
  ''' Provide the OLEDrag method
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub OLEDrag()
    VB6Utils.StartOLEDragDrop(Me, Nothing)
  End Sub

#End Region

#Region "OLE Drop"

  ''' <summary>
  ''' Provides the OLEDropMode property
  ''' </summary>
  ''' <remarks></remarks>
  <Category("Behavior"), _
   Localizable(True), _
   DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
  Public Property OLEDropMode() As VBRUN.OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(ByVal value As VBRUN.OLEDropConstants)
      m_OLEDropMode = value
      ' Any drop mode other than None enables AllowDrop. Without it, the Windows Forms drag
      ' events above would never be raised.
      AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
    End Set
  End Property
  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

  Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(e)
    ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(e)
    ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
    MyBase.OnDragLeave(e)
    ' DragLeave carries no data, key state or position. A placeholder with every effect allowed
    ' is built so that the leave state can go through the same dispatch as enter and over.
    Dim newE = New System.Windows.Forms.DragEventArgs(Nothing, Nothing, Nothing, Nothing, DragDropEffects.All, DragDropEffects.All)
    ProcessDragOver(newE, VBRUN.DragOverConstants.vbLeave)
  End Sub

  Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragDrop(e)
    ProcessDragDrop(e)
  End Sub

  'Do the processing stuff for the OLE drag over event
  Private Sub ProcessDragOver(e As System.Windows.Forms.DragEventArgs, state As VBRUN.DragOverConstants)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
  End Sub

  'Do the processing stuff for the OLE drop event
  Private Sub ProcessDragDrop(e As System.Windows.Forms.DragEventArgs)
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub


#End Region

#Region "IVB6DragDropSource interface implementation"

  'special OLEDragMode handling
  Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    VB6Utils.CheckAutomaticOLEDrag(Me, Me.OLEDragMode, e)
  End Sub

  Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
    'since this is a multicolum listbox, multiple selections could be an issue
    'we might consider raising a OLEStartDrag event for the user to decide what to do
    Dim Sb As New Text.StringBuilder()
    ' Each selected item is added followed by a line break. For example, "A" and "B" give "A",
    ' newline, "B", newline. With no selected indices, the item at SelectedIndex is used on its
    ' own with no trailing line break.
    If SelectedIndices.Count > 0 Then
      'add the selection
      For Each i As Short In SelectedIndices
        Sb.AppendLine(List(i))
      Next
    ElseIf SelectedIndex >= 0 Then
      ' void items are selected by ListIndex in VB!
      Sb.Append(List(CType(SelectedIndex, Short)))
    End If
    ' With nothing to drag, no data is set and the effects are left untouched.
    If Sb.Length = 0 Then Exit Sub
    data.SetData(Sb.ToString, VBRUN.ClipBoardConstants.vbCFText)
    ' The drag offers both copy and move. OLEGiveFeedback then picks one of them from the Ctrl
    ' key.
    effects = Windows.Forms.DragDropEffects.Copy Or Windows.Forms.DragDropEffects.Move
  End Sub

  Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
    ' Set Cursor
    If (Windows.Forms.Control.ModifierKeys And Windows.Forms.Keys.Control) <> 0 Then
      effects = Windows.Forms.DragDropEffects.Copy
    Else
      effects = Windows.Forms.DragDropEffects.Move
    End If
  End Sub

  Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    'do nothing by default -> could be changed!
  End Sub

#End Region

#Region "Inherited DragDrop support"

  ''' <summary>
  ''' VB6 style DragIcon code - this is only used for the
  ''' manual drop handling support
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), _
   DefaultValue(GetType(Drawing.Icon), Nothing)> _
  Property DragIcon() As Drawing.Bitmap Implements IClassicDragDrop.DragIcon
    Get
      Return m_DragIcon
    End Get
    Set(ByVal value As Drawing.Bitmap)
      m_DragIcon = value
    End Set
  End Property
  Private m_DragIcon As Drawing.Bitmap = Nothing

  <DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
  Public Shadows Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
    Get
      Return m_DragMode
    End Get
    Set(ByVal value As VBRUN.DragModeConstants)
      ' As with OLEDragMode, the helper receives the field and the MouseMove handler and stores
      ' the new mode itself.
      VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
    End Set
  End Property
  Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

  Public Shadows Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
    VB6Utils.StartDragDrop(Me, action)
  End Sub

  Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
  Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

  Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
  End Sub

#End Region

#Region "Type conversion support"

  ''' <summary>
  ''' These conversions let a VB6Variant hold this control and give it back, so migrated code can
  ''' assign between the two without an explicit cast.
  ''' </summary>
  Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListBox
    Return VB6Variant.ConvertToType(Of VB6ListBox)(var)
  End Operator

  Public Shared Widening Operator CType(ByVal obj As VB6ListBox) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6ListBox)(obj)
  End Operator

#End Region

End Class
