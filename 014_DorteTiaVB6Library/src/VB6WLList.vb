Imports DorteTia.VB6Library.Events

''' <summary>
''' The VB6WLList class represents the .NET counterpart of the Microsoft Westlake ListBox control.
''' <seealso cref="VB6Control"/>
''' </summary>

<VB6Object("MSWLess.WLList", DefaultMember:="Text", IgnoreMembers:="Style|List|ItemData|ListCount")>
<System.ComponentModel.ToolboxItem(False)>
<System.ComponentModel.DefaultEvent("Click")>
Public Class VB6WLList
  Inherits ListBox
  Implements IVB6Control
  Implements IVB6BoundControl
  Implements IVB6DragDropSource
  Implements IClassicDragDrop

#Region "Private Classes"

  ''' <summary>
  ''' Each list entry pairs the displayed text with the numeric ItemData tag that the legacy
  ''' control keeps beside every item.
  ''' </summary>
  Private Class ListBoxItem         ' Tag class used to store the text and item data.

    Public Value As String
    Public ItemData As Int32

    ''' <summary>
    ''' The ListBox shows ToString, so a change to Value becomes visible only after the row is
    ''' redrawn.
    ''' </summary>
    Public Overrides Function ToString() As String
      ' This function is needed for the object to behave like a standard ListBox item.
      Return Value
    End Function

  End Class

#End Region

#Region "New"

  ' These values are assigned by the resource designer to implement items collections in a cross-language way.

  <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DefaultValue("")>
  Public Property ItemDataValues As String
    Get
      Return m_ItemDataValues
    End Get
    Set
      m_ItemDataValues = Value
      If Value IsNot Nothing Then
        Dim ArrayValues() As String = CodeStringToArray(Value)
        ' The string holds text and ItemData in pairs (text, data, text, data...), so it is read
        ' two entries at a time. Items are appended after any that already exist; the list is
        ' not cleared first.
        For i As Int32 = 0 To ArrayValues.Length - 1 Step 2
          AddItem(ArrayValues(i))
          ' If the count is odd, the last text has no data entry, and reading i + 1 throws. A
          ' data entry that is not numeric also throws. In both cases the exception is swallowed
          ' here, so the item keeps ItemData 0.
          Try
            Me.ItemData(Me.NewIndex) = CInt(ArrayValues(i + 1))
          Catch ex As Exception
            ' Ignore  data conversion error.
          End Try
        Next
        ' Items loaded from the designer string must not show up as NewIndex. It is reset so
        ' that the first AddItem made by code is the first one reported.
        m_NewIndex = -1
      End If
    End Set
  End Property
  ''' <summary>
  ''' The getter returns whatever was last assigned, including Nothing. Assigning Nothing adds no
  ''' items.
  ''' </summary>
  Private m_ItemDataValues As String = ""

#End Region

