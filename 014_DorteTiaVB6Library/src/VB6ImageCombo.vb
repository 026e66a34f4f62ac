' Emulates a VB6 image combo box as an owner-drawn Windows Forms ComboBox. OnDrawItem paints each
' row from the 1-based ComboItems collection, adding an optional image from the attached image
' list and a per-item indent. Native ComboBox notifications are overridden and passed on as
' VB6-style events (Click, Change, DropDown, mouse, key, focus, validation, drag and drop) through
' VB6EventDispatcher and VB6Utils helpers. Position and size properties convert between pixels and
' the container's VB6 units. OnSelectedIndexChanged and OnTextChanged share saveSelectedIndex to
' decide whether a text change raises Change. Data binding reads and writes Text against a
' resolved data source and writes back when the control loses focus.
Imports DorteTia.VB6Library.Events
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Management
Imports System.Windows.Forms


#Const ImplementDataBinding = True


''' <summary>
''' The VB6ImageCombo class implements a ComboBox combining features from both the VB6 standard Combo control and
''' the Microsoft MSComctlLib ImageCombo control.
''' </summary>
''' <remarks>
''' The control is implemented as a standard .NET ComboBox. This allows using direct drawing of images and re-using
''' the existing Windows API management already built-in into .NET.
''' </remarks>
<ToolboxItem(True)>
<VB6Object("MSComctlLib.ImageCombo", AlternateName:="MSComctlLib.ImageComboCtl.2", IgnoreMembers:="", TranslateProperties:="Locked=Locked6")>
<DefaultEvent("Change")>
Public Class VB6ImageCombo
   Inherits ComboBox
   Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

   ' ****************************************************************************************************************
#Region "1. Construction and Destruction of the Control"

   ''' <summary>
   ''' Windows Forms raises DrawItem only in an owner-draw mode, so OwnerDrawFixed is set here.
   ''' Without it OnDrawItem never runs and no images or indents appear. Fixed mode also means every
   ''' row shares one ItemHeight, which the ImageList setter adjusts.
   ''' </summary>
   Public Sub New()
      MyBase.New()
      MyBase.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
   End Sub


   ' ****************************************************************************************************************
   '   .NET Overhead to ensure a correct repaint
   '
   ' This code is required in order to emulate the image drawing in VB6
   ' ****************************************************************************************************************
   #Region ".NET Overhead to ensure a correct repaint"

   ''' <summary>
   ''' Paints one row: background and focus rectangle first, then the optional image at the row's
   ''' top-left corner, then the item text to the right of the image. The same routine paints both
   ''' the drop-down rows and the edit portion.
   ''' </summary>
   Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
      MyBase.OnDrawItem(e)
      e.DrawBackground()
      e.DrawFocusRectangle()

      ' An index of -1 means there is no item to paint, for example an edit portion with nothing
      ' selected. The background has already been painted, so the box stays blank.
      If e.Index < 0 Then Exit Sub
      ' ComboItems is 1-based while the list index is 0-based, so row 0 is drawn from
      ' ComboItems(1).
      Dim comboItem As VB6ComboItem = ComboItems(e.Index + 1)

      Dim x As Integer = e.Bounds.Left
      Dim y As Integer = e.Bounds.Top

      ' The indent applies only to rows in the drop-down list, not to the edit portion. Each
      ' indentation level is 10 pixels, so an item with Indentation 2 starts 20 pixels to the
      ' right.
      If (e.State And DrawItemState.ComboBoxEdit) = 0 Then
         x = x + comboItem.Indentation * 10
      End If

      Dim image As Object = comboItem.Image
      ' A selected row uses SelImage when one is assigned; otherwise it falls back to Image. An
      ' unselected row always uses Image.
      If (e.State And DrawItemState.Selected) <> 0 AndAlso comboItem.SelImage IsNot Nothing Then
         image = comboItem.SelImage
      End If

      ' FindItem below searches for the converted value, not the raw Image or SelImage reference.
      image = VB6Utils.ConvertImageListIndex(image, False)

      Dim imageIndex As Integer
      ' An image is drawn only when both an image list and an image are present. FindItem returns
      ' a 1-based Index, while the underlying ImageList.Draw takes a 0-based index, hence the -1.
      ' The text is then shifted by the image width; for example, 16-pixel images move the text
      ' from x to x + 16.
      If ImageList IsNot Nothing AndAlso image IsNot Nothing Then
         imageIndex = ImageList.ListImages.FindItem(image, False).Index
         ImageList.ImageList.Draw(e.Graphics, x, y, imageIndex - 1)
         x = x + ImageList.ImageList.ImageSize.Width
      End If

      ' e.ForeColor already reflects the row's selected state, so selected text uses the highlight
      ' color. The Using block disposes the brush after each row.
      Using br As New SolidBrush(e.ForeColor)
         e.Graphics.DrawString(comboItem.Text, e.Font, br, x, y)
      End Using
   End Sub

   #End Region

#End Region


   ' ****************************************************************************************************************
