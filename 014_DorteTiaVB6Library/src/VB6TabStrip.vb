Imports System.ComponentModel
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.Events

''' <summary>
''' Emulates the TabStrip control; wraps and extends a .NET <see cref="TabControl"/> control.
''' </summary>
''' 
<DefaultEvent("Click")>
<ToolboxItem(True)>
<VB6Object("MSComctlLib.TabStrip", IgnoreMembers:="Tabs\..+", DefaultPropertyValues:="SizeMode=1,ShowToolTips=True",
           TranslateProperties:="HotTracking=HotTrack,MultiRow=Multiline,ShowTips=ShowToolTips")> _
Public Class VB6TabStrip : Inherits TabControl : Implements IVB6Control, ISupportInitialize, IVB6CopyProperties, IVB6ControlContainer, IClassicDragDrop

#Region "Declarations"

  '===============================================================================================================
  '===============================================================================================================
  '  Declarations
  '===============================================================================================================
  '===============================================================================================================

  Protected Friend ObjectIsInitializing As Boolean = True

  Private m_ScaleMode As ScaleModeConstants = ScaleModeConstants.vbTwips

  '===============================================================================================================
  '  Constructor
  '===============================================================================================================
#End Region

  Public Sub New()
  End Sub

  '===============================================================================================================
  '  Fields and Attributes
  '===============================================================================================================