#Region "Control"

  ''' <summary>
  ''' The NetObject property returns a reference to the corresponding .NET control.
  ''' </summary>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property NetObject As ListBox
    Get
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' Forwards to the base Name, so the interface and the control always report the same name.
  ''' </summary>
  Public Shadows Property Name As String Implements IVB6Control.Name
    Get
      Return MyBase.Name
    End Get
    Set
      MyBase.Name = Value
    End Set
  End Property

  ''' <summary>
  ''' The Index property is always set to -1 for controls not belonging to an array.
  ''' </summary>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property Index As Int16 Implements IVB6Control.Index
    Get
      Return GetControlIndex(Me)
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Property Container As Object Implements IVB6Control.Container
    Get
      Return GetControlContainer(Me)
    End Get
    Set
      ChangeContainer(Me, Value)
    End Set
  End Property

  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Shadows ReadOnly Property Parent As Object Implements IVB6Control.Parent
    Get
      Return GetControlParent(Me)
    End Get
  End Property

  ''' <summary>
  ''' The Appearance property of MSWLess controls is supported by mapping it to the BorderStyle property.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Property Appearance As MSWLess.AppearanceConstants
    Get
      ' Only Fixed3D reads as 3D. None and FixedSingle both read as flat.
      If BorderStyle = BorderStyle.Fixed3D Then
        Return MSWLess.AppearanceConstants.wl3D
      Else
        Return MSWLess.AppearanceConstants.wlFlat
      End If
    End Get
    Set
      If Value <> MSWLess.AppearanceConstants.wl3D AndAlso Value <> MSWLess.AppearanceConstants.wlFlat Then
        InvalidPropertyValue(Nothing)
      End If
      BorderStyle = If(Value = MSWLess.AppearanceConstants.wl3D, BorderStyle.Fixed3D, BorderStyle.FixedSingle)
    End Set
  End Property

  ''' <summary>
  ''' The Object property is not supported in .NET and always returns a reference to the control.
  ''' It is kept only for compatibility with code originally ported to VB6. Avoid this property.
  ''' </summary>
  <System.Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
  <VB6Annotation(WarningID:=VB6WarningID.Object)>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public ReadOnly Property [Object] As Object
    Get
      Return Me
    End Get
  End Property

#End Region

#Region "List"

  Private IgnoreChangeEvent As Boolean

  ''' <summary>
  ''' The Style property is always set to 0-Standard for MSWLess LIistBox controls.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public ReadOnly Property Style As MSWLess.StyleListConstants
    Get
      Return MSWLess.StyleListConstants.wllStandard
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows ReadOnly Property Items As ListBox.ObjectCollection
    Get
      Return MyBase.Items
    End Get
  End Property

  ''' <summary>
  ''' The VB6 values for the MultiSelect property are different than those used by the .NET ListBox.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property MultiSelect As VBRUN.MultiSelectConstants
    Get
      ' One and None both read as vbMultiSelectNone. A SelectionMode of None therefore does not
      ' survive a round trip: setting vbMultiSelectNone gives One.
      Select Case SelectionMode
        Case Windows.Forms.SelectionMode.One, Windows.Forms.SelectionMode.None
          Return VBRUN.MultiSelectConstants.vbMultiSelectNone
        Case Windows.Forms.SelectionMode.MultiSimple
          Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
        Case Windows.Forms.SelectionMode.MultiExtended
          Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
      End Select
    End Get
    Set
      Select Case Value
        Case VBRUN.MultiSelectConstants.vbMultiSelectNone
          SelectionMode = Windows.Forms.SelectionMode.One
        Case VBRUN.MultiSelectConstants.vbMultiSelectSimple
          SelectionMode = Windows.Forms.SelectionMode.MultiSimple
        Case VBRUN.MultiSelectConstants.vbMultiSelectExtended
          SelectionMode = Windows.Forms.SelectionMode.MultiExtended
        Case Else
          InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ''' <summary>
  ''' Use the SelectedIndices collection if MultiSelect is set to 1 or 2.
  ''' </summary>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Default Public Shadows Property Selected(index As Int32) As Boolean
    Get
      Return GetSelected(index)
    End Get
    Set
      ' Only writes when the state actually changes, so setting an item to its current state
      ' does not trigger a selection change and its Click event.
      If GetSelected(index) <> Value Then
        SetSelected(index, Value)
      End If
    End Set
  End Property

  ''' <summary>
  ''' This property sets or returns the string value associated with the item at the db-based index position of the List property.
  ''' </summary>
  Public Property List(index As Int16) As String
    Get
      ' An index that is negative or past the end returns an empty string instead of raising an
      ' error. ItemData, by contrast, throws for the same indices.
      If index >= 0 AndAlso index < Items.Count Then
        ' The cast assumes every entry in Items is a ListBoxItem. Entries added through Items
        ' directly with another type would make List and ItemData throw.
        Return CType(Items(index), VB6WLList.ListBoxItem).Value
      End If
      Return ""
    End Get
    Set
      Try
        IgnoreChangeEvent = True
        ' An index equal to ListCount appends a new item, as the legacy control does. This check
        ' has to come before the range check, because that index is one past the end. An index
        ' of -1 is ignored without an error, and any other out-of-range index raises an error.
        If index = ListCount Then
          AddItem(Value)
        ElseIf index >= 0 AndAlso index < Items.Count Then
          CType(Items(index), VB6WLList.ListBoxItem).Value = Value
          ' Changing Value on the item object does not notify the ListBox. RefreshItem makes it
          ' read ToString again and redraw the row.
          Me.RefreshItem(index)
        ElseIf index <> -1 Then
          InvalidPropertyArrayIndex(Nothing)
        End If
      Finally
        IgnoreChangeEvent = False
      End Try
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public ReadOnly Property ListCount As Int32
    Get
      Return Items.Count
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property ListIndex As Int32
    Get
      ' -1 means no selection. Assigning -1 clears the selection.
      Return SelectedIndex
    End Get
    Set
      SelectedIndex = Value
    End Set
  End Property

  Public Overloads Sub Clear()
    IgnoreChangeEvent = True
    Items.Clear()
    ' After a clear, no item exists, so any stored NewIndex would be stale.
    m_NewIndex = -1
    IgnoreChangeEvent = False
  End Sub

  ''' <summary>
  ''' The MSWLess control has an index argument to use the method to insert an item at the specified position.
  ''' </summary>
  Public Sub AddItem(item As String, Optional index As Int16 = -1)
    Dim TempItem As VB6WLList.ListBoxItem = New VB6WLList.ListBoxItem     ' Create the tag object.
    TempItem.Value = FixNullString(item)
    Try
      IgnoreChangeEvent = True
      If index < 0 Then
        ' Items.Add returns an Int32 index, but NewIndex is Int16, so the index is wrapped the
        ' way a 16-bit signed value would wrap. For example, index 40000 gives 40000 Mod 65536 =
        ' 40000, which is above 32767, so it becomes 40000 - 65536 = -25536; index 65536 becomes
        ' 0. The conversion to Int16 that follows can therefore never overflow.
        Dim Pos As Int32 = Items.Add(TempItem) Mod 65536     ' This will also prevent integer overflow issues.
        If Pos > Int16.MaxValue Then Pos -= 65536
        m_NewIndex = CType(Pos, Int16)
      Else
        ' A non-negative index inserts at that position, and later items shift down. An index
        ' greater than Count makes Insert throw, and in that case NewIndex is left unchanged.
        Items.Insert(index, TempItem)
        m_NewIndex = index
      End If
    Finally
      IgnoreChangeEvent = False
    End Try
  End Sub

  ''' <summary>
  ''' In the MSWLess control the selection moves to the previous item when the current selected item is removed.
  ''' The Click event isn’t generated. The current .NET implementation is only an approximation.
  ''' </summary>
  Public Overloads Sub RemoveItem(index As Int16)
    Try
      IgnoreChangeEvent = True
      ' Must be worked out before RemoveAt, because once the item is removed the later items
      ' shift down and SelectedIndex changes.
      Dim RemovingSelItem As Boolean = index = SelectedIndex
      Items.RemoveAt(index)
      ' The selection only moves back in the multi-select modes, and only when the removed item
      ' was not the first. Removing item 0, or removing in single-select mode, leaves whatever
      ' selection the base ListBox keeps.
      If RemovingSelItem AndAlso MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone AndAlso index > 0 Then
        Dim NewIdx As Int32 = index - 1
        SelectedIndex = NewIdx
        ListIndex = NewIdx
        ' Setting SelectedIndex in a multi-select mode adds the item to the selection, so it is
        ' cleared again here. The previous item ends up as the current index but is not
        ' selected.
        If Selected(NewIdx) Then Selected(NewIdx) = False
      End If
    Finally
      IgnoreChangeEvent = False
    End Try
    ' Runs only when the removal succeeded. An index outside 0 to Count - 1 makes RemoveAt throw
    ' before this line is reached.
    m_NewIndex = -1
  End Sub

  ''' <summary>
  ''' Store the index of the new item when items are inserted at the end of list.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public ReadOnly Property NewIndex As Int16
    Get
      Return m_NewIndex
    End Get
  End Property
  Private m_NewIndex As Int16 = -1

  ''' <summary>
  ''' The ItemData property is an array of numbers associated with each item of the list.
  ''' </summary>
  Public Property ItemData(index As Int16) As Int32
    Get
      ' The index is not range-checked here. An invalid index throws from the Items collection.
      Return CType(Me.Items(index), ListBoxItem).ItemData
    End Get
    Set
      CType(Me.Items(index), ListBoxItem).ItemData = Value
    End Set
  End Property

#End Region

#Region "Events"

  ''' <summary>
  ''' The Scroll event occurs when a scroll arrow is clicked, when the scroll box is moved, or when a scroll bar is clicked.
  ''' </summary>
  Public Event Scroll As VB6EventHandler

  ' This procedure checks changes to the TopIndex property and fires the Scroll event if necessary.

  Protected Overrides Sub DefWndProc(ByRef m As Message)
    MyBase.DefWndProc(m)
    ' Base processing runs first, so TopIndex already reflects this message when it is compared.
    ' A message that turns out not to scroll costs nothing, because CheckScroll only raises
    ' Scroll if TopIndex has actually changed.
    If m.Msg = 32 OrElse m.Msg = &H20A Then   ' May this be a scroll action.
      CheckScroll()
    End If
  End Sub

  ''' <summary>
  ''' The order matters. The base SelectedIndexChanged event is raised first, then DataChanged is
  ''' marked and Click is raised. Changing the selection can bring a different item into view, so
  ''' the scroll check follows. The bound source is updated last, after the handlers have run.
  ''' This happens for selection changes made by code as well as by the user, except while
  ''' IgnoreChangeEvent is set, when only the base event is raised.
  ''' </summary>
  Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
    MyBase.OnSelectedIndexChanged(e)
    If IgnoreChangeEvent Then Return
    DataChanged = True
    VB6EventDispatcher.Raise(Me, "Click")
    CheckScroll()
    If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
  End Sub

  ' Keeps track of the SaveTopIndex variable and fires the Scroll event if needed.
  Private Sub CheckScroll()
    ' SaveTopIndex starts at 0, which matches a list that has not been scrolled, so no Scroll
    ' event is raised until TopIndex really moves.
    If SaveTopIndex <> TopIndex Then
      SaveTopIndex = TopIndex
      VB6EventDispatcher.Raise(Me, "Scroll")
    End If
  End Sub
  Private SaveTopIndex As Int32 = 0

#End Region

#Region "Data Class Group"

  ''' <summary>
  ''' The Columns property returns or sets the number of columns displayed by a ListBox control.
  ''' </summary>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property Columns As Int16
    Get
      If Not MultiColumn Then Return 0
      ' Reports how many columns fit in the current client width. For example, a width of 300
      ' with a ColumnWidth of 100 gives 3. Because the value is computed from the width,
      ' resizing the control changes what Columns reads, while ColumnWidth stays the same.
      Return CType(ClientRectangle.Width \ ColumnWidth, Int16)
    End Get
    Set
      If Value = 0 Then
        MultiColumn = False
      Else
        MultiColumn = True
        ' Divides the current client width evenly. For example, 300 pixels with Value 4 gives a
        ' ColumnWidth of 75. A later resize does not recompute ColumnWidth.
        ColumnWidth = ClientRectangle.Width \ Value
      End If
    End Set
  End Property