#Region "3. VB Runtime compatibility"


   ' ****************************************************************************************************************
   '  3.1 Access the native .NET object
   '
   '
   ' ****************************************************************************************************************
   #Region "3.1 Access the native .NET object"

   ''' <summary>
   ''' Returns the native .NET object of the VB6 control.
   ''' </summary>
   ''' <value>Always returns the control itself.</value>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property NetObject() As ComboBox
      Get
         ' The control itself is the ComboBox, so no wrapped object exists to return.
         Return Me
      End Get
   End Property

   #End Region

   ' ----------------------------------------------------------------------------------------------------------------
   ' The compatibility class does not implement the following properties:
   ' - CausesValidation  (to be done)
   ' - HWND              (VB6 only)
   ' - OLEDropDrop       (to be done)
   ' ----------------------------------------------------------------------------------------------------------------

   ' ****************************************************************************************************************
   '  3.x Control management
   '
   ' ****************************************************************************************************************
   #Region "3.x Control management"

   ''' <summary>
   ''' Gets or sets the name of the object.
   ''' </summary>
   ''' <value>The name of the object.</value>
   ''' <remarks>
   ''' <y>undoComboBoxName</y>
   ''' </remarks>
   Public Shadows Property Name() As String Implements IVB6Component.Name
      Get
         ' Shadows the base Name only so that it can implement IVB6Component.Name; reads and
         ' writes go straight to the base property.
         Return MyBase.Name
      End Get
      Set(ByVal value As String)
         MyBase.Name = value
      End Set
   End Property

   ''' <summary>
   ''' Returns the index of a control within a control array.
   ''' </summary>
   ''' <value>The index of the control within a control array.</value>
   ''' <remarks>
   ''' <y>gettable undoComboBoxIndex</y>
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property Index() As Short Implements IVB6Component.Index
      Get
         ' The index is not stored in the control; each read asks VB6Utils.GetControlIndex to
         ' compute it again.
         Return VB6Utils.GetControlIndex(Me)
      End Get
   End Property

   ''' <summary>
   ''' Returns the container of a control.
   ''' </summary>
   ''' <value>The reference to the container of a control.</value>
   ''' <remarks>
   ''' <y>gettable undoComboBoxContainer</y>
   ''' Unlike in VB6 runtime, the container property is also settable at runtime.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Overloads Property Container() As Object Implements IVB6Control.Container
      Get
         ' Both directions go through VB6Utils. The setter moves the control to another container
         ' at run time.
         Return VB6Utils.GetControlContainer(Me)
      End Get
      Set(ByVal value As Object)
         VB6Utils.ChangeContainer(Me, value)
      End Set
   End Property

   ''' <summary>
   ''' Gets the parent form of the object.
   ''' </summary>
   ''' <value>The reference to the parent form of the control.</value>
   ''' <remarks>
   ''' <y>Parent;undoComboBox</y>
   ''' In VB6, all windowless controls (such as Menu, Timer, Shape and Line) are autmatically delegating to the first
   ''' parent container, if the container is a PictureBox or UserControl. This way, the parent property refers to the
   ''' topmost container of the control.
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Overloads ReadOnly Property Parent() As Object Implements IVB6Component.Parent
      Get
         ' The VB6-style parent is resolved by VB6Utils.GetControlParent rather than taken from
         ' the base Control.Parent.
         Return VB6Utils.GetControlParent(Me)
      End Get
   End Property

   #End Region

   ' ****************************************************************************************************************
   '  3.x New ComboBox properties defined by the VB6 ImageCombo
   '
   ' ****************************************************************************************************************
   #Region "3.x New ComboBox properties defined by the VB6 ImageCombo"

   Private m_Locked As Boolean = False

   ''' <remarks>
   ''' #y undoComboBoxLocked
   ''' </remarks>
   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Property Locked() As Boolean
      Get
         ' The getter reports Locked straight from DropDownStyle. DropDownList blocks typing in
         ' the edit portion. Setting Locked to False always switches the style to DropDown, even
         ' if it was something else before.
         Return MyBase.DropDownStyle = ComboBoxStyle.DropDownList
      End Get
      Set(ByVal value As Boolean)
         m_Locked = value
         If value = True Then
            MyBase.DropDownStyle = ComboBoxStyle.DropDownList
         Else
            MyBase.DropDownStyle = ComboBoxStyle.DropDown
         End If
      End Set
   End Property

   ''' <remarks>
   ''' #y undoComboBoxLocked
   ''' </remarks>
   <Category("Behavior"), Localizable(True)> _
   <DefaultValue(False), RefreshProperties(System.ComponentModel.RefreshProperties.All)> _
   Public Property Locked6() As Boolean
      Get
         ' Locked6 is the designer-visible alias. The class attribute maps the VB6 Locked property
         ' name to Locked6, and both read and write the same DropDownStyle.
         Return Locked
      End Get
      Set(ByVal value As Boolean)
         Locked = value
      End Set
   End Property

   Private m_ImageList As VB6ImageList

   ''' <summary>
   ''' Besides storing the list, the setter sets ItemHeight to the height of the first image, so
   ''' each fixed-height row fits one image; for example, 16x16 images give 16-pixel rows. Assigning
   ''' Nothing, or a list with no images, leaves ItemHeight as it was.
   ''' </summary>
   <Category("Behavior"), Localizable(True)> _
   <DefaultValue(GetType(VB6ImageList), Nothing)> _
   Public Property ImageList() As VB6ImageList
      Get
         Return m_ImageList
      End Get
      Set(ByVal value As VB6ImageList)
         m_ImageList = value
         If value IsNot Nothing AndAlso value.ImageList.Images.Count > 0 Then
            MyBase.ItemHeight = value.ImageList.Images(0).Height
         End If
      End Set
   End Property

   ''' <summary>
   ''' The collection is created together with the control and receives the control as its owner.
   ''' OnDrawItem and SelectedItem index into it 1-based.
   ''' </summary>
   Dim m_ComboItems As New VB6ComboItems(Me)

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property ComboItems() As VB6ComboItems
      Get
         Return m_ComboItems
      End Get
   End Property

   ''' <summary>
   ''' This value is only stored and returned. OnDrawItem indents each row by the item's own
   ''' Indentation, not by this property.
   ''' </summary>
   Private m_Indentation As Short

   <Category("Appearance"), Localizable(True)> _
   <DefaultValue(CShort(0))> _
   Public Property Indentation() As Short
      Get
         Return m_Indentation
      End Get
      Set(ByVal value As Short)
         m_Indentation = value
      End Set
   End Property

   ''' <summary>
   ''' Converts between the 0-based SelectedIndex and the 1-based collection: SelectedIndex 2
   ''' returns ComboItems(3), and no selection returns Nothing. The setter clears the selection for
   ''' Nothing and otherwise assigns value.Index - 1. It writes SelectedIndex only when that number
   ''' differs, so re-selecting the current item does not assign it again.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Property SelectedItem() As VB6ComboItem
      Get
         If SelectedIndex < 0 Then Return Nothing
         Return ComboItems(SelectedIndex + 1)
      End Get
      Set(ByVal value As VB6ComboItem)
         If value Is Nothing Then
            SelectedIndex = -1
         ElseIf value.Index - 1 <> SelectedIndex Then
            SelectedIndex = value.Index - 1
         End If
      End Set
   End Property

   ''' <summary>
   ''' Hidden from the designer but still settable in code. Switching away from an owner-draw mode
   ''' stops OnDrawItem from being called, so images and indents would no longer be drawn.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property DrawMode() As System.Windows.Forms.DrawMode
      Get
         Return MyBase.DrawMode
      End Get
      Set(ByVal value As System.Windows.Forms.DrawMode)
         MyBase.DrawMode = value
      End Set
   End Property

   #End Region