#Region "Fields and Attributes"

  ''' <summary>
  ''' Used to retrieve the NET ocx control in the serialization code.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  ReadOnly Property NetObject As TabControl
    Get
      ' The control is its own TabControl, so serialization code works on this same instance.
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' Implements the <see cref="ISupportInitialize.BeginInit"/> method.
  ''' </summary>
  ''' 
  Public Sub BeginInit() Implements ISupportInitialize.BeginInit
  End Sub

  ''' <summary>
  ''' Implements the <see cref="ISupportInitialize.EndInit"/> method.
  ''' </summary>
  ''' 
  Public Sub EndInit() Implements ISupportInitialize.EndInit
    ' In design mode nothing below runs: no pages are wrapped and ObjectIsInitializing stays
    ' True.
    If VB6Utils.IsDesignMode Then Return
    Dim mc As TabPage
    Dim cc As VB6Tab
    ' Existing pages are wrapped only while the collection is still empty, so pages already
    ' registered through Tabs are not added a second time.
    If Me.Tabs.Count = 0 Then
      For Each mc In TabPages
        cc = Me.Tabs.Add(mc)
      Next
    End If
    ' Clearing the flag switches TabFixedWidth and TabFixedHeight from the stored fields to
    ' ItemSize, for both reading and writing. The design-mode return above leaves the flag set,
    ' so in the designer those two properties never touch ItemSize.
    ObjectIsInitializing = False
    TabFixedWidth = m_TabFixedWidth ' refresh
    TabFixedHeight = m_TabFixedHeight ' refresh
  End Sub

  '===============================================================================================================
  '  BEHAVIOR: Copy
  '===============================================================================================================

  ''' <summary>
  ''' Implements the <see cref="IVB6CopyProperties"/> interface.
  ''' </summary>
  ''' 
  Sub CopyFrom(control As Object) Implements IVB6CopyProperties.CopyFrom

    ' DirectCast throws InvalidCastException for any object that is not a VB6TabStrip; only
    ' Nothing gets through, and the next line returns on it.
    Dim ctl As VB6TabStrip = DirectCast(control, VB6TabStrip)
    If ctl Is Nothing Then Return

    ' copies all properties
    VB6Utils.CopyProperties(ctl, Me)

    ' copies image list
    Me.ImageList = ctl.ImageList

    ' copies tabs
    Dim ftab As VB6Tab, ttab As VB6Tab
    ' Tabs are appended to those already present; existing tabs are not removed first.
    For Each ftab In ctl.Tabs
      ttab = Me.Tabs.Add(-1, ftab.Key, ftab.Caption, 0)
      ' Key and Caption are already set by Add, and Width and Height are excluded here; the size
      ' is taken from the source TabPage on the next line instead.
      VB6Utils.CopyProperties(ftab, ttab, NameOf(ftab.Key), NameOf(ftab.Caption), NameOf(ftab.Width), NameOf(ftab.Height))
      ttab.Image = ftab.Image
      ttab.Object.Size = ftab.Object.Size
    Next
  End Sub

  '===============================================================================================================
  '  PROPERTY:  Name
  '===============================================================================================================

  ''' <summary>
  ''' Gets or sets the Name of the control.
  ''' </summary>
  ''' 
  Public Shadows Property Name As String Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(value As String)
      MyBase.Name = value
    End Set
  End Property

  '===============================================================================================================
  '  PROPERTY:  Index
  '===============================================================================================================

  ''' <summary>
  ''' Gets the index of the control, or -1 of the control is not part of an array.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  ReadOnly Property Index As Short Implements IVB6Component.Index
    Get
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  '===============================================================================================================
  '  PROPERTY:  Container
  '===============================================================================================================

  ''' <summary>
  ''' Returns the container of a control.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Shadows Property Container As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(value As Object)
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  '===============================================================================================================
  '  PROPERTY:  Parent
  '===============================================================================================================

  ''' <summary>
  ''' Returns the form or control that contains another control.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property

  '===============================================================================================================
  '  IVB6ControlContainer Implementation
  '===============================================================================================================

  ''' <summary>
  ''' Implements the homonymous interface method.
  ''' </summary>
  ''' 
  Protected Function AllocateGraphics(Optional defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
    ' The argument is not used; the result is always a fresh Graphics from CreateGraphics, owned
    ' by the caller and released with ReleaseGraphics.
    Return Me.CreateGraphics()
  End Function

  ''' <summary>
  ''' Implements the homonymous interface method.
  ''' </summary>
  ''' 
  Protected Sub ReleaseGraphics(gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
    ' Disposes whatever is passed in, so hand it only a Graphics from AllocateGraphics and never
    ' one owned by a paint event.
    gr.Dispose()
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  BEHAVIOR: Redraw Lightweight Controls
  '===============================================================================================================
  '===============================================================================================================

#Region "BEHAVIOR: Redraw Lightweight Controls"

  '===============================================================================================================
  '  OnPaint
  '===============================================================================================================

  ''' <summary>
  ''' Redraws all the lightweight controls
  ''' </summary>
  ''' 
  Protected Overrides Sub OnPaint(e As PaintEventArgs)
    ' The base paint runs first, so lightweight controls are drawn over the tab strip.
    MyBase.OnPaint(e)
    ' AllocateGraphics does not use e.Graphics but returns a new Graphics from CreateGraphics,
    ' so it must go back through ReleaseGraphics, which disposes it.
    Dim g As Graphics = Me.AllocateGraphics(e.Graphics)
    VB6Utils.RefreshLightweightControls(Me, g)
    Me.ReleaseGraphics(g)
  End Sub

  '===============================================================================================================
  '  TransparentControls
  '===============================================================================================================

  ''' <summary>
  ''' The list of all live children, this list is reset any time a new element
  ''' is added or deleted from the list.
  ''' </summary>
  ''' 
  Private m_TransparentControls As List(Of IVB6TransparentControl)

  ''' <summary>
  ''' Returns a list of all the transparent child controls.
  ''' </summary>
  ''' 
  Protected Friend Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
    Get
      ' GetTransparentControls receives the cached field together with the live Controls
      ' collection; the field is set back to Nothing whenever a VB6Image or VB6Label is added or
      ' removed.
      Return VB6Utils.GetTransparentControls(m_TransparentControls, Me.Controls)
    End Get
    Set(value As List(Of IVB6TransparentControl))
      m_TransparentControls = value
    End Set
  End Property

  '===============================================================================================================
  '  Handlers for ControlAdded, ControlRemoved
  '===============================================================================================================

  ''' <summary>
  ''' If a lightweight control is added or removed to the container, the cached list
  ''' of transparent controls must be reset to nothing. Note that the AddHandler/RemoveHandler
  ''' always fires when a control is added to the controls collection, and not only
  ''' when the item is added to the container.
  ''' </summary>
  ''' 
  Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) _
  Handles Me.ControlAdded, Me.ControlRemoved
    ' Only VB6Image and VB6Label reset the cached list; adding or removing any other control
    ' keeps it. The same handler serves both ControlAdded and ControlRemoved.
    If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
      m_TransparentControls = Nothing
    End If
  End Sub

  '===============================================================================================================
  '  Invalidate
  '===============================================================================================================

  ''' <summary>
  ''' Redefines the container's Invalidate.
  ''' </summary>
  ''' 
  Public Shadows Sub Invalidate() Implements IVB6ControlContainer.Invalidate
    MyBase.Invalidate()
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  BEHAVIOR: GEOMETRIC SCALING
  '===============================================================================================================
  '===============================================================================================================

#Region "BEHAVIOR: Geometric Scaling and Unit Conversions"

  ''' <summary>
  ''' ScaleMode always returns 1 - Twips.
  ''' </summary>
  ''' 
  Private Property ScaleMode As ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
    Get
      ' Fixed at twips, and the setter ignores assignments, so every default scale in ScaleX and
      ' ScaleY is twips.
      Return ScaleModeConstants.vbTwips
    End Get
    Set(value As ScaleModeConstants)
      ' on purpose do nothing
    End Set
  End Property

  ''' <summary>
  ''' Converts a measure horizontal from scale <paramref name="fromScale"/> to scale
  ''' <paramref name="toScale"/>.
  ''' </summary>
  ''' <param name="width">The value to be converted.</param>
  ''' <param name="fromScale">The ScaleMode of origin (from.)</param>
  ''' <param name="toScale">The ScaleMode for the conversion (to), by default ScaleMode.</param>
  ''' <returns>The transformed value.</returns>
  ''' 
  Private Function ScaleX(ByVal width As Single,
                         Optional ByVal fromScale As Integer = -1,
                         Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
    ' In design mode the value is returned unconverted, so ToPixelsX, ToPixelsY, FromPixelsX and
    ' FromPixelsY pass design-time values through unchanged, apart from rounding.
    If Me.DesignMode Then Return width
    ' A negative scale means the default ScaleMode, which is always twips here.
    If fromScale < 0 Then fromScale = ScaleMode
    If toScale < 0 Then toScale = ScaleMode
    ' Divides by the source ratio and multiplies by the target ratio; when fromScale equals
    ' toScale the value comes back unchanged, apart from Single rounding.
    Return width / VB6Utils.UnitToPixelRatio(fromScale, True) * VB6Utils.UnitToPixelRatio(toScale, True)
  End Function

  ''' <summary>
  ''' Converts a measure vertical from scale <paramref name="fromScale"/> to scale
  ''' <paramref name="toScale"/>.
  ''' </summary>
  ''' <param name="height">The value to be converted.</param>
  ''' <param name="fromScale">The ScaleMode of origin (from).</param>
  ''' <param name="toScale">The ScaleMode for the conversion (to), by default ScaleMode.</param>
  ''' <returns>The transformed value.</returns>
  ''' 
  Private Function ScaleY(ByVal height As Single,
                         Optional ByVal fromScale As Integer = -1,
                         Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
    If Me.DesignMode Then Return height
    ' Same defaults as ScaleX; the False flag selects the vertical ratio.
    If fromScale < 0 Then fromScale = ScaleMode
    If toScale < 0 Then toScale = ScaleMode
    Return height / VB6Utils.UnitToPixelRatio(fromScale, False) * VB6Utils.UnitToPixelRatio(toScale, False)
  End Function

  '===============================================================================================================
  '  ToPixelsX/ToPixelsY
  '===============================================================================================================

  ''' <summary>
  ''' Shortcut for ScaleX(x, ...., XXscrTwips).
  ''' </summary>
  ''' 
  Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
    ' CInt rounds to the nearest integer with halves going to the even number, e.g. 2.5 pixels
    ' becomes 2 and 3.5 becomes 4.
    Return CInt(ScaleX(x, , ScaleModeConstants.vbPixels))
  End Function

  ''' <summary>
  ''' Shortcut for ScaleY(y, ...., XXscrTwips).
  ''' </summary>
  ''' 
  Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
    ' Same rounding as ToPixelsX: halves go to the even integer.
    Return CInt(ScaleY(y, , ScaleModeConstants.vbPixels))
  End Function

  '===============================================================================================================
  '  FromPixelsX/FromPixelsX
  '===============================================================================================================

  ''' <summary>
  ''' Shortcut for ScaleX(x, XXscrTwips).
  ''' </summary>
  ''' 
  Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
    ' Converts from pixels to the default scale, twips.
    Return ScaleX(x, ScaleModeConstants.vbPixels)
  End Function

  ''' <summary>
  ''' Shortcut for ScaleY(y, XXscrTwips).
  ''' </summary>
  ''' 
  Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
    Return ScaleY(y, ScaleModeConstants.vbPixels)
  End Function

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  PROPERTIES, EVENTS, METHODS
  '===============================================================================================================
  '===============================================================================================================

  '===============================================================================================================
  '  PROPERTY : ImageList
  '===============================================================================================================

#Region "PROPERTY: ImageList"

  Private m_ImageList As VB6ImageList

  ''' <summary>
  ''' Gets or sets a VB6ImageList control that contains the icons for the TabStrip control.
  ''' </summary>
  ''' 
  <DefaultValue(GetType(VB6ImageList), Nothing)>
  <Category("Behavior"), Localizable(True)>
  Public Shadows Property ImageList As VB6ImageList
    Get
      ' Returns the wrapper, not TabControl.ImageList.
      Return m_ImageList
    End Get
    Set(value As VB6ImageList)
      m_ImageList = value
      If value IsNot Nothing Then
        ' The wrapper is kept in the field while the base receives its inner ImageList; Nothing
        ' clears both.
        MyBase.ImageList = value.ImageList
      Else
        MyBase.ImageList = Nothing
      End If
    End Set
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  TabStrip-specific Properties
  '===============================================================================================================
  '===============================================================================================================

#Region "PROPERTY: Tabs"

  ''' <summary>
  ''' Created with the control itself before the constructor body runs, and Tabs has no setter, so
  ''' Tabs is never Nothing.
  ''' </summary>
  Private m_Tabs As VB6Tabs = New VB6Tabs(Me)

  ''' <summary>
  ''' Returns the collection of Tab objects.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  ReadOnly Property Tabs As VB6Tabs
    Get
      Return m_Tabs
    End Get
  End Property

#End Region

#Region "PROPERTY: Style"

  ''' <summary>
  ''' Gets or sets a value that determines the look and behaviors of tabs on the TabStrip control.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property Style As MSComctlLib.TabStyleConstants
    Get
      ' Any appearance other than the two button styles reports tabTabs.
      Select Case Appearance
        Case TabAppearance.Buttons : Return MSComctlLib.TabStyleConstants.tabButtons
        Case TabAppearance.FlatButtons : Return MSComctlLib.TabStyleConstants.tabFlatButtons
        Case Else : Return MSComctlLib.TabStyleConstants.tabTabs
      End Select
    End Get
    Set(value As MSComctlLib.TabStyleConstants)
      Select Case value
        Case MSComctlLib.TabStyleConstants.tabTabs : Appearance = TabAppearance.Normal
        Case MSComctlLib.TabStyleConstants.tabButtons : Appearance = TabAppearance.Buttons
        Case MSComctlLib.TabStyleConstants.tabFlatButtons : Appearance = TabAppearance.FlatButtons
        ' Any other value goes to InvalidPropertyValue, and Appearance is not assigned.
        Case Else : VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

#End Region

#Region "PROPERTY: HotTracking"

  ''' <summary>
  ''' Gets or sets a value that determines whether the tabs change appearance when the mouse passes over them.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Shadows Property HotTracking As Boolean
    Get
      Return MyBase.HotTrack
    End Get
    Set(value As Boolean)
      MyBase.HotTrack = value
    End Set
  End Property

#End Region

#Region "PROPERTY: MultiRow"

  ''' <summary>
  ''' Gets or sets a value that determines whether the TabStrip object displays multiple rows of tabs when
  ''' needed to display all tabs.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Shadows Property MultiRow As Boolean
    Get
      Return Multiline
    End Get
    Set(value As Boolean)
      Multiline = value
    End Set
  End Property

#End Region

#Region "PROPERTY: Placement"

  '''<summary>
  ''' Gets or sets a value that determines the placement of tabs in the TabStrip control.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property Placement As MSComctlLib.PlacementConstants
    Get
      ' TabAlignment has exactly these four members, so one case always matches.
      Select Case Alignment
        Case TabAlignment.Top : Return MSComctlLib.PlacementConstants.tabPlacementTop
        Case TabAlignment.Bottom : Return MSComctlLib.PlacementConstants.tabPlacementBottom
        Case TabAlignment.Left : Return MSComctlLib.PlacementConstants.tabPlacementLeft
        Case TabAlignment.Right : Return MSComctlLib.PlacementConstants.tabPlacementRight
      End Select
    End Get
    Set(value As MSComctlLib.PlacementConstants)
      Select Case value
        Case MSComctlLib.PlacementConstants.tabPlacementTop : Alignment = TabAlignment.Top
        Case MSComctlLib.PlacementConstants.tabPlacementBottom : Alignment = TabAlignment.Bottom
        Case MSComctlLib.PlacementConstants.tabPlacementLeft : Alignment = TabAlignment.Left
        Case MSComctlLib.PlacementConstants.tabPlacementRight : Alignment = TabAlignment.Right
        ' Any other value goes to InvalidPropertyValue, and Alignment is not assigned.
        Case Else : VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

#End Region

#Region "PROPERTY: ShowTips"

  ''' <summary>
  ''' Gets or sets a value that indicates whether tabs on the control display tooltips.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Shadows Property ShowTips As Boolean
    Get
      Return ShowToolTips
    End Get
    Set(value As Boolean)
      ShowToolTips = value
    End Set
  End Property

#End Region

#Region "PROPERTY: TabWidthStyle"

  ''' <summary>
  ''' Gets or sets a value that determines how the width of a tab is calculated.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property TabWidthStyle As MSComctlLib.TabWidthStyleConstants
    Get
      ' TabSizeMode has exactly these three members, so one case always matches.
      Select Case SizeMode
        Case TabSizeMode.Normal : Return MSComctlLib.TabWidthStyleConstants.tabNonJustified
        Case TabSizeMode.FillToRight : Return MSComctlLib.TabWidthStyleConstants.tabJustified
        Case TabSizeMode.Fixed : Return MSComctlLib.TabWidthStyleConstants.tabFixed
      End Select
    End Get
    Set(value As MSComctlLib.TabWidthStyleConstants)
      Select Case value
        Case MSComctlLib.TabWidthStyleConstants.tabFixed : SizeMode = TabSizeMode.Fixed
        Case MSComctlLib.TabWidthStyleConstants.tabJustified : SizeMode = TabSizeMode.FillToRight
        Case MSComctlLib.TabWidthStyleConstants.tabNonJustified : SizeMode = TabSizeMode.Normal
        ' Any other value goes to InvalidPropertyValue, and SizeMode is not assigned.
        Case Else : VB6Errors.InvalidPropertyValue(Nothing)
      End Select
    End Set
  End Property

#End Region

#Region "PROPERTY: ClientLeft/Top/Width/Height"

  ''' <summary>
  ''' Gets or sets the left edge of the client area relative to the left edge of the form 
  ''' (or the left edge of its container if the control’s ancestor isn’t a form.)
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property ClientLeft As Single
    Get
      ' Left is already in the control's legacy units relative to its container, so only the
      ' DisplayRectangle offset is converted, as a size.
      Return Me.Left + VB6Utils.FromPixelX(Me, Me.DisplayRectangle.Left, True)
    End Get
    Set(value As Single)
      ' Assigning raises the read-only error rather than being ignored; the same holds for
      ' ClientTop, ClientWidth and ClientHeight.
      VB6Errors.ReadOnlyProperty(NameOf(ClientLeft) & " property is readonly")
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets a value that determines the top edge of the client area relative 
  ''' to the top edge of the form (or the top edge of its container if the control ancestor 
  ''' isn’t a form.)
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property ClientTop As Single
    Get
      ' Same as ClientLeft: only the DisplayRectangle offset is converted.
      Return Me.Top + VB6Utils.FromPixelY(Me, Me.DisplayRectangle.Top, True, False)
    End Get
    Set(value As Single)
      VB6Errors.ReadOnlyProperty(NameOf(ClientTop) & " property is readonly")
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets a value that determines the width of the client area.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property ClientWidth As Single
    Get
      Return VB6Utils.FromPixelX(Me, Me.DisplayRectangle.Width, True)
    End Get
    Set(value As Single)
      VB6Errors.ReadOnlyProperty(NameOf(ClientWidth) & " property is readonly")
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets a value that determines the height of the client area.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property ClientHeight As Single
    Get
      Return VB6Utils.FromPixelY(Me, Me.DisplayRectangle.Height, True, False)
    End Get
    Set(value As Single)
      VB6Errors.ReadOnlyProperty(NameOf(ClientHeight) & " property is readonly")
    End Set
  End Property

#End Region

#Region "PROPERTY: TabFixedWidth"

  Dim m_TabFixedWidth As Short

  ''' <summary>
  ''' TabFixedWidth property. In VB it sets or returns the width of a tab. 
  ''' In the .NET version it affects the <see cref="TabControl.ItemSize"/> property.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property TabFixedWidth As Short
    Get
      If ObjectIsInitializing Then
        Return m_TabFixedWidth
      Else
        ' CShort rounds to the nearest whole unit, with halves going to the even number, and
        ' throws OverflowException outside -32768 to 32767, e.g. for a converted width of 33000.
        Return CShort(VB6Utils.FromPixelX(Me, ItemSize.Width, True))
      End If
    End Get
    Set(value As Short)
      m_TabFixedWidth = value
      ' While ObjectIsInitializing is set the value is only stored and ItemSize is untouched.
      ' The flag starts True and only EndInit clears it, so a strip created in code without
      ' EndInit keeps storing here and never resizes its tabs.
      If ObjectIsInitializing Then Exit Property
      ' Only the width changes and the current ItemSize height is kept. isSize True converts the
      ' value as a size, not a position.
      Dim w As Integer = VB6Utils.ToPixelX(Me, value, True)
      ItemSize = New Size(w, ItemSize.Height)
    End Set
  End Property

#End Region

#Region "PROPERTY: TabFixedHeight"

  Dim m_TabFixedHeight As Short

  ''' <summary>
  ''' TabFixedHeight property.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Property TabFixedHeight As Short
    Get
      If ObjectIsInitializing Then
        Return m_TabFixedHeight
      Else
        ' CShort rounds halves to even and throws OverflowException beyond the Short range.
        Return CShort(VB6Utils.FromPixelY(Me, ItemSize.Height, True, False))
      End If
    End Get
    Set(value As Short)
      m_TabFixedHeight = value
      ' Same rule as TabFixedWidth: during initialization the height is only stored.
      If ObjectIsInitializing Then Exit Property
      Dim h As Integer = VB6Utils.ToPixelY(Me, value, True, False)
      ' Only the height changes and the current ItemSize width is kept.
      ItemSize = New Size(ItemSize.Width, h)
    End Set
  End Property

#End Region

  '===============================================================================================================
  '  REGION: Properties, methods and events specific to TabStrip
  '===============================================================================================================

#Region "PROPERTY: SelectedItem"

  ''' <summary>
  ''' Returns the selected tab in the control. 
  ''' Setting this property also triggers a BeforeClick event.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property SelectedItem As VB6Tab
    Get
      ' Maps the selected TabPage back to its VB6Tab wrapper; with no selection the result is
      ' Nothing.
      Return If(SelectedTab Is Nothing, Nothing, Me.Tabs.FindVB6Item(SelectedTab))
    End Get
    Set(item As VB6Tab)
      If item Is Nothing Then
        ' Nothing clears the selection through TabControl.SelectedTab.
        SelectedTab = Nothing
      ElseIf SelectedTab IsNot item.Object Then
        ' Changing to another tab goes through OnDeselecting and OnSelectedIndexChanged, which
        ' raise the cancellable BeforeClick and then Click.
        SelectedTab = item.Object
      Else
        ' if the tab doesn't change value then the click event would not triggered.
        ' since this is clearly a scenario that must be possible, VB introduced 
        ' a dedicated BeforeClick event to be triggered when setting this property.
        ' 
        Dim before As Short = 0
        ' Reselecting the current tab raises no SelectedIndexChanged, so BeforeClick and Click
        ' are raised here directly, in that order.
        VB6ByrefShortEventDispatcher.Raise(Me, "BeforeClick", before)

        ' after the event we fire the Click event
        VB6EventDispatcher.Raise(Me, "Click")
      End If
    End Set
  End Property

#End Region

#Region "PROPERTY: MultiSelect"

  ''' <summary>
  ''' Gets or sets a value that returns or sets a value indicating which objects are selected. MultiSelect is not supported.
  ''' </summary>
  ''' 
  <Obsolete("The MultiSelect property isn't supported. It always returns False, assigning True to it throws an exception.")>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <VB6Annotation(WarningID:=VB6WarningID.TabStrip_MultiSelect)>
  Property MultiSelect As Boolean
    Get
      Return False
    End Get
    Set(value As Boolean)
      If value Then VB6Errors.UnsupportedMember(Me, "The MultiSelect property isn't supported. It always returns False, assigning True to it throws an exception.")
    End Set
  End Property

#End Region

#Region "PROPERTY: Separators"

  ''' <summary>
  ''' Gets or sets a value indicating whether this object displays separators between tabs. It's not supported.
  ''' </summary>
  '''
  <Obsolete("The Separators property isn't supported. It always returns True, assigning False to it throws an exception.")>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> <VB6Annotation(WarningID:=VB6WarningID.TabStrip_Separators)>
  Property Separators As Boolean
    Get
      Return True
    End Get
    Set(value As Boolean)
      If Not value Then VB6Errors.UnsupportedMember(Me, "The Separators property isn't supported. It always returns True, assigning False to it throws an exception.")
    End Set
  End Property

#End Region

#Region "PROPERTY: TabMinWidth"

  ''' <summary>
  ''' Returns or sets a value specifying the minimum width, in twips, of a tab. TabMinWidth is not supported.
  ''' </summary>
  '''
  <Obsolete("The TabMinWidth property isn't supported. It always returns 0, assigning a non-zero value to it throws an exception.")>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.TabStrip_TabMinWidth)>
  Property TabMinWidth As Single
    Get
      Return 0!
    End Get
    Set(value As Single)
      If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The TabMinWidth property isn't supported. It always returns 0, assigning a non-zero value to it throws an exception.")
    End Set
  End Property