#End Region

#Region "Format Class Group"

  ''' <summary>
  ''' The Validate event occurs immediately before an object loses the focus. 
  ''' It doesn't occur when a Cancel command is used on a form.
  ''' </summary>
  Public Event Validate As VB6CancelEventHandler

  ' Capture the Validate event and dispatch it if needed.
  Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
    MyBase.OnValidating(e)
    DispatchValidate(Me, e)
  End Sub

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property Left As Single
    Get
      Return FromPixelX(Me, MyBase.Left, False)
    End Get
    Set
      MyBase.Left = ToPixelX(Me, Value, False)
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property Top As Single
    Get
      Return FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set
      MyBase.Top = ToPixelY(Me, Value, False, False)
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property Width As Single
    Get
      Return FromPixelX(Me, MyBase.Width, True)
    End Get
    Set
      MyBase.Width = ToPixelX(Me, Value, True)
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property Height As Single
    Get
      Return FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set
      MyBase.Height = ToPixelY(Me, Value, True, False)
    End Set
  End Property

  ''' <summary>
  ''' The Move method moves the control to a given location and optionally changes its size.
  ''' </summary>
  Public Overloads Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument, and the current value in legacy units is used
    ' in its place. Passing Single.MinValue explicitly has the same effect.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    ' All four bounds are applied in one call, so the control moves and resizes in a single
    ' layout pass instead of four.
    MyBase.SetBounds(ToPixelX(Me, left, False), ToPixelY(Me, top, False, False), ToPixelX(Me, width, True), ToPixelY(Me, height, True, False))
  End Sub

  ''' <summary>
  ''' The ZOrder method places a specified control at the front or back of the z-order within its graphical level.
  ''' </summary>
  Public Overloads Sub ZOrder(Optional position As Int32 = 0)
    VB6Utils.ZOrder(CType(Me, System.Windows.Forms.Control), position)
  End Sub

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property FontName As String
    Get
      Return Me.Font.Name
    End Get
    Set
      If Value <> FontName Then
        ' A Font cannot be changed in place, so a new one is built that keeps the current size
        ' and style. Assigning the same name again is skipped, so no new Font is created.
        Me.Font = New Drawing.Font(Value, Me.Font.Size, Me.Font.Style)
      End If
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property FontSize As Single
    Get
      Return Me.Font.Size
    End Get
    Set
      If Value <> FontSize Then
        ' Keeps the current name and style. Assigning the same size again is skipped.
        Me.Font = New Drawing.Font(Me.Font.Name, Value, Me.Font.Style)
      End If
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property FontBold As Boolean
    Get
      Return Me.Font.Bold
    End Get
    Set
      SetVB6FontStyle(Me, Drawing.FontStyle.Bold, Value)
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property FontItalic As Boolean
    Get
      Return Me.Font.Italic
    End Get
    Set
      SetVB6FontStyle(Me, Drawing.FontStyle.Italic, Value)
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property FontStrikethru As Boolean
    Get
      Return Me.Font.Strikeout
    End Get
    Set
      SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, Value)
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Shadows Property FontUnderline As Boolean
    Get
      Return Me.Font.Underline
    End Get
    Set
      SetVB6FontStyle(Me, Drawing.FontStyle.Underline, Value)
    End Set
  End Property

