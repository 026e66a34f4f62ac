' Wraps the Windows Forms Label so converted VB6 code can drive it through the VB6 label's
' properties, methods and events. VB6-level state such as Visible, BackStyle, BackColor and
' BorderStyle is kept in private fields. SetBackgroundColor, SetBorderStyle and
' SetControlVisibility copy that state onto the base Label whenever one of those properties or the
' text changes. Positions and sizes are exposed in VB6 units and converted to pixels through
' VB6Utils, while data binding, drag-drop, help, tooltips and DDE mostly hand off to VB6Utils and
' a lazily created DDEHelper. The native overrides call the base handler first and then raise the
' matching VB6-style event.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DorteTia.VB6Library.Events

' #####################################################################################################################
' ### VB6Label
' #####################################################################################################################

<DefaultEvent("Click")>
<VB6Object("VB.Label", DefaultPropertyValues:="AutoSize=False,BackColor=&H8000000F,ForeColor=&H80000012", IgnoreMembers:="", DefaultMember:="Caption")>
<ToolboxItem(True)>
Public Class VB6Label
  Inherits Label
  Implements IVB6Control, IVB6BoundControl, IVB6TransparentControl, IClassicDragDrop

  ' =================================================================================
  ' IVB6Component interface
  ' =================================================================================

  Public Shadows Property Name As String Implements IVB6Component.Name
    Get
      ' The shadowing property only forwards to the base Name, which is what lets the label
      ' satisfy IVB6Component.Name.
      Return MyBase.Name
    End Get
    Set(value As String)
      MyBase.Name = value
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property Index As Short Implements IVB6Component.Index
    Get
      ' The index is not stored; VB6Utils.GetControlIndex computes it on each read, so there is no
      ' setter and the value is hidden from the designer and from serialization.
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ' =================================================================================
  ' IVB6Control interface
  ' =================================================================================

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property Container As Object Implements IVB6Control.Container
    Get
      ' Both directions go through VB6Utils, and the setter hands reparenting to ChangeContainer
      ' instead of assigning the base Parent directly.
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(value As Object)
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property


  ''' <summary>
  ''' This shadows Control.Parent and returns Object from VB6Utils.GetControlParent, so code that
  ''' needs the real Windows Forms parent must use NetObject.Parent instead, as SetParent does.
  ''' </summary>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Shadows Property Parent As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property NetObject() As Label
    Get
      ' Returns the same instance typed as Label, which reaches base members such as Parent that
      ' this class hides with its own Shadows declarations.
      Return Me
    End Get
  End Property


  ' True if this control is part of the background and is willing to forward mouse events to transparent controls above it.

  <Description("True if this control is part of the background and is willing to forward mouse events to transparent controls above it."),
   Category("Behavior"), DefaultValue(False)>
  Public Property IsBackgroundControl() As Boolean Implements IVB6TransparentControl.IsBackgroundControl
    Get
      ' Simply backed by m_IsBackgroundControl; nothing in this class reads the flag, which is
      ' exposed only through IVB6TransparentControl.
      Return m_IsBackgroundControl
    End Get
    Set(value As Boolean)
      m_IsBackgroundControl = value
    End Set
  End Property

  Private m_IsBackgroundControl As Boolean = False

  ' ========================================================
  ' The following methods are not exposed in the IDE but are 
  ' added by the code converter to implement a specific
  ' functionality. You can use or remove them, whatever you wish.
  ' ========================================================

  ' Convert coordinates from screen to client 

  Public Function ToClientPoint(pt As Point) As Point Implements IVB6TransparentControl.ToClientPoint
    ' Maps a screen point into this label's client coordinates using the base PointToClient.
    Return PointToClient(pt)
  End Function

  ' Return a value indicating whether the control contains the screen point pt

  Public Function ContainsPoint(ByVal pt As System.Drawing.Point) As Boolean Implements IVB6TransparentControl.ContainsPoint
    ' find out if the passed screen point (pt) is contained by the control
    Dim rect As Rectangle = New Rectangle(Point.Empty, Me.Size)

    ' The rectangle at (0,0) with the control's size is mapped to screen coordinates before the
    ' test. For example, a 100x20 label whose client origin is at screen (300,200) contains X from
    ' 300 to 399 and Y from 200 to 219, because Rectangle.Contains excludes the right and bottom
    ' edges.
    Return RectangleToScreen(rect).Contains(pt)
  End Function

  ' this method can be used to drop the control onto an
  ' invisible background control and use it as a transparent
  ' control, just like the Change Parent tool from VB

  Private saveParent As Control
  ''' <summary>
  ''' saveParent and saveLocation keep the parent and location the label had before SetParent moved
  ''' it, so the next call can put it back; saveParent being Nothing means no move is pending.
  ''' </summary>
  Private saveLocation As Point

  ''' <summary>
  ''' Each call first undoes any earlier move. If ctrl is not Nothing, it then records the current
  ''' parent and location, reparents onto ctrl and subtracts ctrl's Location from the label's.
  ''' SetParent(Nothing) therefore only restores.
  ''' </summary>
  Public Sub SetParent(ctrl As Control)

    ' restore previous parent
    If saveParent IsNot Nothing Then
      ' NetObject.Parent is used because this class's own Parent is read-only and typed as Object.
      NetObject.Parent = saveParent
      Location = saveLocation
      ' Clearing the saved parent marks that no move is pending, so a later call does not restore
      ' twice.
      saveParent = Nothing
    End If

    ' prepare target parent control
    If ctrl IsNot Nothing Then

      ' and assign its new parent
      saveParent = NetObject.Parent
      ' The location is saved before reparenting. For example, a label at (100,50) moved onto a
      ' control located at (80,40) ends up at (20,10) inside that control, and the next call puts
      ' it back at (100,50) on the previous parent.
      saveLocation = Location
      ' set new parent
      NetObject.Parent = ctrl
      ' change the location to be relative to parent
      Location = New Point(Location.X - ctrl.Location.X, Location.Y - ctrl.Location.Y)
    End If

  End Sub

  ' =================================================================================
  ' IVB6TransparentControl interface
  ' =================================================================================


  Private Function IsTransparent() As Boolean Implements IVB6TransparentControl.IsTransparent
    ' A label counts as transparent only when its VB6 Visible flag is set, its caption is Nothing
    ' or empty, BackStyle is Transparent and there is no border. SetControlVisibility hides such a
    ' label at runtime.
    Return (Visible AndAlso String.IsNullOrEmpty(Caption) AndAlso
            BackStyle = VB6BackStyleConstants.Transparent AndAlso
            BorderStyle = VB6BorderStyleConstants.None)
  End Function

  ' =================================================================================
  ' Label-specific properties not exposed by NET base class
  ' =================================================================================

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property Alignment As VBRUN.AlignmentConstants
    Get
      ' Only the horizontal part of TextAlign is read: any of the three left values gives
      ' vbLeftJustify and any of the three right values gives vbRightJustify, while the center
      ' values fall through to vbCenter. Assigning to the property name inside the getter sets its
      ' return value.
      Dim netAlign As ContentAlignment = TextAlign
      Select Case netAlign
        Case ContentAlignment.MiddleLeft, ContentAlignment.TopLeft, ContentAlignment.BottomLeft
          Alignment = VBRUN.AlignmentConstants.vbLeftJustify
        Case ContentAlignment.MiddleRight, ContentAlignment.TopRight, ContentAlignment.BottomRight
          Alignment = VBRUN.AlignmentConstants.vbRightJustify
        Case Else
          Alignment = VBRUN.AlignmentConstants.vbCenter ' must be center
      End Select
    End Get
    Set(value As VBRUN.AlignmentConstants)
      ' The setter always chooses the top row. Reading MiddleRight gives vbRightJustify, and
      ' writing that back yields TopRight, which moves the text vertically.
      Select Case value
        Case VBRUN.AlignmentConstants.vbLeftJustify
          TextAlign = ContentAlignment.TopLeft
        Case VBRUN.AlignmentConstants.vbRightJustify
          TextAlign = ContentAlignment.TopRight
        Case VBRUN.AlignmentConstants.vbCenter
          TextAlign = ContentAlignment.TopCenter
        Case Else
          ' Any value other than the three VB6 constants goes to VB6Errors.InvalidPropertyValue,
          ' and TextAlign is not assigned in that branch.
          VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

  ' =================================================================================
  ' Label-specific properties 
  ' =================================================================================

  <Localizable(True), DefaultValue(GetType(VB6AppearanceConstants), "1"), Category("Appearance")>
  Public Property Appearance As VB6AppearanceConstants
    Get
      Return m_Appearance
    End Get
    Set(Value As VB6AppearanceConstants)
      ' Only Flat and ThreeD pass the check. The border is recomputed only on an actual change,
      ' because SetBorderStyle combines Appearance with BorderStyle.
      If Value <> VB6AppearanceConstants.Flat AndAlso Value <> VB6AppearanceConstants.ThreeD Then VB6Errors.InvalidPropertyValue(Nothing)
      If m_Appearance <> Value Then
        m_Appearance = Value
        SetBorderStyle()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Starts at ThreeD, so a bordered label gets the Fixed3D base style until Appearance is set to
  ''' Flat.
  ''' </summary>
  Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD

  <Localizable(True), Category("Appearance"), DefaultValue(GetType(VB6BorderStyleConstants), "0")>
  Public Shadows Property BorderStyle As VB6BorderStyleConstants
    Get
      Return m_BorderStyle
    End Get
    Set(Value As VB6BorderStyleConstants)
      ' Only None and FixedSingle pass; any other value is reported through
      ' VB6Errors.InvalidPropertyValue.
      If Value <> VB6BorderStyleConstants.None AndAlso Value <> VB6BorderStyleConstants.FixedSingle Then
        VB6Errors.InvalidPropertyValue(Nothing)
      End If
      If m_BorderStyle <> Value Then
        m_BorderStyle = Value
        ' Both helpers run because the base border depends on this value, and because
        ' IsTransparent treats any border as non-transparent, which can change runtime visibility.
        SetBorderStyle()
        SetControlVisibility()
      End If
    End Set
  End Property

  Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.None

  ''' <summary>
  ''' Maps the two VB6 properties onto three base styles: None gives no border whatever the
  ''' Appearance, FixedSingle with Flat gives FixedSingle, and FixedSingle with ThreeD gives
  ''' Fixed3D.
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

  Public Overrides Property AutoSize As Boolean
    Get
      Return MyBase.AutoSize
    End Get
    Set(value As Boolean)
      ' The early exit on an unchanged value skips the size restore and the left shift below.
      If value = MyBase.AutoSize Then Exit Property

      ' save positions
      Dim oldRight As Integer = Me.Right
      ' Right and Size are captured before the base change so the size can be reassigned and the
      ' right edge kept in place afterwards.
      Dim savedSize As Size = Me.Size

      ' if changing the autosize by code, Me seems To trigger a WM_SIZE which introduces a
      ' deviation of 1 pixel from VB6, especially when the autosize Is set To True
      MyBase.AutoSize = value
      ' this line will be 1 pixel wider than size otherwise when AutoSize=True
      Me.Size = savedSize

      ' we neither can permit that the right-justified, autosized text goes off
      ' the form, according to VB behavior
      If Not VB6Utils.IsDesignMode And value AndAlso Alignment = VBRUN.AlignmentConstants.vbRightJustify AndAlso
         Parent IsNot Nothing Then
        ' Moving Left by the change in Right keeps the right edge where it was. For example, if
        ' Right was 200 and is now 230, Left moves 30 pixels to the left.
        MyBase.Left += (oldRight - Me.Right)
      End If

    End Set
  End Property

  <Category("Appearance"), Localizable(True)>
  Public Shadows Property BackColor As Color
    Get
      Return m_BackColor
    End Get
    Set(value As Color)
      m_BackColor = value
      ' The color is stored even while BackStyle is Transparent. The base BackColor receives it
      ' only when BackStyle is Opaque, so it shows up once BackStyle switches back.
      SetBackgroundColor()
      ' SetControlVisibility follows because it may force the base back color to Transparent again
      ' for a visible transparent label.
      SetControlVisibility()
    End Set
  End Property

  Private m_BackColor As Color = SystemColors.ButtonFace

  <EditorBrowsable(EditorBrowsableState.Never)>
  Public Function ShouldSerializeBackColor() As Boolean
    ' The designer writes BackColor only when it differs from ButtonFace, the value m_BackColor
    ' starts with. A ShouldSerialize method is used because a Color cannot be given as an
    ' attribute argument.
    Return Not m_BackColor.Equals(SystemColors.ButtonFace)
  End Function

  <Category("Appearance"), Localizable(True), DefaultValue(True)>
  Public Overloads Property Visible As Boolean
    Get
      ' This Overloads declaration hides the base Visible. m_Visible holds the VB6 value, and
      ' SetControlVisibility derives the base Visible from it, so a label reporting True can still
      ' be hidden on screen when it is transparent.
      Return m_Visible
    End Get
    Set(Value As Boolean)
      m_Visible = Value
      SetControlVisibility()
    End Set
  End Property

  Private m_Visible As Boolean = True

  <Category("Appearance"), DefaultValue(GetType(VB6BackStyleConstants), "1"), Localizable(True), RefreshProperties(RefreshProperties.All)>
  Public Overloads Property BackStyle As VB6BackStyleConstants
    Get
      Return m_BackStyle
    End Get
    Set(value As VB6BackStyleConstants)
      ' BackStyle affects both the base color and transparency, so both helpers run.
      ' RefreshProperties.All makes the designer re-read the dependent properties.
      m_BackStyle = value
      SetBackgroundColor()
      SetControlVisibility()
    End Set
  End Property

  Private m_BackStyle As VB6BackStyleConstants = VB6BackStyleConstants.Opaque

  ''' <summary>
  ''' Opaque shows m_BackColor; any other BackStyle sets the base color to Color.Transparent.
  ''' </summary>
  Private Sub SetBackgroundColor()
    If BackStyle = VB6BackStyleConstants.Opaque Then
      MyBase.BackColor = m_BackColor
    Else
      MyBase.BackColor = Color.Transparent
    End If
  End Sub

  ''' <summary>
  ''' Computes the base Visible from the VB6 Visible flag and IsTransparent. For example, a label
  ''' with Visible True, an empty caption, a Transparent back style and no border gets base Visible
  ''' False, and giving it any caption makes it visible again. In design mode nothing changes, so
  ''' such labels stay visible on the design surface.
  ''' </summary>
  Private Sub SetControlVisibility()

    ' nothing to do in Design mode
    If VB6Utils.IsDesignMode Then Return

    ' if we are just visible and not transparent, we obey to the VB6Visible property
    Dim isInstanceVisible As Boolean = (Visible AndAlso Not IsTransparent())
    ' in the case of the transparent label, it's background must be set transparent
    ' to actually let the User see through the control surface
    If isInstanceVisible AndAlso BackStyle = VB6BackStyleConstants.Transparent Then
      MyBase.BackColor = Color.Transparent
    End If

    ' set the Visible property of the NET object accordingly
    If VB6Utils.GetControlVisibilityState(Me) <> isInstanceVisible Then
      ' set NET vsibility accordingly
      MyBase.Visible = isInstanceVisible

      ' if the control is part of a transparent control container, alert
      ' the container that the visibility state has changed (so it can
      ' adjust the scope of its transparent controls cache)
      Dim ctlContainer As IVB6ControlContainer = TryCast(Me.Container, IVB6ControlContainer)
      ' The container reset happens only when the base visibility actually changed, and only if
      ' the container implements IVB6ControlContainer; otherwise TryCast yields Nothing and the
      ' step is skipped.
      If ctlContainer IsNot Nothing Then
        ctlContainer.TransparentControls = Nothing
      End If
    End If
  End Sub

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <VB6Annotation(WarningID:=VB6WarningID.Label_WordWrap)>
  <Obsolete("The WordWrap property isn't supported. This property always returns True, assigning False to it throws an exception.")>
  Public Property WordWrap As Boolean
    Get
      ' Always returns True. The setter accepts True silently and sends False to
      ' VB6Errors.UnsupportedMember.
      Return True
    End Get
    Set(value As Boolean)
      If Not value Then VB6Errors.UnsupportedMember(Me,
          "The WordWrap property isn't supported. This property always returns True, assigning False to it throws an exception.")
    End Set
  End Property


  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Caption As String
    Get
      Return Text
    End Get
    Set(Value As String)

      ' save Right property of NET object
      Dim oldRight As Integer = Me.Right

      ' The value passes through VB6Utils.SetCaption before reaching Text. Assigning Text triggers
      ' OnTextChanged, which re-evaluates visibility, sets DataChanged and raises Change.
      Text = VB6Utils.SetCaption(Value)

      ' We can't permit that the right-justified, autosized text goes off the form,
      ' according to VB behavior
      If Not VB6Utils.IsDesignMode AndAlso AutoSize AndAlso Alignment = VBRUN.AlignmentConstants.vbRightJustify AndAlso
         Parent IsNot Nothing Then
        ' This uses the same right-edge rule as AutoSize. With Right at 200, a longer caption that
        ' grows the autosized label so Right becomes 260 reduces Left by 60.
        MyBase.Left += (oldRight - Me.Right)
      End If

    End Set
  End Property


  ' =================================================================================
  '    Appearance
  ' =================================================================================

  <Category("Appearance"), Localizable(True), DefaultValue(False),
   DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True)>
  Public Shadows Property RightToLeft As Boolean
    Get
      ' RightToLeft is exposed as a Boolean instead of the base enumeration, and both directions
      ' go through VB6Utils.
      Return VB6Utils.GetRightToLeft(Me)
    End Get
    Set(Value As Boolean)
      VB6Utils.SetRightToLeft(Me, Value)
    End Set
  End Property

  ' =================================================================================
  ' bounds handling (pt => twip conversions)
  ' =================================================================================

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Left As Single
    Get
      ' Left and Top convert between pixels and VB6 units through VB6Utils with the second flag
      ' False, while Width and Height pass True. Top and Height also pass an extra False flag to
      ' the Y conversions.
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(Value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Top As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(Value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Width As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(Value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Height As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(Value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
    End Set
  End Property


  ''' <summary>
  ''' Single.MinValue marks an omitted argument, so each omitted argument takes the current VB6-unit
  ''' value; passing Single.MinValue explicitly behaves the same as omitting it. All four values are
  ''' converted and applied in a single SetBounds call.
  ''' </summary>
  Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
    ' make sure that we match the VB6 optional semantic
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    ' perform the move
    SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  Public Sub ZOrder(Optional position As Integer = 0)
    ' Forwards to VB6Utils.ZOrder, with position defaulting to 0.
    VB6Utils.ZOrder(Me, position)
  End Sub

  ' =================================================================================
  ' Font fixups
  ' =================================================================================

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontName As String
    Get
      Return MyBase.Font.Name
    End Get
    Set(Value As String)
      ' Font objects are immutable, so FontName and FontSize build a new Font that keeps the other
      ' current attributes. An equal value skips the rebuild.
      If Value <> FontName Then MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontSize As Single
    Get
      Return MyBase.Font.Size
    End Get
    Set(Value As Single)
      If Value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
    End Set
  End Property


  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontBold As Boolean
    Get
      Return MyBase.Font.Bold
    End Get
    Set(Value As Boolean)
      ' The four style setters pass a single FontStyle flag and the Boolean to
      ' VB6Utils.SetVB6FontStyle instead of building the Font here.
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontItalic As Boolean
    Get
      Return MyBase.Font.Italic
    End Get
    Set(Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
    End Set
  End Property


  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontStrikethru As Boolean
    Get
      Return MyBase.Font.Strikeout
    End Get
    Set(Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
    End Set
  End Property

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property FontUnderline As Boolean
    Get
      Return MyBase.Font.Underline
    End Get
    Set(Value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
    End Set
  End Property


  ' =================================================================================
  ' Mouse Cursor properties
  ' =================================================================================

  <DefaultValue(GetType(VBRUN.MousePointerConstants), "0"), Browsable(False)>
  Public Property MousePointer As VBRUN.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(Value As VBRUN.MousePointerConstants)
      ' Each cursor setter passes its new value, the other stored value and the base Cursor to
      ' VB6Utils.SetMouseCursor, and only then stores its own field, so the cursor is derived from
      ' the pointer and icon together.
      VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
      m_MousePointer = Value
    End Set
  End Property

  Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault


  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing), Browsable(False)>
  Public Property MouseIcon As Icon
    Get
      Return m_MouseIcon
    End Get
    Set(Value As Icon)
      VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
      m_MouseIcon = Value
    End Set
  End Property

  Private m_MouseIcon As Icon

  ' =================================================================================
  ' Events
  ' =================================================================================

  Public Event Change As VB6EventHandler

  ''' <summary>
  ''' The base handler runs first. Visibility is then re-evaluated, because an empty caption can
  ''' make the label transparent. DataChanged is set on every text change, including writes through
  ''' BoundValue, and Change is raised by name through VB6EventDispatcher.
  ''' </summary>
  Protected Overrides Sub OnTextChanged(e As EventArgs)
    MyBase.OnTextChanged(e)
    SetControlVisibility()
    DataChanged = True
    VB6EventDispatcher.Raise(Me, "Change")
  End Sub

  Public Event Click As VB6EventHandler

  Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
    MyBase.OnMouseClick(e)
    ' Click is raised from OnMouseClick rather than OnClick. The string passed to Raise matches
    ' the declared event name.
    VB6EventDispatcher.Raise(Me, "Click")
  End Sub

  Public Event DblClick As VB6EventHandler

  Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub

  ' we can't distinguish MouseDown from OLEDragOver in VB6
  Public Event MouseDown As VB6MouseEventHandler

  Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    ' MouseDown, MouseUp and MouseMove all pass the native arguments and the event name to
    ' VB6Utils.DispatchMouseEvent instead of raising the VB6 events directly.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

  ' we can't distinguish MouseUp from OLEDragDrop in VB6
  Public Event MouseUp As VB6MouseEventHandler

  Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

  Public Event MouseMove As VB6MouseEventHandler

  Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub

  ' =================================================================================
  ' Tool tip text
  '
  ' the tooltip text takes precedence over the help context ID in VB6 when both
  ' are non null, and is bound by the control
  ' =================================================================================

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property ToolTipText As String
    Get
      ' The tooltip is not stored in this class; reads and writes go through VB6Utils.GetTooltip
      ' and SetTooltip.
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(Value As String)
      VB6Utils.SetTooltip(Me, Value)
    End Set
  End Property

  ' =================================================================================
  ' Bound control usage
  ' =================================================================================

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
    Get
      ' OnTextChanged sets this True on any text change, and nothing in this class clears it
      ' except an explicit assignment of False.
      Return m_DataChanged
    End Get
    Set(Value As Boolean)
      m_DataChanged = Value
    End Set
  End Property

  Private m_DataChanged As Boolean = False


  <Category("Data"), DefaultValue("")>
  Public Property DataField As String Implements IVB6BoundControl.DataField
    Get
      Return m_DataField
    End Get
    Set(Value As String)
      ' The value passes through VB6Support.FixNullString0 before it is stored.
      ' VB6Utils.SetDataField is then called with the label so the binding picks up the new field.
      m_DataField = VB6Support.FixNullString0(Value)
      VB6Utils.SetDataField(Me)
    End Set
  End Property

  Private m_DataField As String = ""

  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
    Get
      ' The format object is created on first read, so the getter never returns Nothing, even
      ' after Nothing has been assigned.
      If m_DataFormat Is Nothing Then
        m_DataFormat = New VB6StdDataFormat()
      End If
      Return m_DataFormat
    End Get
    Set(Value As VB6StdDataFormat)
      m_DataFormat = Value
    End Set
  End Property

  Private m_DataFormat As VB6StdDataFormat

  <Category("Data"), DefaultValue("")>
  Public Property DataMember As String Implements IVB6BoundControl.DataMember
    Get
      Return m_DataMember
    End Get
    Set(Value As String)
      m_DataMember = VB6Support.FixNullString0(Value)
      ' Both the DataMember and the DataSource setters call SetRealDataSource with the current
      ' pair. They can therefore be set in either order, and each assignment triggers a new call.
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property

  Private m_DataMember As String = ""


  <Category("Data"), DefaultValue(GetType(Object), Nothing),
   Editor(GetType(DataSourceEditor), GetType(UITypeEditor)),
   TypeConverter(GetType(DataSourceConverter))>
  Public Property DataSource As Object Implements IVB6BoundControl.DataSource
    Get
      Return m_DataSource
    End Get
    Set(Value As Object)
      m_DataSource = Value
      VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
    End Set
  End Property

  Private m_DataSource As Object = Nothing

  <Browsable(False), DefaultValue("")>
  Public Property DataFormatValues As String
    Get
      Return m_DataFormatValues
    End Get
    Set(Value As String)
      ' The stored string is whatever VB6Utils.SetDataFormatValues returns for the input, which
      ' need not be the assigned value.
      m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
    End Set
  End Property

  Private m_DataFormatValues As String = ""

  Private m_RealDataSource As IVB6DataSource = Nothing

  Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
    Get
      ' Private, and reachable only through IVB6BoundControl. It exposes the field that the
      ' DataMember and DataSource setters pass to VB6Utils.SetRealDataSource.
      Return m_RealDataSource
    End Get
    Set(value As IVB6DataSource)
      m_RealDataSource = value
    End Set
  End Property

  ' this is the code used to map the VB6-compatible DataField property
  ' to the actual bound property, in this case we use the standard property

  Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
    Get
      ' The bound value is the label's Text. Reads return that string, and writes convert the
      ' value to String with VB6Utils.ValueToBoundProperty, which in turn runs OnTextChanged and
      ' marks DataChanged.
      Return Text
    End Get
    Set(value As Object)
      Text = VB6Utils.ValueToBoundProperty(Of String)(value)
    End Set
  End Property

  ' =================================================================================
  ' What's This and other Help properties
  ' =================================================================================

  <Category("Help"), DefaultValue(0), Localizable(True)>
  Public Property HelpContextID As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(Value As Integer)
      m_HelpContextID = Value
    End Set
  End Property

  Private m_HelpContextID As Integer

  <Category("Help"), Localizable(True), DefaultValue(0)>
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
    ' Passes the application help file from VB6Methods.App6, the window handle and both help IDs
    ' to VB6Utils. Reading Handle creates the window handle if it does not exist yet.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
    ' When VB6Utils.ShowHelp returns True, the base handler is skipped, so HelpRequested
    ' subscribers are not notified. Otherwise normal Windows Forms help processing continues.
    If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then Return
    MyBase.OnHelpRequested(e)
  End Sub

  ' =================================================================================
  ' OLE drag-drop related events and methods
  ' =================================================================================

  Public Event OLEStartDrag As VB6OLEStartDragEventHandler
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

  Public Event OLEDragOver As VB6OLEDragOverEventHandler
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

  Public Event OLEDragDrop As VB6OLEDragDropEventHandler
  Public Event OLESetData As VB6OLESetDataEventHandler

  ' =================================================================================
  ' OLEDrag method (manual drop-drop)
  ' =================================================================================

  Public Sub OLEDrag()
    ' Starts an OLE drag from code, with Nothing as the second argument.
    VB6Utils.StartOLEDragDrop(Me, Nothing)
  End Sub

  ' =================================================================================
  ' OLEDropMode property
  ' =================================================================================

  <Category("Behavior"), DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True)>
  Public Property OLEDropMode As VBRUN.OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(Value As VBRUN.OLEDropConstants)
      m_OLEDropMode = Value
      ' AllowDrop is on for any mode other than vbOLEDropNone. Windows Forms delivers the drag
      ' overrides below only while AllowDrop is True.
      MyBase.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
    End Set
  End Property

  Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

  ' =================================================================================
  ' OLEDragDrop is more complex under NET
  ' =================================================================================

  Protected Overrides Sub OnDragEnter(e As DragEventArgs)
    MyBase.OnDragEnter(e)
    ' Enter and over both go through ProcessDragOver and differ only in the state constant handed
    ' to VB6Utils.DispatchOLEDragOverEvent.
    ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(e As DragEventArgs)
    MyBase.OnDragOver(e)
    ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(e As EventArgs)
    MyBase.OnDragLeave(e)
    ' DragLeave carries no DragEventArgs in Windows Forms. An empty one is therefore built, with
    ' no data, zero key state, zero coordinates and all effects, so the leave can use the same
    ' dispatch with vbLeave.
    Dim netArgs As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    ProcessDragOver(netArgs, VBRUN.DragOverConstants.vbLeave)
  End Sub

  Protected Overrides Sub OnDragDrop(e As DragEventArgs)
    MyBase.OnDragDrop(e)
    ' After the base handler, the drop is passed to VB6Utils.DispatchOLEDragDropEvent.
    ProcessDragDrop(e)
  End Sub

  Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
  End Sub

  Private Sub ProcessDragDrop(e As DragEventArgs)
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub

  ' =================================================================================
  ' DragIcon and DragMode Properties
  ' =================================================================================

  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing)>
  Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
    Get
      Return m_DragIcon
    End Get
    Set(Value As Bitmap)
      m_DragIcon = Value
    End Set
  End Property

  Private m_DragIcon As Bitmap = Nothing

  <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
  Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
    Get
      Return m_DragMode
    End Get
    Set(Value As VBRUN.DragModeConstants)
      ' This setter does not assign m_DragMode itself. VB6Utils.SetDragMode receives the new mode,
      ' the current field and Control_MouseMoveDD as the mouse-move handler.
      VB6Utils.SetDragMode(Me, Value, m_DragMode, AddressOf Control_MouseMoveDD)
    End Set
  End Property

  Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

  Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
    ' Defaults to vbBeginDrag, so Drag() with no argument begins a classic drag through
    ' VB6Utils.StartDragDrop.
    VB6Utils.StartDragDrop(Me, action)
  End Sub

  ' =================================================================================
  ' Classic drag drop commodity type
  '
  ' this event appears in methods generated by the code converter,
  ' do not remove this event unless Label code is revised
  ' =================================================================================

  Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
  Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

  Private Sub Control_MouseMoveDD(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
    ' Each mouse move routed here while the handler is attached is forwarded to
    ' VB6Utils.CheckAutomaticDrag, with Nothing as the third argument.
    VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
  End Sub

  ' =================================================================================
  ' DDE members
  ' =================================================================================

  Friend ReadOnly Property DDEHelper As DDEHelper
    Get
      ' The helper is created on first use, so a label that never touches a DDE member never
      ' allocates one.
      If m_DDEHelper Is Nothing Then
        m_DDEHelper = New DDEHelper(Me)
      End If
      Return m_DDEHelper
    End Get
  End Property

  Private m_DDEHelper As DDEHelper

  ' DDE properties
  <Category("DDE"), DefaultValue(0S)>
  Public Property LinkMode As Short
    Get
      ' The helper stores LinkMode as VBRUN.LinkModeConstants, and it is converted to and from
      ' Short here. CType does not check that the Short matches a defined constant.
      Return CShort(DDEHelper.LinkMode)
    End Get
    Set(Value As Short)
      DDEHelper.LinkMode = CType(Value, VBRUN.LinkModeConstants)
    End Set
  End Property

  <Category("DDE"), DefaultValue("")>
  Public Property LinkTopic As String
    Get
      Return DDEHelper.LinkTopic
    End Get
    Set(Value As String)
      DDEHelper.LinkTopic = Value
    End Set
  End Property


  ' DDE events
  Public Event LinkClose As VB6EventHandler
  ''' <summary>
  ''' LinkClose, LinkOpen, LinkError and LinkNotify are declared, but nothing in this class raises
  ''' them.
  ''' </summary>
  Public Event LinkOpen As VB6ByrefShortEventHandler
  <VB6Annotation(WarningID:=VB6WarningID.LinkError)>
  <System.Obsolete("The LinkError event isn't supported. This event never fires in converted .NET projects.")>
  Public Event LinkError As VB6ByrefShortEventHandler

  ' DDE properties
  <Category("DDE"), DefaultValue("")>
  Public Property LinkItem As String
    Get
      Return DDEHelper.LinkItem
    End Get
    Set(Value As String)
      DDEHelper.LinkItem = Value
    End Set
  End Property

  <DefaultValue(50S), Category("DDE")>
  Public Property LinkTimeout As Short
    Get
      ' Timeout reads and writes go straight to the helper as Short, with 50 as the designer
      ' default.
      Return DDEHelper.LinkTimeout
    End Get
    Set(Value As Short)
      DDEHelper.LinkTimeout = Value
    End Set
  End Property


  ' DDE methods
  Public Sub LinkExecute(command As String)
    ' Each DDE method forwards to the lazily created helper, so calling any of them creates the
    ' helper if needed.
    DDEHelper.LinkExecute(command)
  End Sub

  Public Sub LinkPoke()
    DDEHelper.LinkPoke()
  End Sub

  Public Sub LinkRequest()
    DDEHelper.LinkRequest()
  End Sub

  Public Sub LinkSend()
    DDEHelper.LinkSend()
  End Sub

  ' DDE events
  Public Event LinkNotify As VB6EventHandler


  ' =================================================================================
  ' conversion operators
  ' =================================================================================

  Public Shared Widening Operator CType(var As VB6Variant) As VB6Label
    ' These operators let a VB6Variant be assigned to a VB6Label variable and back, through
    ' ConvertToType and ConvertFromType. Because both are Widening, no explicit CType is needed,
    ' even under Option Strict.
    Return VB6Variant.ConvertToType(Of VB6Label)(var)
  End Operator

  Public Shared Widening Operator CType(obj As VB6Label) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6Label)(obj)
  End Operator

End Class