#End Region

#Region "PROPERTY: TabStyle"

  ''' <summary>
  ''' Returns or sets a value that determines the appearance and functionality of a tab element.
  ''' </summary>
  '''
  <Obsolete("The TabStyle property isn't supported. It always returns 0-Standard, assigning a non-zero value to it throws an exception.")>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.TabStrip_TabStyle)>
  Property TabStyle As MSComctlLib.TabSelStyleConstants
    Get
      Return MSComctlLib.TabSelStyleConstants.tabTabStandard
    End Get
    Set(value As MSComctlLib.TabSelStyleConstants)
      If value <> MSComctlLib.TabSelStyleConstants.tabTabStandard Then VB6Errors.UnsupportedMember(Me, "The TabStyle property isn't supported. It always returns 0-Standard, assigning a non-zero value to it throws an exception.")
    End Set
  End Property

#End Region

#Region "METHOD: DeselectAll"

  ''' <summary>
  ''' Deselects all tab objects in the TabStrip control. DeselectAll is not supported.
  ''' </summary>
  ''' 
  <VB6Annotation(WarningID:=VB6WarningID.TabStrip_DeselectAll)>
  <Obsolete("The DeselectAll method isn't supported. Executing it has no effect whatsoever.")>
  Sub DeselectAll()
    VB6Errors.UnsupportedMember(Me, "The DeselectAll method isn't supported. Executing it has no effect whatsoever.")
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  ' Code to manage the click events when clicking on a tabpage header.
  '===============================================================================================================
  '===============================================================================================================