#End Region

#Region "Mouse Class Group"

  ''' <summary>
  ''' The Click event occurs for a ListBox control when the mouse is clicked or the Tab key is used to shift the focus to the control.
  ''' </summary>
  Public Shadows Event Click As VB6EventHandler

  ''' <summary>
  ''' DblClick event for the MSWLess ListBox firsts checks whether a valid item is double-clicked.
  ''' </summary>
  Public Event DblClick As VB6EventHandler

  ' This method overrides the default handler and fires the DblClick event if the test succeeds.
  Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    ' Works out which row was double-clicked from the vertical position, assuming every row is
    ' ItemHeight tall. For example, with TopIndex 5, ItemHeight 16 and Y 40, the row is 5 + 40 \
    ' 16 = 7. DblClick is raised only if that row exists, so double-clicking the empty area
    ' below the last item raises nothing.
    If Me.Items.Count > 0 AndAlso (Me.TopIndex + e.Y \ Me.ItemHeight) < Me.Items.Count Then
      VB6EventDispatcher.Raise(Me, "DblClick")
    End If
  End Sub

  ''' <summary>
  ''' The MouseDown event occurs when a mouse button is pressed, but only once if the button is held down. 
  ''' </summary>
  Public Shadows Event MouseDown As VB6MouseEventHandler

  ' This method overrides the default handler and fires the MouseDown event with customized arguments.
  Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseDown(e)
    DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  ''' <summary>
  ''' The MouseUp event occurs when a mouse button is released.
  ''' </summary>
  Public Shadows Event MouseUp As VB6MouseEventHandler

  ' This method overrides the default handler and fires the MouseUp event with customized arguments.
  Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseUp(e)
    DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  ''' <summary>
  ''' The MouseMove event occurs every time the mouse cursor moves.
  ''' </summary>
  Public Shadows Event MouseMove As VB6MouseEventHandler

  ' This method overrides the default handler and fires the MouseMove event with customized arguments.
  Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseMove(e)
    DispatchMouseEvent(Me, e, "MouseMove")
  End Sub
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DefaultValue(GetType(MSWLess.MousePointerConstants), "0")>
  Public Property MousePointer As MSWLess.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set
      ' The pointer and the icon together decide the cursor, so each setter passes the stored
      ' value of the other one.
      SetMouseCursor(Value, m_MouseIcon, Cursor)
      m_MousePointer = Value
    End Set
  End Property
  Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault

  <System.ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing)>
  <System.ComponentModel.Browsable(False)>
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray1)>
  Public Property MouseIcon As System.Drawing.Icon
    Get
      Return m_MouseIcon
    End Get
    Set
      SetMouseCursor(m_MousePointer, Value, Cursor)
      m_MouseIcon = Value
    End Set
  End Property
  Private m_MouseIcon As System.Drawing.Icon

  ''' <summary>
  ''' This property exposes the ToolTip text that appears automatically when the mouse hovers over the control. 
  ''' </summary>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Property ToolTipText As String
    Get
      Return GetTooltip(Me)
    End Get
    Set
      SetTooltip(Me, Value)
    End Set
  End Property