#End Region   ' 3. VB Runtime compatibility


   ' ****************************************************************************************************************
#Region "4. Event implementation"


   ' ****************************************************************************************************************
   '  4.1 Change
   '  
   '
   ' ****************************************************************************************************************
   #Region "4.1 Change"

   ''' <summary>
   ''' Raised by name through VB6EventDispatcher from FireChangeEvent, not by RaiseEvent.
   ''' </summary>
   Public Shadows Event Change As VB6EventHandler

   Private IgnoreChangeEvent As Boolean
   ''' <summary>
   ''' Starts at -1 to match a control with no selection. After that it holds the SelectedIndex seen
   ''' by the last OnSelectedIndexChanged or the last text change that raised Change.
   ''' </summary>
   Private saveSelectedIndex As Integer = -1

   Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
      ' Set before the early exit below, so every text change marks the bound value as changed,
      ' even one that raises no Change.
      DataChanged = True

      ' Change is raised only while SelectedIndex still equals the value recorded by
      ' OnSelectedIndexChanged, or while no item is selected. When it differs and an item is
      ' selected, this text change raises neither TextChanged nor Change.
      If MyBase.SelectedIndex <> Me.saveSelectedIndex AndAlso MyBase.SelectedIndex <> -1 Then Exit Sub

      ' Records the index before the events fire, so the next text change is compared with the
      ' selection that was current when Change was last raised.
      Me.saveSelectedIndex = MyBase.SelectedIndex
      MyBase.OnTextChanged(e)
      FireChangeEvent()
   End Sub

   Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
      ' The index is saved before the base handler and Click run. A text change caused during or
      ' after this selection change is therefore compared with the new index and can still raise
      ' Change.
      Me.saveSelectedIndex = MyBase.SelectedIndex

      MyBase.OnSelectedIndexChanged(e)
      ' A selection change is passed on as the VB6 Click event; no mouse click is involved.
      VB6EventDispatcher.Raise(Me, "Click")
   End Sub

   ''' <summary>
   ''' Protected Friend lets other code in the same assembly raise Change as well as OnTextChanged.
   ''' </summary>
   Protected Friend Sub FireChangeEvent()
      VB6EventDispatcher.Raise(Me, "Change")
   End Sub

   #End Region

   ' ****************************************************************************************************************
   '  4.2 DropDown
   '  
   '
   ' ****************************************************************************************************************
   #Region "4.2 DropDown"

   ''' <summary>
   ''' Returns the first item visible in the drop-down list. An empty collection returns Nothing
   ''' before the window handle is touched.
   ''' </summary>
   Public Function GetFirstVisible() As VB6ComboItem
      If ComboItems.Count = 0 Then Return Nothing

      Dim api As System.Windows.Forms.Message = New System.Windows.Forms.Message

      ' Emulate an API call
      api.HWnd = Me.Handle
      '#define CB_GETTOPINDEX              0x015b
      api.Msg = &H15B
      ' The message is handled by the default window procedure, and its answer comes back in
      ' api.Result instead of through a return value.
      DefWndProc(api)

      Dim result As Integer = api.Result.ToInt32()

      ' The message answers with a 0-based top index, so a top index of 4 returns ComboItems(5). A
      ' negative answer signals an error and yields Nothing.
      If result >= 0 Then Return ComboItems(result + 1)

      Return Nothing
   End Function

   Public Shadows Event DropDown As VB6EventHandler

   ''' <summary>
   ''' The base handler runs first so that .NET DropDown subscribers see the event before the VB6
   ''' DropDown is raised.
   ''' </summary>
   Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
      MyBase.OnDropDown(e)
      VB6EventDispatcher.Raise(Me, "DropDown")
   End Sub

   #End Region

   ' ****************************************************************************************************************
   '  4.3 Scroll
   '
   ' The ComboBox scroll event is hidden because of the following reasons:
   ' - It is not clear whether this event is compatible to the TextBox scroll event. No tests were conducted.
   '   Furthermore, the event is not documented.
   ' - With Windows XP, the default ComboBox behaviour changed so that the drop-down box of the ComboBox
   '   automatically expands to get a minimum size, even if the control size does not permit this size. With the
   '   scroll event, the ComboBox control will not expand and the user would not be able to click on an item.
   '
   ' The resulting event is unstable and unusable, so it is not part of the class.
   ' ****************************************************************************************************************
   #Region "4.3 Scroll"
   #End Region

   ' ****************************************************************************************************************
   '  4.4 SelStartEqual
   '
   ' The event is hidden because there is currently no mechanism for the implementation.
   ' ****************************************************************************************************************
   #Region "4.4 SelStartEqual"
   #End Region

   ' ****************************************************************************************************************