#Region "BeforeClick Event"

  Public Event BeforeClick As VB6ByrefShortEventHandler
  Public Shadows Event Click As VB6EventHandler

  ''' <summary>
  ''' In .NET is the only event that knows that it is going to change the tab to select.
  ''' It allows validations but it is not allowed, as in VB6, to change the selected tab.
  ''' </summary>
  Friend IgnoreClickEvents As Boolean = False

  Protected Overrides Sub OnDeselecting(e As TabControlCancelEventArgs)
    ' The base call runs first, so .NET Deselecting handlers see the change before BeforeClick
    ' and their Cancel is passed on to it.
    MyBase.OnDeselecting(e)
    ' With IgnoreClickEvents set the tab changes without BeforeClick, so VB6 code cannot cancel
    ' it.
    If IgnoreClickEvents Then Exit Sub
    ' VB converts True to -1 and False to 0, so a cancel already set by a Deselecting handler
    ' reaches BeforeClick as -1.
    Dim before As Short = CShort(e.Cancel)
    VB6ByrefShortEventDispatcher.Raise(Me, "BeforeClick", before)
    ' Any non-zero value left by the handlers cancels the switch; zero never clears a cancel
    ' that was already set.
    If before <> 0 Then e.Cancel = True
  End Sub

  Protected Overrides Sub OnSelectedIndexChanged(e As System.EventArgs)
    ' Click is raised only after the .NET SelectedIndexChanged handlers, never in design mode
    ' and never while IgnoreClickEvents is set.
    MyBase.OnSelectedIndexChanged(e)
    ' raises the Click event
    If Not VB6Utils.IsDesignMode AndAlso Not IgnoreClickEvents Then
      VB6EventDispatcher.Raise(Me, "Click")
    End If
  End Sub

  Friend Sub RegisterItemEvents(vb6item As VB6Tab, register As Boolean)
    Dim page As TabPage = vb6item.Object
    If register Then
      ' Each call with True adds one more handler, so a page must be unregistered with False as
      ' often as it was registered, or its MouseLeave keeps being forwarded more than once.
      AddHandler page.MouseLeave, AddressOf Control_MouseLeave
    Else
      RemoveHandler page.MouseLeave, AddressOf Control_MouseLeave
    End If
  End Sub

  Private Sub Control_MouseLeave(sender As Object, e As EventArgs)
    ' Leaving a tab page is reported as leaving the strip itself.
    VB6Utils.NotifyMouseLeave(Me)
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  PROPERTY : Left
  '===============================================================================================================
  '===============================================================================================================