#End Region

#Region "KeyBoard Class Group"

  ''' <summary>
  ''' The KeyDown event occurs when a key is pressed while the control has the focus.
  ''' </summary>
  Public Shadows Event KeyDown As VB6KeyEventHandler

  ' This method overrides the default handler and fires the KeyDown event with customized arguments.
  Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyDown(e)
    DispatchKeyEvent(Me, "KeyDown", e)
  End Sub

  ''' <summary>
  ''' The KeyUp event occurs when a key is released while the control has the focus.
  ''' </summary>
  Public Shadows Event KeyUp As VB6KeyEventHandler

  ' This method overrides the default handler and fires the KeyUp event with customized arguments.
  Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyUp(e)
    DispatchKeyEvent(Me, "KeyUp", e)
  End Sub

  ''' <summary>
  ''' The KeyPress event occurs when a key is pressed while the control has the focus.
  ''' </summary>
  Public Shadows Event KeyPress As VB6KeyPressEventHandler

  ' This method overrides the default handler and fires the KeyPress event with customized arguments.
  Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    DispatchKeyPressEvent(Me, e)
  End Sub

#End Region

#Region "SetFocus Class Group"

  ''' <summary>
  ''' The SetFocus method moves the focus to the specified control.
  ''' </summary>
  Public Overloads Sub SetFocus()
    Me.Focus()
  End Sub

  ''' <summary>
  ''' The GotFocus event occurs when an object receives the focus.
  ''' </summary>
  Public Shadows Event GotFocus As VB6EventHandler

  ' This method overrides the internal handler to fire the GotFocus event. 
  Protected Overrides Sub OnGotFocus(e As EventArgs)
    MyBase.OnGotFocus(e)
    VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub

  ''' <summary>
  ''' The LostFocus event occurs when an object loses the focus.
  ''' </summary>
  Public Shadows Event LostFocus As VB6EventHandler

  ' This method overrides the internal handler to fire the LostFocus event.
  Protected Overrides Sub OnLostFocus(e As EventArgs)
    MyBase.OnLostFocus(e)
    VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