#End Region   ' 4. Event implementation


   ' ****************************************************************************************************************
#Region "5. Public Methods of the Combo Box Control"

   ' ****************************************************************************************************************
   '  5.1 All VB6 ComboBox methods hidden behind properties
   ' 
   ' Unused inherited methods are hidden from intellisense.
   ' ****************************************************************************************************************


   ' ****************************************************************************************************************
   '  5.2 New combo box methods
   '
   ' ****************************************************************************************************************
   #Region "5.2 New combo box methods"
   #End Region

#End Region ' 5. Public Methods of the Combo Box Control


   ' ****************************************************************************************************************
#Region "6. Public properties of the Combo Box Control"


   ' ****************************************************************************************************************
   '  Text property aliases
   '
   ' In order to ensure compatibility with VB6, the following TextBox properties must be redirected to the
   ' corresponding ComboBox properties
   ' ****************************************************************************************************************
   #Region "Text property aliases and external redirects"

   ''' <summary>
   ''' SelLength, SelStart and SelText only rename the base selection members of the edit portion
   ''' for VB6 callers. Assigning SelText replaces the current selection with the given text after
   ''' it passes through Functions.FixNullString.
   ''' </summary>
   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Property SelLength() As Integer
      Get
         Return MyBase.SelectionLength
      End Get
      Set(ByVal value As Integer)
         MyBase.SelectionLength = value
      End Set
   End Property

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Property SelStart() As Integer
      Get
         Return MyBase.SelectionStart
      End Get
      Set(ByVal value As Integer)
         MyBase.SelectionStart = value
      End Set
   End Property

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Property SelText() As String
      Get
         Return MyBase.SelectedText
      End Get
      Set(ByVal value As String)
         MyBase.SelectedText = Functions.FixNullString(value)
      End Set
   End Property

   #End Region


   ' ****************************************************************************************************************
#End Region ' 6. Public properties of the Combo Box Control


   ' ****************************************************************************************************************
#Region "7. Common Control Methods and Events (The entire control is picked from the VB6Library project...)"


   ' ****************************************************************************************************************
   '  Validation
   '
   ' ****************************************************************************************************************
   #Region "The Validate Event and Method"

   Public Shadows Event Validate As VB6CancelEventHandler

   ''' <summary>
   ''' The base Validating event runs first, then VB6Utils.DispatchValidate receives the same
   ''' CancelEventArgs. A VB6 Validate handler can therefore still cancel after .NET handlers have
   ''' run.
   ''' </summary>
   Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
      MyBase.OnValidating(e)
      VB6Utils.DispatchValidate(Me, e)
   End Sub

   #End Region

   ' ****************************************************************************************************************
   '  3.1 Position and size
   '
   ' ****************************************************************************************************************
   #Region "3.1 Position and size"

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Overloads Property Left() As Single
      Get
         ' Left and Top convert between pixels and the container's VB6 units. The Boolean argument
         ' is False for the position properties and True for Width and Height, which is the only
         ' difference in how the two pairs call VB6Utils.
         Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
      End Set
   End Property

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Overloads Property Top() As Single
      Get
         Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
      End Set
   End Property

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Overloads Property Width() As Single
      Get
         ' Width and Height pass True to the same conversion helpers used by Left and Top. Reads
         ' convert from pixels; writes convert back to pixels.
         Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
      End Get
      Set(ByVal value As Single)
         MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
      End Set
   End Property

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Overloads Property Height() As Single
      Get
         Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
      End Get
      Set(ByVal value As Single)
         MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
      End Set
   End Property

   ''' <summary>
   ''' Single.MinValue marks an omitted argument, which is then filled from the current property
   ''' value in VB6 units. All four values are converted to pixels and applied in one SetBounds
   ''' call. For example, Move(120) changes only the left position. Passing Single.MinValue
   ''' explicitly behaves like omitting the argument.
   ''' </summary>
   Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
                             Optional ByVal width As Single = Single.MinValue, _
                             Optional ByVal height As Single = Single.MinValue)
      If top = Single.MinValue Then top = Me.Top
      If width = Single.MinValue Then width = Me.Width
      If height = Single.MinValue Then height = Me.Height

      MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
                       VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
   End Sub

   ''' <summary>
   ''' The position argument is passed unchanged to VB6Utils.ZOrder; the default 0 is used when the
   ''' caller gives none.
   ''' </summary>
   Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
      VB6Utils.ZOrder(Me, position)
   End Sub

   #End Region

   ' ****************************************************************************************************************
   '  3.2 Mouse pointer
   '
   ' ****************************************************************************************************************
   #Region "3.2 Mouse pointer"

   ''' <summary>
   ''' Holds the VB6 pointer constant separately because the base Cursor cannot express VB6 pointer
   ''' values. VB6Utils.SetMouseCursor derives the actual cursor from this constant together with
   ''' m_MouseIcon.
   ''' </summary>
   Private m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault

   ''' <summary>
   ''' Returns or sets the type of mouse pointer displayed when over part of an object.
   ''' </summary>
   ''' <value>The type of the mousepointer to be used.</value>
   <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")> _
   <Browsable(False)> _
   Public Overloads Property MousePointer() As MSComctlLib.MousePointerConstants
      Get
         Return m_MousePointer
      End Get
      Set(ByVal value As MSComctlLib.MousePointerConstants)
         ' The cursor is rebuilt from the new pointer and the icon already stored, and only then
         ' is the pointer recorded.
         VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.[Cursor])
         m_MousePointer = value
      End Set
   End Property

   Private m_MouseIcon As System.Drawing.Icon = Nothing

   ''' <summary>
   ''' Returns or sets a custom mouse icon.
   ''' </summary>
   ''' <value>The custom mouse icon to be used in the <c>MousePointer</c> properties set to VB6MousePointerConstants.ccCustom.</value>
   <DefaultValue(GetType(System.Drawing.Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
   <Browsable(False)> _
   Public Overloads Property MouseIcon() As System.Drawing.Icon
      Get
         Return m_MouseIcon
      End Get
      Set(ByVal value As System.Drawing.Icon)
         ' Setting the icon reapplies the current pointer with the new icon, so the cursor stays
         ' consistent whichever of the two properties is assigned last.
         VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.[Cursor])
         m_MouseIcon = value
      End Set
   End Property

   #End Region

   ' ****************************************************************************************************************
   '  3.3 Mouse events
   '
   ' ****************************************************************************************************************
   #Region "3.3 Mouse events"


   ''' <summary>
   ''' Click is raised from OnSelectedIndexChanged when the selection changes, not from a mouse
   ''' click override.
   ''' </summary>
   Public Shadows Event Click As VB6EventHandler
   Public Shadows Event DblClick As VB6EventHandler

   ''' <summary>
   ''' In each mouse override below, the base handler runs first so .NET subscribers see the event
   ''' before the VB6 event is dispatched.
   ''' </summary>
   Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseDoubleClick(e)
      VB6EventDispatcher.Raise(Me, "DblClick")
   End Sub

   Public Shadows Event MouseDown As VB6MouseEventHandler

   Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseDown(e)
      ' VB6Utils.DispatchMouseEvent receives the event name as a string together with the .NET
      ' arguments and converts them into the VB6 MouseDown form.
      VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
   End Sub

   Public Shadows Event MouseUp As VB6MouseEventHandler

   Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseUp(e)
      VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
   End Sub

   Public Shadows Event MouseMove As VB6MouseEventHandler

   Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
      MyBase.OnMouseMove(e)
      VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
   End Sub

   #End Region

   ' ****************************************************************************************************************
   '  3.4 Text bubble parameters
   '
   ' ****************************************************************************************************************
   #Region "3.4 Text bubble parameters"

   ''' <summary>
   ''' This property sets or returns the text to be displayed in the control's TipText (Microsoft Windows 95 &amp; Windows NT 4.0).
   ''' </summary>
   ''' <value>Text to be displayed in the tip text control.</value>
   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Property ToolTipText() As String
      Get
         ' The tooltip text is kept and applied by VB6Utils rather than by a field in this class.
         Return VB6Utils.GetTooltip(Me)
      End Get
      Set(ByVal value As String)
         VB6Utils.SetTooltip(Me, value)
      End Set
   End Property

   #End Region

   ' ****************************************************************************************************************
   '  3.5 Keyboard Events and functions
   '
   ' ****************************************************************************************************************
   #Region "3.5 Keyboard Events and functions"


   Public Shadows Event KeyDown As VB6KeyEventHandler

   ''' <summary>
   ''' Keyboard events follow the same order as mouse events: base handler first, then the VB6
   ''' dispatch. KeyPress uses its own dispatcher because its arguments carry a character instead of
   ''' a key code.
   ''' </summary>
   Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
      MyBase.OnKeyDown(e)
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

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Property [hWnd]() As Integer
      Get
         ' Returns the window handle as an Integer through VB6Utils.GetControlHandle.
         Return VB6Utils.GetControlHandle(Me)
      End Get
   End Property

   ' ****************************************************************************************************************
   '  3.8 UserControl and Form methods
   '
   ' ****************************************************************************************************************
   #Region "OBSOLETE Form and UserControl methods"

   ''' <summary>
   ''' Returns a reference to the control itself.
   ''' </summary>
   <VB6Annotation(WarningID:=VB6WarningID.[Object])> _
   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")> _
   Public ReadOnly Shadows Property [Object]() As Object
      Get
         ' Kept only so that VB6 code using the Object property still compiles. It returns the
         ' control itself, and the Obsolete attribute warns every caller.
         Return Me
      End Get
   End Property

   #End Region

   ' ****************************************************************************************************************
   '  3.9 Focused Control behaviour
   '
   ' ****************************************************************************************************************
   #Region "3.9 Focused Control behaviour"

   Public Sub SetFocus()
      ' Calls Focus for VB6 callers and ignores its Boolean result, so a control that cannot take
      ' focus fails silently.
      Me.Focus()
   End Sub

   Public Shadows Event GotFocus As VB6EventHandler

   ''' <summary>
   ''' GotFocus and LostFocus raise the base .NET event first, then the VB6 event of the same name.
   ''' </summary>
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