#Region "LAYOUT: Left"

  ''' <summary>
  ''' Returns or sets the x-coordinate of the control’s edge to the left edge 
  ''' of the form or frame that contains it.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Left As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  PROPERTY : Top
  '===============================================================================================================
  '===============================================================================================================

#Region "LAYOUT: Top"

  ''' <summary>
  ''' Returns or sets the y-coordinate of the control’s edge to the top of 
  ''' the form, MDI form, or frame.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Top As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  PROPERTY : Width
  '===============================================================================================================
  '===============================================================================================================

#Region "LAYOUT: Width"

  ''' <summary>
  ''' Returns the width of an object from one side to another.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Width As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  PROPERTY : Height
  '===============================================================================================================
  '===============================================================================================================

#Region "LAYOUT: Height"

  ''' <summary>
  ''' Returns the height of an object from one side to another.
  ''' </summary>
  '''
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Height As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  METHOD: 			Move
  '===============================================================================================================
  '===============================================================================================================

#Region "METHOD: Move()"

  ''' <summary>
  ''' Moves a component.
  ''' </summary>
  ''' <param name="left">Required.  Single.  Determines the new Left property value in twips.</param>
  ''' <param name="top">Optional.  Variant.  Determines the new Top property value in twips.</param>
  ''' <param name="width">Optional.  Variant.  Determines the new Width property value in twips.</param>
  ''' <param name="height">Optional.  Variant.  Determines the new Height property value in twips.</param>
  ''' 
  Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument, so passing it explicitly also keeps the current
    ' value. The current values are read through the shadowed properties, so they are in the
    ' same units as the arguments.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height
    ' Positions convert with isSize False and sizes with True, and a single SetBounds call
    ' applies all four values together instead of going through four setters.
    SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  METHOD: 			ZOrder
  '===============================================================================================================
  '===============================================================================================================