#End Region

#Region "TextBox Class Group"

  ''' <summary>
  ''' Instead of the TextAlign property you must use RightToLeft to obtain right aligned text.
  ''' </summary>
  <System.ComponentModel.DefaultValue(False)>
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
  <System.ComponentModel.Category("Appearance")>
  <System.ComponentModel.Localizable(True)>
  <System.ComponentModel.Browsable(True)>
  Public Shadows Property RightToLeft As Boolean
    Get
      Return GetRightToLeft(Me)
    End Get
    Set
      SetRightToLeft(Me, Value)
    End Set
  End Property

#End Region

#Region "DataBinding Class Group"

  ''' <summary>
  ''' In .NET, data binding is accomplished at the component level by using binding objects.
  ''' </summary>
  <System.ComponentModel.Browsable(False)>
  <System.Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
  <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
  Public Shadows ReadOnly Property DataBindings As VB6DataBindings
    Get
      Return Nothing
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
    Get
      Return m_DataChanged
    End Get
    Set
      m_DataChanged = Value
    End Set
  End Property
  Private m_DataChanged As Boolean = False

  <System.ComponentModel.Category("Data")>
  <System.ComponentModel.DefaultValue("")>
  Public Property DataField As String Implements IVB6BoundControl.DataField
    Get
      Return m_DataField
    End Get
    Set
      m_DataField = FixNullString0(Value)
      SetDataField(Me)
    End Set
  End Property
  Private m_DataField As String = ""

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  <System.ComponentModel.Browsable(False)>
  Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
    Get
      ' Created the first time it is read, so the getter never returns Nothing, even after
      ' Nothing has been assigned.
      If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
      Return m_DataFormat
    End Get
    Set
      m_DataFormat = Value
    End Set
  End Property
  Private m_DataFormat As VB6StdDataFormat

  <System.ComponentModel.DefaultValue("")>
  <System.ComponentModel.Category("Data")>
  Public Property DataMember As String Implements IVB6BoundControl.DataMember
    Get
      Return m_DataMember
    End Get
    Set
      m_DataMember = FixNullString0(Value)
      ' The real data source depends on both DataSource and DataMember, so changing either one
      ' resolves it again.
      SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
    End Set
  End Property
  Private m_DataMember As String = ""

  <System.ComponentModel.DefaultValue(GetType(Object), Nothing)>
  <System.ComponentModel.TypeConverterAttribute(GetType(DataSourceConverter))>
  <System.ComponentModel.Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <System.ComponentModel.Category("Data")>
  Public Shadows Property DataSource As Object Implements IVB6BoundControl.DataSource
    Get
      Return m_DataSource
    End Get
    Set
      m_DataSource = Value
      SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
    End Set
  End Property
  Private m_DataSource As Object = Nothing

