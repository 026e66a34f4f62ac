' Gives a UserControl base a VB6-style surface of properties, methods and events layered over the
' Windows Forms control. Most members are thin wrappers that pass the control itself to VB6Utils,
' which handles coordinates, container, tooltip, cursor, help and drag work. Positions and sizes
' are Single values converted to and from the base class's pixel values on every access, with
' nothing cached. Except for help requests, each overridden On* handler calls the base
' implementation first and then dispatches the VB6 event, so ordinary .NET subscribers run before
' VB6-style handlers. Fore color, mouse pointer and icon, help IDs, drop mode and drag state live
' in private fields.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

<ToolboxItem(False)> _
  Public Class VB6Control
  Inherits UserControl
  Implements IVB6Control, IClassicDragDrop

  '- COMMON PROPERTIES

  Public Overloads Property Name As String Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(value As String)
      MyBase.Name = value
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public ReadOnly Property Index As Short Implements IVB6Component.Index
    Get
      ' Computed on every read and hidden from serialization, so the index is never written into
      ' designer code and always reflects the current state.
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Shadows Property Container As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(value As Object)
      ' Assigning a new container goes through ChangeContainer rather than setting Control.Parent
      ' directly.
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Left As Single
    Get
      ' Positions pass False as the size flag, while Width and Height pass True, so one helper
      ' serves both offsets and extents.
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Top As Single
    Get
      ' Top and Height pass an extra False as a fourth argument to the Y helpers, which Left and
      ' Width have no counterpart for.
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Width As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Height As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

  '- COMMON METHODS

  Public Overloads Sub Move(left As Single, _
              Optional top As Single = Single.MinValue, _
              Optional width As Single = Single.MinValue, _
              Optional height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument, so Move(120) keeps the current Top, Width and
    ' Height. Those are read back through the converting getters and then converted to pixels
    ' again. Passing Single.MinValue explicitly is treated as omitted.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    ' One SetBounds call applies all four values together instead of four separate property
    ' assignments.
    SetBounds(VB6Utils.ToPixelX(Me, left, False), _
              VB6Utils.ToPixelY(Me, top, False, False), _
              VB6Utils.ToPixelX(Me, width, True), _
              VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  Public Sub ZOrder(Optional position As Integer = 0)
    VB6Utils.ZOrder(Me, position)
  End Sub

  '- COMMON PROPERTIES
  Private m_ForeColor As Color = MyBase.ForeColor
  ''' <summary>
  ''' The getter returns the stored field rather than MyBase.ForeColor, so it reports exactly what
  ''' was last assigned. The field starts from the base color when the control is constructed.
  ''' </summary>
  Public Overrides Property ForeColor As Color
    Get
      Return m_ForeColor
    End Get
    Set(value As Color)
      m_ForeColor = value
      MyBase.ForeColor = value
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontName As String
    Get
      Return Font.Name
    End Get
    Set(value As String)
      ' A new Font is built only when the name actually changes, keeping the current size and
      ' style. FontSize does the same, keeping name and style.
      If value <> FontName Then _
               Font = New Font(value, Font.Size, Font.Style)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontSize As Single
    Get
      Return Font.Size
    End Get
    Set(value As Single)
      If value <> FontSize Then _
               Font = New Font(Font.Name, value, Font.Style)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontBold As Boolean
    Get
      Return Font.Bold
    End Get
    Set(value As Boolean)
      ' Toggling a single style flag is delegated so the other flags of the current font are
      ' handled there.
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontItalic As Boolean
    Get
      Return Font.Italic
    End Get
    Set(value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Property FontStrikethru As Boolean
    Get
      Return Font.Strikeout
    End Get
    Set(value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property FontUnderline As Boolean
    Get
      Return Font.Underline
    End Get
    Set(value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
    End Set
  End Property

  '- COMMON PROPERTIES

  <DefaultValue(GetType(VBRUN.MousePointerConstants), "0"), Browsable(False)> _
  Public Property MousePointer As VBRUN.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(value As VBRUN.MousePointerConstants)
      ' The new pointer is applied together with the current icon. MouseIcon does the reverse,
      ' pairing the new icon with the current pointer, so either setter yields a cursor from both
      ' settings.
      VB6Utils.SetMouseCursor(CInt(value), m_MouseIcon, Cursor)
      m_MousePointer = value
    End Set
  End Property
  Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing), Browsable(False)> _
  Public Property MouseIcon As Icon
    Get
      Return m_MouseIcon
    End Get
    Set(value As Icon)
      VB6Utils.SetMouseCursor(CInt(m_MousePointer), value, Cursor)
      m_MouseIcon = value
    End Set
  End Property
  Private m_MouseIcon As Icon

  Public Shadows Event Click As VB6EventHandler
  ''' <summary>
  ''' Click is raised from OnMouseClick, so it follows mouse clicks only. The event is named by a
  ''' string literal rather than raised directly.
  ''' </summary>
  Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
    MyBase.OnMouseClick(e)
    VB6EventDispatcher.Raise(Me, "Click")
  End Sub

  Public Shadows Event DblClick As VB6EventHandler
  Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub

  Public Shadows Event MouseDown As VB6MouseEventHandler
  Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    ' The original MouseEventArgs is passed along so the helper has the button and position for
    ' the VB6 mouse event.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  Public Shadows Event MouseUp As VB6MouseEventHandler
  Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  Public Shadows Event MouseMove As VB6MouseEventHandler
  Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public Property ToolTipText As String
    Get
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(value As String)
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

  Public Shadows Event KeyDown As VB6KeyEventHandler
  Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    ' Key events pass the event name and the original KeyEventArgs; KeyPress passes only its args.
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
  End Sub

  Public Shadows Event KeyUp As VB6KeyEventHandler
  Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
  End Sub

  Public Shadows Event KeyPress As VB6KeyPressEventHandler
  Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

  Public Sub SetFocus()
    ' The Boolean result of Focus is discarded.
    MyBase.Focus()
  End Sub

  Public Event Validate As VB6CancelEventHandler
  Protected Overrides Sub OnValidating(e As CancelEventArgs)
    MyBase.OnValidating(e)
    ' The same CancelEventArgs goes to the dispatcher, so a Cancel set by a Validating subscriber
    ' in the base call is already visible there.
    VB6Utils.DispatchValidate(Me, e)
  End Sub

  <VB6Annotation(WarningID:=VB6WarningID.Object), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
  Browsable(False), Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")> _
  Public ReadOnly Property [Object] As Object
    Get
      ' Returns the control itself, as the Obsolete message states.
      Return Me
    End Get
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
  Public ReadOnly Property hWnd As Integer
    Get
      Return VB6Utils.GetControlHandle(Me)
    End Get
  End Property

  <Localizable(True), Category("Help"), DefaultValue(0)> _
  Public Property HelpContextID As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(value As Integer)
      m_HelpContextID = value
    End Set
  End Property
  Private m_HelpContextID As Integer

  <Localizable(True), Category("Help"), DefaultValue(0)> _
  Public Property WhatsThisHelpID As Integer
    Get
      Return m_WhatsThisHelpID
    End Get
    Set(value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property
  Private m_WhatsThisHelpID As Integer

  Public Sub ShowWhatsThis()
    ' Uses the application's help file with both help IDs and the window handle.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
    ' Base help processing, including the HelpRequested event, runs only when ShowHelp returns
    ' False.
    If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then _
      MyBase.OnHelpRequested(e)
  End Sub

  Public Event OLEStartDrag As VB6OLEStartDragEventHandler
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
  Public Event OLEDragOver As VB6OLEDragOverEventHandler
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
  Public Event OLEDragDrop As VB6OLEDragDropEventHandler
  Public Event OLESetData As VB6OLESetDataEventHandler

  <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior"), Localizable(True)> _
  Public Property OLEDropMode As VBRUN.OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(value As VBRUN.OLEDropConstants)
      m_OLEDropMode = value
      ' Any mode other than vbOLEDropNone turns on AllowDrop; without it the OnDrag* overrides
      ' below would not be called for drops.
      AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
    End Set
  End Property
  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

  Public Sub OLEDrag()
    ' Nothing is passed as the second argument.
    VB6Utils.StartOLEDragDrop(Me, Nothing)
  End Sub

  Protected Overrides Sub OnDragEnter(e As DragEventArgs)
    MyBase.OnDragEnter(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(e As DragEventArgs)
    MyBase.OnDragOver(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(e As EventArgs)
    MyBase.OnDragLeave(e)
    ' Windows Forms supplies no DragEventArgs on leave, so a placeholder with no data, zero key
    ' state and coordinates, and all effects allowed is built for the vbLeave dispatch.
    Dim DragEvent = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    VB6Utils.DispatchOLEDragOverEvent(Me, DragEvent, VBRUN.DragOverConstants.vbLeave)
  End Sub

  Protected Overrides Sub OnDragDrop(e As DragEventArgs)
    MyBase.OnDragDrop(e)
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub

  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing), Category("DragDrop")> _
  Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
    Get
      Return m_DragIcon
    End Get
    Set(value As Bitmap)
      m_DragIcon = value
    End Set
  End Property
  Private m_DragIcon As Bitmap = Nothing

  <DefaultValue(GetType(VBRUN.DragModeConstants), "0"), Category("DragDrop")> _
  Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
    Get
      Return m_DragMode
    End Get
    Set(value As VBRUN.DragModeConstants)
      ' The current mode and the MouseMove handler are passed to SetDragMode; the field is not
      ' assigned in this setter.
      VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
    End Set
  End Property
  Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

  Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
    VB6Utils.StartDragDrop(Me, CInt(action))
  End Sub

  Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
  Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

  Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
    ' The handler given to SetDragMode forwards each mouse move to CheckAutomaticDrag, with
    ' Nothing as the third argument.
    VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
  End Sub

End Class