#End Region   ' 7 Common Control Methods


   ' ****************************************************************************************************************
#Region "8. ComboBox Only Control Methods (Equivalent to the methods in the ComboBoxControl only...)"
#End Region


   ' ****************************************************************************************************************
#Region "9. Data Binding Properties"


#If ImplementDataBinding = True Then

   ' ****************************************************************************************************************
   '  9.1 Data Changed
   '     Indicates whether a change of the bound object is a data change
   ' ****************************************************************************************************************
   #Region "9.1 Data Changed"

   ''' <exclude />
   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
      Get
         ' Within this class only OnTextChanged sets the flag, and it does so on every text
         ' change. It returns to False only when a caller assigns it.
         Return actDataChanged
      End Get
      Set(ByVal value As Boolean)
         actDataChanged = value
      End Set
   End Property
   Private actDataChanged As Boolean = False

   #End Region

   ' ****************************************************************************************************************
   '  9.2 Data Field
   '  
   ' ****************************************************************************************************************
   #Region "9.2 Data Field"

   <Category("Data"), DefaultValue("")> _
   Public Property DataField() As String Implements IVB6BoundControl.DataField
      Get
         Return actDataField
      End Get
      Set(ByVal value As String)
         ' The value is normalized by FixNullString0 before it is stored. VB6Utils.SetDataField
         ' then works out the field and member from the current data source, so this assignment
         ' can change the binding.
         actDataField = DorteTia.VB6Library.VB6Support.FixNullString0(value)
         ' Derives datafield and datamember from datasource
         VB6Utils.SetDataField(Me)
      End Set
   End Property
   Private actDataField As String = ""

   #End Region

   ' ****************************************************************************************************************
   '  9.3 Data Format
   '
   ' ****************************************************************************************************************
   #Region "9.3 Data Format"

   Private actDataFormat As VB6StdDataFormat

   <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
   Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
      Get
         ' The format is created on first read, so the getter never returns Nothing. Assigning
         ' Nothing simply causes a fresh format to be created on the next read.
         If actDataFormat Is Nothing Then actDataFormat = New VB6StdDataFormat
         Return actDataFormat
      End Get
      Set(ByVal value As VB6StdDataFormat)
         actDataFormat = value
      End Set
   End Property

   #End Region

   ' ****************************************************************************************************************
   '  9.4 Data member and datasource
   ' 
   ' ****************************************************************************************************************
   #Region "9.4 Data member and datasource"

   <Category("Data"), DefaultValue("")> _
   Public Property DataMember() As String Implements IVB6BoundControl.DataMember
      Get
         Return actDataMember
      End Get
      Set(ByVal value As String)
         ' Both this setter and the DataSource setter call SetRealDataSource with the current
         ' DataSource and DataMember. Whichever is assigned last resolves the binding using both
         ' values.
         actDataMember = DorteTia.VB6Library.VB6Support.FixNullString0(value)
         VB6Utils.SetRealDataSource(Me, actRealDataSource, DataSource, DataMember)
      End Set
   End Property
   Private actDataMember As String = ""

   <TypeConverter(GetType(DataSourceConverter)), Category("Data")> _
   <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
   <DefaultValue(GetType(Object), Nothing)> _
   Public Shadows Property DataSource() As Object Implements IVB6BoundControl.DataSource
      Get
         Return actDataSource
      End Get
      Set(ByVal value As Object)
         ' The raw source is stored first, so SetRealDataSource reads the new value through the
         ' DataSource property. The resolved IVB6DataSource is kept apart from it in
         ' actRealDataSource.
         actDataSource = value
         VB6Utils.SetRealDataSource(Me, actRealDataSource, DataSource, DataMember)
      End Set
   End Property
   Private actDataSource As Object = Nothing

   #End Region

   ' ****************************************************************************************************************
   '  9.5 Data format values
   ' 
   ' ****************************************************************************************************************
   #Region "9.5 Data format values"

   <Browsable(False)> _
   <DefaultValue("")> _
   Public Property DataFormatValues() As String
      Get
         Return actDataFormatValues
      End Get
      Set(ByVal value As String)
         ' Stores the string returned by VB6Utils.SetDataFormatValues, which may differ from the
         ' assigned value.
         actDataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
      End Set
   End Property
   Private actDataFormatValues As String = ""

   #End Region

   ' ****************************************************************************************************************
   '  9.6 Private properties for the DataBinding namespace
   '
   ' ****************************************************************************************************************
   #Region "9.6 Private properties for the DataBinding namespace"

   ''' <summary>
   ''' Private, so it is reachable only through IVB6BoundControl. It holds the resolved source that
   ''' BoundPropertyChanged writes back to.
   ''' </summary>
   Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
      Get
         Return actRealDataSource
      End Get
      Set(ByVal value As IVB6DataSource)
         actRealDataSource = value
      End Set
   End Property
   Dim actRealDataSource As IVB6DataSource = Nothing

   Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
      Get
         ' The bound value is the combo's Text. Incoming values are converted to String by
         ' VB6Utils before they are assigned, and that assignment goes through OnTextChanged.
         Return Text
      End Get
      Set(ByVal value As Object)
         Me.Text = VB6Utils.ValueToBoundProperty(Of String)(value)
      End Set
   End Property

   ''' <summary>
   ''' Writes the current value back when focus leaves the control, not on every keystroke. When no
   ''' source has been resolved, leaving the control does nothing.
   ''' </summary>
   Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
      If RealDataSource IsNot Nothing Then
         RealDataSource.UpdateDataSource(Me)
      End If
   End Sub

   #End Region

#End If

#End Region

   ' ****************************************************************************************************************
#Region "9. Help system"

   ''' <summary>
   ''' Both help IDs are only stored. ShowWhatsThis and OnHelpRequested pass them, with the
   ''' application's help file and the window handle, to VB6Utils.
   ''' </summary>
   Private m_HelpContextID As Integer

   <Category("Help"), DefaultValue(0), Localizable(True)> _
   Public Property HelpContextID() As Integer
      Get
         Return m_HelpContextID
      End Get
      Set(ByVal value As Integer)
         m_HelpContextID = value
      End Set
   End Property

   Private m_WhatsThisHelpID As Integer

   <Localizable(True), Category("Help"), DefaultValue(0)>
   Public Property WhatsThisHelpID() As Integer
      Get
         Return m_WhatsThisHelpID
      End Get
      Set(value As Integer)
         m_WhatsThisHelpID = value
      End Set
   End Property

   Public Sub ShowWhatsThis()
      ' Always shows What's This help for the control using the application help file,
      ' HelpContextID and WhatsThisHelpID.
      VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, WhatsThisHelpID)
   End Sub

   Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
      ' The base handler, and with it any .NET HelpRequested subscriber, runs only when
      ' VB6Utils.ShowHelp returns False.
      If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, WhatsThisHelpID) Then _
         MyBase.OnHelpRequested(e)
   End Sub

#End Region

   ' ****************************************************************************************************************
#Region "10. OLE Drag&Drop"

   ''' <summary>
   ''' The setter does not assign m_OLEDragMode itself. It hands the field, the new value and
   ''' Control_MouseMove to VB6Utils.SetOLEDragMode, which decides how the mode takes effect.
   ''' </summary>
   Private m_OLEDragMode As VBRUN.OLEDragConstants = VBRUN.OLEDragConstants.vbOLEDragManual

   <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDragConstants), "0"), Localizable(True)> _
   Public Property OLEDragMode() As VBRUN.OLEDragConstants
      Get
         Return m_OLEDragMode
      End Get
      Set(ByVal value As VBRUN.OLEDragConstants)
         VB6Utils.SetOLEDragMode(Me, value, m_OLEDragMode, AddressOf Me.Control_MouseMove)
      End Set
   End Property

   Public Event OLEStartDrag As VB6OLEStartDragEventHandler
   Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
   Public Event OLEDragOver As VB6OLEDragOverEventHandler
   Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
   Public Event OLEDragDrop As VB6OLEDragDropEventHandler
   Public Event OLESetData As VB6OLESetDataEventHandler

   ''' <summary>
   ''' Starts an OLE drag from code, passing Nothing as the second argument to
   ''' VB6Utils.StartOLEDragDrop.
   ''' </summary>
   Public Sub OLEDrag()
      VB6Utils.StartOLEDragDrop(Me, Nothing)
   End Sub

   Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

   <Localizable(True), DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior")> _
   Public Property OLEDropMode() As VBRUN.OLEDropConstants
      Get
         Return m_OLEDropMode
      End Get
      Set(ByVal value As VBRUN.OLEDropConstants)
         ' Any mode other than vbOLEDropNone turns on AllowDrop. Without AllowDrop the drag
         ' overrides below would not be called.
         m_OLEDropMode = value
         Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
      End Set
   End Property

   ''' <summary>
   ''' Enter and over both go through ProcessDragOver and differ only in the VB6 state constant they
   ''' pass.
   ''' </summary>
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

      ' Pass the event out of the current context, so that other controls can handle this event...
      Dim ee As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
      ' DragLeave supplies no DragEventArgs, so a placeholder with no data, zero key state and
      ' coordinates, and all effects allowed is passed with the vbLeave state.
      ProcessDragOver(ee, VBRUN.DragOverConstants.vbLeave)
   End Sub

   Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
      MyBase.OnDragDrop(e)
      ' The base handler runs before the VB6 OLEDragDrop dispatch, as in the other drag overrides.
      ProcessDragDrop(e)
   End Sub

   Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
      ' Raise the OLEDragOver event
      VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
   End Sub

   Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
      VB6Utils.DispatchOLEDragDropEvent(Me, e)
   End Sub

   ''' <summary>
   ''' Registered by SetOLEDragMode as a mouse-move handler. It lets VB6Utils start an automatic
   ''' drag according to the current OLEDragMode.
   ''' </summary>
   Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
      VB6Utils.CheckAutomaticOLEDrag(Me, Me.OLEDragMode, e)
   End Sub

   ''' <summary>
   ''' Offers the selected item's text as the drag data. When nothing is selected, both data and
   ''' effects are left exactly as the caller passed them.
   ''' </summary>
   Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
      If Me.SelectedItem IsNot Nothing Then
         data.SetData(Me.SelectedItem.Text, 1)
         effects = 3             ' .. allow Copy and Move
      End If
   End Sub

   ''' <summary>
   ''' The effects value is overwritten on every feedback call, and defaultCursors is left as
   ''' received.
   ''' </summary>
   Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
      effects = 3               ' .. allow Copy and Move
   End Sub

   Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
   End Sub

#End Region   ' 10 OLE Drag&Drop


   ' ****************************************************************************************************************
#Region "Classic Drag&Drop"

   ''' <summary>
   ''' The drag icon is only stored here; it is exposed through IClassicDragDrop for VB6Utils to
   ''' use.
   ''' </summary>
   Private m_DragIcon As System.Drawing.Bitmap = Nothing

   <Category("DragDrop"), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(System.Drawing.Icon), Nothing)> _
   Public Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
      Get
         Return m_DragIcon
      End Get
      Set(ByVal value As System.Drawing.Bitmap)
         m_DragIcon = value
      End Set
   End Property

   Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

   <Category("DragDrop"), DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
   Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
      Get
         Return m_DragMode
      End Get
      Set(ByVal value As VBRUN.DragModeConstants)
         ' Follows the same pattern as OLEDragMode: the field and Control_MouseMoveDD are passed
         ' to VB6Utils.SetDragMode instead of being assigned here.
         VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Me.Control_MouseMoveDD)
      End Set
   End Property

   ''' <summary>
   ''' The action defaults to vbBeginDrag, so Drag() with no argument starts a classic drag.
   ''' </summary>
   Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
      VB6Utils.StartDragDrop(Me, action)
   End Sub

   Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
   Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

   ''' <summary>
   ''' The mouse-move hook that SetDragMode attaches. It asks VB6Utils to start a classic drag when
   ''' DragMode requires it.
   ''' </summary>
   Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
      VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
   End Sub

#End Region

#Region " Conversion operators (VB6Variant <--> type) "

   ' ****************************************************************************************************************
   '  Conversion from VB6Variant to type and vice versa
   ' ****************************************************************************************************************

   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ImageCombo
      ' Widening conversions both ways let VB6Variant values and this control be assigned to each
      ' other without an explicit cast. VB6Variant performs the conversion in each direction.
      Return VB6Variant.ConvertToType(Of VB6ImageCombo)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6ImageCombo) As VB6Variant
      Return VB6Variant.ConvertFromType(Of VB6ImageCombo)(obj)
   End Operator

#End Region

End Class