#End Region

#Region "Format Class Group"

  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.DefaultValue("")>
  Public Property DataFormatValues As String
    Get
      Return m_DataFormatValues
    End Get
    Set
      m_DataFormatValues = SetDataFormatValues(Me, Value)
    End Set
  End Property
  Private m_DataFormatValues As String = ""

#End Region

#Region "Binding Interface Methods"

  ' Here we don't need real (public) methods and are using interface implementations.

  Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
    Get
      Return m_RealDataSource
    End Get
    Set
      m_RealDataSource = Value
    End Set
  End Property
  Private m_RealDataSource As IVB6DataSource = Nothing

  Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
    Get
      Return Me.Text
    End Get
    Set
      ' The bound value goes to Text, so a bound field is matched against the item text and not
      ' against ItemData.
      Me.Text = ValueToBoundProperty(Of String)(Value)
    End Set
  End Property

#End Region

#Region "Help"

  ''' <summary>
  ''' The HelpContextID property returns or sets an associated context number for an object. 
  ''' Used to provide context-sensitive Help for your application, a Help file must be available.
  ''' </summary>
  <System.ComponentModel.Localizable(True)>
  <System.ComponentModel.Category("Help")>
  <System.ComponentModel.DefaultValue(0)>
  Public Property HelpContextID As Int32
    Get
      Return m_HelpContextID
    End Get
    Set
      m_HelpContextID = Value
    End Set
  End Property
  Private m_HelpContextID As Int32

  ''' <summary>
  ''' The WhatsThisHelpID property returns or sets an associated context number for an object. Used to provide context-sensitive Help for your application.
  ''' For this property to work, a Help file must be available.
  ''' </summary>
  <System.ComponentModel.Localizable(True)>
  <System.ComponentModel.Category("Help")>
  <System.ComponentModel.DefaultValue(0)>
  Public Property WhatsThisHelpID As Int32
    Get
      Return m_WhatsThisHelpID
    End Get
    Set
      m_WhatsThisHelpID = Value
    End Set
  End Property
  Private m_WhatsThisHelpID As Int32

  ''' <summary>
  ''' This method opens a small window with the object's context-sensitive Help topic. 
  ''' It is equivalent to turning on the What's This mode at run time, clicking the object, and then turning off What's This.
  ''' </summary>
  Public Sub ShowWhatsThis()
    ShowWhatsThisHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  ' Override the handle to implement the HelpContext and WhatsThisHelpID properties.
  Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
    ' The base help handling runs only when ShowHelp reports that it did not show a topic.
    If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
      MyBase.OnHelpRequested(e)
    End If
  End Sub

#End Region