#Region "METHOD: ZOrder()"

  ''' <summary>
  ''' Places a specified MDIForm or Form at the front or back of the z-order within its graphical level. Or when used with objects, places objects at the front or back of the z-order within their container.
  ''' </summary>
  ''' 
  Public Sub ZOrder(Optional position As Integer = 0)
    VB6Utils.ZOrder(Me, position)
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  ' PROPERTY:  MousePointer
  '===============================================================================================================
  '===============================================================================================================

#Region "PROPERTY: MousePointer"

  ''' <summary>
  ''' Implements the MousePointer property.
  ''' </summary>
  ''' 
  Private m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault

  <Browsable(False)>
  <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")>
  Public Shadows Property MousePointer As MSComctlLib.MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(value As MSComctlLib.MousePointerConstants)
      ' The new pointer goes to SetMouseCursor together with the stored MouseIcon, before the
      ' field is updated.
      VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
      m_MousePointer = value
    End Set
  End Property

#End Region

  '===============================================================================================================
  ' PROPERTY:  MouseIcon
  '===============================================================================================================

#Region "PROPERTY: MouseIcon"

  ''' <summary>
  ''' Implements The MouseIcon property.
  ''' </summary>
  ''' 
  Private m_MouseIcon As Icon
  '
  <Browsable(False)>
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
  <DefaultValue(GetType(Icon), Nothing)>
  Public Shadows Property MouseIcon As Icon
    Get
      Return m_MouseIcon
    End Get
    Set(value As Icon)
      ' Paired with MousePointer: the stored pointer and the new icon both go to SetMouseCursor,
      ' so changing either one recomputes the cursor from the pair.
      VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
      m_MouseIcon = value
    End Set
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  ' EVENTS: Mouse, Keyboard, and Drag & Drop
  '===============================================================================================================
  '===============================================================================================================

#Region "EVENT: 	DblClick"

  ''' <summary>
  ''' Occurs when an operation, a mouse click, results in a double click.
  ''' </summary>
  ''' 
  Public Event DblClick As VB6EventHandler

  Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    ' DblClick carries no arguments; the button and position in e are not passed on.
    VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub

#End Region