#Region "OLE Drag/Drop"

  ''' <summary>
  ''' The OLEDragMode property determines whether your application controls an OLE drag and drop operation or if the container handles the operation.
  ''' </summary>
  <System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDragConstants), "0")>
  <System.ComponentModel.Category("Behavior")>
  <System.ComponentModel.Localizable(True)>
  Public Property OLEDragMode As VBRUN.OLEDragConstants
    Get
      Return m_OLEDragMode
    End Get
    Set
      SetOLEDragMode(Me, Value, m_OLEDragMode, AddressOf Control_MouseMove)
    End Set
  End Property
  Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

  ''' <summary>
  ''' The OLEStartDrag event is generated when a manual OLE drag action is started. Manual drag mode is the default mode.
  ''' </summary>
  Public Event OLEStartDrag As VB6OLEStartDragEventHandler
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
  Public Event OLEDragOver As VB6OLEDragOverEventHandler
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
  Public Event OLEDragDrop As VB6OLEDragDropEventHandler
  Public Event OLESetData As VB6OLESetDataEventHandler

  ''' <summary>
  ''' Causes an OLE drag event to occur.
  ''' </summary>
  Public Sub OLEDrag()
    StartOLEDragDrop(Me, Nothing)
  End Sub

  ''' <summary>
  ''' The OLEDropMode property is mapped to the AllowDrop property.
  ''' </summary>
  <System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
  <System.ComponentModel.Category("Behavior")>
  <System.ComponentModel.Localizable(True)>
  Public Property OLEDropMode As VBRUN.OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set
      m_OLEDropMode = Value
      ' Any drop mode other than None turns on AllowDrop.
      Me.AllowDrop = Value <> VBRUN.OLEDropConstants.vbOLEDropNone
    End Set
  End Property
  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

  ' Capture the DragEnter event.
  Protected Overrides Sub OnDragEnter(e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(e)
    ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
  End Sub

  ' Capture the DragOver event.
  Protected Overrides Sub OnDragOver(e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(e)
    ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
  End Sub

  ' Capture the DragLeave event.
  Protected Overrides Sub OnDragLeave(e As EventArgs)
    MyBase.OnDragLeave(e)
    Dim DumbArg As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    ProcessDragOver(DumbArg, VBRUN.DragOverConstants.vbLeave)
  End Sub

  ' Capture the DragDrop event.
  Protected Overrides Sub OnDragDrop(e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragDrop(e)
    ProcessDragDrop(e)
  End Sub

  ' Handle the DragOver event for the underlying control. 
  Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
    DispatchOLEDragOverEvent(Me, e, state)
  End Sub

  ' Handle the DragDrop event for the underlying control. 
  Private Sub ProcessDragDrop(e As DragEventArgs)
    DispatchOLEDragDropEvent(Me, e)
  End Sub

  ' This is the default MouseMove event handler that checks whether an automatic OLE drag is required.
  Private Sub Control_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    ' The actual check is done by CheckAutomaticOLEDrag, which is given the current OLEDragMode.
    CheckAutomaticOLEDrag(Me, OLEDragMode, e)
  End Sub

  Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
    ' Create a new string with all the selected items, separated by Environment.NewLine.
    Dim sb As New System.Text.StringBuilder
    ' Each selected item is written followed by a line break. A single SelectedIndex found
    ' outside SelectedIndices is written without one.
    If SelectedIndices.Count > 0 Then
      For Each i As Int16 In SelectedIndices
        sb.AppendLine(List(i))
      Next
    ElseIf SelectedIndex >= 0 Then
      sb.Append(List(CType(SelectedIndex, Int16)))
    End If
    ' With nothing selected, or only one selected item whose text is empty, no drag data is
    ' produced, and data and effects are left as they were passed in.
    If sb.Length = 0 Then Exit Sub
    data.SetData(sb.ToString, VBRUN.ClipBoardConstants.vbCFText)
    ' Both copy and move are offered to the drop target.
    effects = VBRUN.OLEDropEffectConstants.vbDropEffectCopy Or _
              VBRUN.OLEDropEffectConstants.vbDropEffectMove
  End Sub

  Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
    effects = VBRUN.OLEDropEffectConstants.vbDropEffectCopy Or _
              VBRUN.OLEDropEffectConstants.vbDropEffectMove
  End Sub

  ''' <summary>
  ''' The items are not removed from this list after a completed move.
  ''' </summary>
  Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    ' Do nothing.
  End Sub

#End Region

#Region "Drag/Drop"

  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
  <System.ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing)>
  <System.ComponentModel.Category("DragDrop")>
  Public Property DragIcon As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
    Get
      Return m_DragIcon
    End Get
    Set
      m_DragIcon = Value
    End Set
  End Property
  Private m_DragIcon As System.Drawing.Bitmap = Nothing

  ' Drag mode property and related methods.
  <System.ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
  <System.ComponentModel.Category("DragDrop")>
  Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
    Get
      Return m_DragMode
    End Get
    Set
      SetDragMode(Me, Value, m_DragMode, AddressOf Control_MouseMoveDD)
    End Set
  End Property
  Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

  Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
    StartDragDrop(Me, action)
  End Sub
  ''' <summary>
  ''' These events use the legacy argument types, so they shadow the DragDrop and DragOver events
  ''' of the base control.
  ''' </summary>
  Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
  Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

  ' Default handler for the mouse move event that check whether an automatic drag & drop is required.
  Private Sub Control_MouseMoveDD(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    CheckAutomaticDrag(Me, e, Nothing)
  End Sub

#End Region

#Region "Conversions"

  ''' <summary>
  ''' Lets a VB6Variant be assigned directly to a VB6WLList variable and back, as legacy code
  ''' does.
  ''' </summary>
  Public Shared Widening Operator CType(var As VB6Variant) As VB6WLList
    Return VB6Variant.ConvertToType(Of VB6WLList)(var)
  End Operator

  Public Shared Widening Operator CType(obj As VB6WLList) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6WLList)(obj)
  End Operator

#End Region

End Class