#Region "EVENT: 	MouseDown(Button As Integer, Shift As Integer, X As single, Y As single)"

  ''' <summary>
  ''' Occurs when a mouse button is pressed.
  ''' </summary>
  ''' 
  Public Shadows Event MouseDown As VB6MouseEventHandler

  Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
    ' The base handlers run first, then the VB6 event; the same order holds for the other mouse,
    ' keyboard, focus and Validate overrides below.
    MyBase.OnMouseDown(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub

#End Region

#Region "EVENT: 	MouseUp(Button As Integer, Shift As Integer, X As single, Y As single)"

  ''' <summary>
  ''' Occurs when a mouse button is released.
  ''' </summary>
  ''' 
  Public Shadows Event MouseUp As VB6MouseEventHandler

  Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub

#End Region

#Region "EVENT: MouseMove(Button As Integer, Shift As Integer, X As single, Y As single)"

  ''' <summary>
  ''' Occurs when the mouse pointer is moved over an object.
  ''' </summary>
  ''' 
  Public Shadows Event MouseMove As VB6MouseEventHandler

  Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '  PROPERTY:  hWnd
  '===============================================================================================================
  '===============================================================================================================

#Region "PROPERTY: hWnd"

  ''' <summary>
  ''' Returns a handle (from Microsoft Windows) to an object's window.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  ReadOnly Property hWnd As Integer
    Get
      Return VB6Utils.GetControlHandle(Me)
    End Get
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  ' PROPERTY:  ToolTipText
  '===============================================================================================================
  '===============================================================================================================

#Region "PROPERTY: ToolTipText"

  ''' <summary>
  ''' Returns or sets the text displayed when the mouse is paused over the control.
  ''' </summary>
  ''' 
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Shadows Property ToolTipText As String
    Get
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(value As String)
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  ' EVENTS: Keyboard
  '===============================================================================================================
  '===============================================================================================================

#Region "EVENT: KeyDown(KeyCode As Integer, Shift As Integer)"

  ''' <summary>
  ''' Occurs when a user presses a key while an object has the focus.
  ''' </summary>
  ''' 
  Public Shadows Event KeyDown As VB6KeyEventHandler

  Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyDown(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
  End Sub

#End Region

#Region "EVENT: KeyUp(KeyCode As Integer, Shift As Integer)"

  ''' <summary>
  ''' Occurs when the user releases a key while an object has the focus.
  ''' </summary>
  ''' 
  Public Shadows Event KeyUp As VB6KeyEventHandler

  Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
    MyBase.OnKeyUp(e)
    VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
  End Sub

#End Region

#Region "EVENT: KeyPress(KeyAscii As Integer)"

  ''' <summary>
  ''' Occurs when the user presses and releases an ANSI key.
  ''' </summary>
  ''' 
  Public Shadows Event KeyPress As VB6KeyPressEventHandler

  Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
    MyBase.OnKeyPress(e)
    VB6Utils.DispatchKeyPressEvent(Me, e)
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  ' METHODS: Focus Methods
  '===============================================================================================================
  '===============================================================================================================

#Region "METHOD: SetFocus"

  ''' <summary>
  ''' Moves the focus to the specified form, control or data access page.
  ''' </summary>
  ''' 
  Public Sub SetFocus()
    Me.Focus()
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  ' EVENTS: Focus Events
  '===============================================================================================================
  '===============================================================================================================

#Region "EVENT: Gotfocus"

  ''' <summary>
  ''' Occurs when an object receives the focus.
  ''' </summary>
  ''' 
  Public Shadows Event GotFocus As VB6EventHandler

  Protected Overrides Sub OnGotFocus(e As EventArgs)
    MyBase.OnGotFocus(e)
    VB6EventDispatcher.Raise(Me, "GotFocus")
  End Sub

#End Region

#Region "EVENT: LostFocus"

  ''' <summary>
  ''' Occurs when an object loses the focus.
  ''' </summary>
  ''' 
  Public Shadows Event LostFocus As VB6EventHandler

  Protected Overrides Sub OnLostFocus(e As EventArgs)
    MyBase.OnLostFocus(e)
    VB6EventDispatcher.Raise(Me, "LostFocus")
  End Sub

#End Region

#Region "EVENT: Validate(Cancel As Boolean)"

  ''' <summary>
  ''' Occurs after an object loses focus but before the CausesValidation property is set to True.
  ''' </summary>
  ''' 
  Public Event Validate As VB6CancelEventHandler

  Protected Overrides Sub OnValidating(e As CancelEventArgs)
    MyBase.OnValidating(e)
    ' e is handed on, so DispatchValidate works on the same CancelEventArgs that the .NET
    ' Validating handlers already saw.
    VB6Utils.DispatchValidate(Me, e)
  End Sub

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '	PROPERTY:  Object
  '===============================================================================================================
  '===============================================================================================================

#Region "PROPERTY: Object"

  ''' <summary>
  ''' Returns the object to which the container object is bound.
  ''' </summary>
  ''' 
  <VB6Annotation(WarningID:=VB6WarningID.Object)>
  <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
  ReadOnly Property [Object] As Object
    Get
      Return Me
    End Get
  End Property

#End Region

  '===============================================================================================================
  '===============================================================================================================
  '	PROPERTY:  DataBindings
  '===============================================================================================================
  '===============================================================================================================

#Region "PROPERTY: DataBindings"

  ''' <summary>
  ''' Returns a reference to the DataBindings collection for this control. Not supported.
  ''' </summary>
  ''' 
  <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
  <Browsable(False)>
  <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
  Shadows ReadOnly Property DataBindings As VB6DataBindings
    Get
      Return Nothing
    End Get
  End Property

#End Region

  '===============================================================================================================
  '  HelpContextID
  '===============================================================================================================

#Region "BEHAVIOR: HelpContextID"

  Dim m_HelpContextID As Integer

  <Category("Help")>
  <Localizable(True)>
  <DefaultValue(0)>
  Property HelpContextID As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(value As Integer)
      m_HelpContextID = value
    End Set
  End Property

#End Region

  '===============================================================================================================
  '  WhatsThisHelpID
  '===============================================================================================================

#Region "BEHAVIOR:WhatsThisHelpID"

  Dim m_WhatsThisHelpID As Integer

  <DefaultValue(0)>
  <Category("Help")>
  <Localizable(True)>
  Property WhatsThisHelpID As Integer
    Get
      Return m_WhatsThisHelpID
    End Get
    Set(value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property

#End Region

  '===============================================================================================================
  '  ShowWhatsThis
  '===============================================================================================================

#Region "BEHAVIOR: ShowWhatsThis"

  ''' <summary>
  ''' Creates the "What's This?" pop-up message box for a control. 
  ''' </summary>
  ''' 
  Public Sub ShowWhatsThis()
    ' Reading Handle creates the window handle if it does not exist yet.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
  End Sub

#End Region

  '===============================================================================================================
  '  OnHelpRequested
  '===============================================================================================================

#Region "BEHAVIOR: OnHelpRequested"

  Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
    ' .NET HelpRequested handlers run only when ShowHelp returns False; when ShowHelp returns
    ' True the base call is skipped.
    If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
      MyBase.OnHelpRequested(e)
    End If
  End Sub

#End Region

  '===============================================================================================================
  '  EVENTS: OLEStartDrag,OLECompleteDrag, OLEDragOver, OLEGiveFeedback, OLEDragDrop, OLESetData
  '===============================================================================================================

#Region "OLE Drag & Drop Events"

  ''' <summary>
  ''' Occurs when the GetData method fails or when the GetFormat method returns False.
  ''' </summary>
  ''' 
  Public Event OLEStartDrag As VB6OLEStartDragEventHandler

  ''' <summary>
  ''' Occurs when the drop operation is completed.
  ''' </summary>
  ''' 
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

  ''' <summary>
  ''' Occurs when the mouse is moved while dragging.
  ''' </summary>
  ''' 
  Public Event OLEDragOver As VB6OLEDragOverEventHandler

  ''' <summary>
  ''' Occurs during an OLE drag operation, after the DragOver event.
  ''' </summary>
  ''' 
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

  ''' <summary>
  ''' Occurs when a drop operation takes place. The program that receives the drop
  ''' also receives information from the data object sent by the OLE drag method.
  ''' </summary>
  '''
  Public Event OLEDragDrop As VB6OLEDragDropEventHandler

  ''' <summary>
  ''' Occurs when a drop operation requires data from you, and a valid FORMAT value 
  ''' wasn’t specified in the SetData method of the source DataObject.
  ''' </summary>
  ''' 
  Public Event OLESetData As VB6OLESetDataEventHandler

#End Region

  '===============================================================================================================
  '  METHOD: OLEDrag
  '===============================================================================================================

#Region "METHOD: OLEDrag"

  ''' <summary>
  ''' Initiates an OLE drag operation and OLEDragDrop event on the target object.
  ''' </summary>
  ''' 
  Public Sub OLEDrag()
    VB6Utils.StartOLEDragDrop(Me, Nothing)
  End Sub

#End Region

  '===============================================================================================================
  '  OLEDropMode
  '===============================================================================================================

#Region "BEHAVIOR: OLEDropMode"

  Dim m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

  ''' <summary>
  ''' Returns or sets a value that determines whether a source component can act as an 
  ''' OLE drop target and, if so, how the component handles drop operations.
  ''' </summary>
  ''' 
  <DefaultValue(GetType(OLEDropConstants), "0")>
  <Category("Behavior"), Localizable(True)>
  Shadows Property OLEDropMode As OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(value As OLEDropConstants)
      m_OLEDropMode = value
      ' AllowDrop is on for every mode except vbOLEDropNone; with it off, Windows Forms raises
      ' no drag events, so the drag handlers below do not run.
      Me.AllowDrop = (value <> OLEDropConstants.vbOLEDropNone)
    End Set
  End Property

#End Region

  '===============================================================================================================
  ' Handling DragEnter, DragOver, DragDrop, DragLeave
  '===============================================================================================================

#Region "Handling DragEnter, DragOver, DragDrop, DragLeave"

  Protected Overrides Sub OnDragEnter(e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragEnter(e)
    ' The base handlers run first, then the VB6 OLEDragOver dispatch with the matching state.
    ProcessDragOver(e, DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(e)
    ProcessDragOver(e, DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(e As EventArgs)
    MyBase.OnDragLeave(e)
    ' DragLeave carries no DragEventArgs, so one is built with no data, key state 0, position
    ' (0, 0), and all effects both allowed and set.
    Dim de As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    ProcessDragOver(de, DragOverConstants.vbLeave)
  End Sub

  Protected Overrides Sub OnDragDrop(e As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragDrop(e)
    ProcessDragDrop(e)
  End Sub

  Private Sub ProcessDragOver(e As System.Windows.Forms.DragEventArgs, state As DragOverConstants)
    ' all the DD handling is in the DD module : common code for all controls.
    VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
  End Sub

  Private Sub ProcessDragDrop(e As System.Windows.Forms.DragEventArgs)
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub

#End Region

  '===============================================================================================================
  '  BEHAVIOR: Classic DragDrop Events
  '===============================================================================================================

#Region "BEHAVIOR: Classic DragDrop Events"

  ''' <summary>
  ''' DragIcon property.
  ''' </summary>
  ''' 
  <Category("DragDrop"), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
  <DefaultValue(GetType(Icon), Nothing)>
  Shadows Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
    Get
      Return m_DragIcon
    End Get
    Set(value As Bitmap)
      m_DragIcon = value
    End Set
  End Property
  '
  Dim m_DragIcon As Bitmap = Nothing

  ''' <summary>
  ''' DragMode property.
  ''' </summary>
  ''' 
  <DefaultValue(GetType(DragModeConstants), "0")>
  <Category("DragDrop")>
  Shadows Property DragMode As DragModeConstants Implements IClassicDragDrop.DragMode
    Get
      Return m_DragMode
    End Get
    Set(value As DragModeConstants)
      ' m_DragMode is not assigned in this setter; SetDragMode receives it together with the
      ' handler used for automatic dragging.
      VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
    End Set
  End Property
  '
  Dim m_DragMode As DragModeConstants = DragModeConstants.vbManual

  ''' <summary>
  ''' Drag method.
  ''' </summary>
  ''' 
  Public Shadows Sub Drag(Optional action As DragConstants = DragConstants.vbBeginDrag)
    VB6Utils.StartDragDrop(Me, action)
  End Sub

  '''<summary>
  ''' DragDrop event.
  ''' </summary>
  ''' 
  Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

  '''<summary>
  ''' DragOver event.
  ''' </summary>
  ''' 
  Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

  Private Sub Control_MouseMoveDD(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    ' Mouse-move handler passed to SetDragMode for automatic drag; it is not wired anywhere else
    ' in this class.
    VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
  End Sub

#End Region

  '===============================================================================================================
  '  Conversions from and to VB6Variant
  '===============================================================================================================

#Region "Conversions"

  ''' <summary>
  ''' Widening allows the conversion without CType even under Option Strict; the actual work is
  ''' done in ConvertToType.
  ''' </summary>
  Public Shared Widening Operator CType(var As VB6Variant) As VB6TabStrip
    Return VB6Variant.ConvertToType(Of VB6TabStrip)(var)
  End Operator

  Public Shared Widening Operator CType(obj As VB6TabStrip) As VB6Variant
    Return VB6Variant.ConvertFromType(Of VB6TabStrip)(obj)
  End Operator

#End Region

End Class
