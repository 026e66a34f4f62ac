Imports System.ComponentModel
Imports DorteTia.VB6Library.Events

''' <summary>
''' Panel-based frame that has no border unless BorderStyle is FixedSingle. Position and size are
''' exposed in container units, font settings as separate properties, and Caption is the default
''' member.
''' </summary>
<VB6Object("VB.Frame****", DefaultPropertyValues:="BackColor=&H8000000F", DefaultMember:="Caption")>
<DefaultEvent("Click")>
<ToolboxItem(True)>
Public Class VB6FrameNoBorder
Inherits Panel
Implements IVB6Control
Implements IVB6ControlContainer
Implements IClassicDragDrop

    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.None
    Private m_TransparentControls As List(Of IVB6TransparentControl)
    Private m_ScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips

    Public Shadows Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' Assigning a new container moves the control through VB6Utils.ChangeContainer rather
            ' than setting the WinForms Parent directly.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Shadows Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As Panel
        Get
            ' Returns the control itself, typed as Panel, for code that needs the WinForms members
            ' hidden by the Shadows declarations.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Always returns a new Graphics from CreateGraphics rather than the one passed in. The caller
    ''' must hand it back to ReleaseGraphics, which disposes it.
    ''' </summary>
    Protected Function AllocateGraphics(Optional defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        Return CreateGraphics()
    End Function

    Protected Sub ReleaseGraphics(gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Gets or sets the appearance of the control (flat or 3D).
    ''' </summary>
    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(GetType(MSWLess.AppearanceConstants), "1")>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(value As VB6AppearanceConstants)
            ' Only ThreeD and Flat are accepted. Any other value is handed to
            ' VB6Errors.InvalidPropertyValue before the change check below.
            If value <> VB6AppearanceConstants.ThreeD AndAlso value <> VB6AppearanceConstants.Flat Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_Appearance <> value Then
                m_Appearance = value
                ' Appearance only shows when BorderStyle is FixedSingle, but the base border is
                ' recomputed here anyway so both properties stay consistent in either order of
                ' assignment.
                SetBorderStyle
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the border style for a control.
    ''' </summary>
    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(VB6BorderStyleConstants), "0")>
    Public Property BorderStyle As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(value As VB6BorderStyleConstants)
            ' Only FixedSingle and None are accepted. Any other value is handed to
            ' VB6Errors.InvalidPropertyValue before the change check below.
            If value <> VB6BorderStyleConstants.FixedSingle AndAlso value <> VB6BorderStyleConstants.None Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the two settings onto the single WinForms border. None always gives no border, whatever
    ''' Appearance is. FixedSingle with ThreeD gives Fixed3D, and FixedSingle with Flat gives
    ''' FixedSingle.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        Else
            If Appearance = VB6AppearanceConstants.ThreeD Then
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Else
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns or sets the text displayed in the title bar of a form or in a control's bounding rectangle.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public Shadows Property Caption As String
        Get
            ' Caption is stored in the base Text property. It is hidden from the designer, so it
            ' is never serialized under its own name.
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' Refresh the lightweight controls
        Dim gr As Graphics = AllocateGraphics(e.Graphics)
        ' Runs after the base paint so the lightweight controls are drawn over the panel
        ' background. The Graphics from the paint event itself is left for WinForms to dispose.
        VB6Utils.RefreshLightweightControls(Me, gr)
        ReleaseGraphics(gr)
    End Sub

    Protected Friend Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            ' m_TransparentControls is the cached list handed to VB6Utils together with the
            ' current Controls collection. ControlAdded_Handler resets it to Nothing.
            Return VB6Utils.GetTransparentControls(m_TransparentControls, Controls)
        End Get
        Set(value As List(Of IVB6TransparentControl))
            m_TransparentControls = value
        End Set
    End Property

    ''' <summary>
    ''' Handles both ControlAdded and ControlRemoved.
    ''' </summary>
    Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) _
            Handles Me.ControlAdded, Me.ControlRemoved
        ' Reset the transparent controls list when a control is added or removed
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            m_TransparentControls = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns or sets a value indicating whether graphic and text operations on a container's surface directly paint onto that surface or onto the surface of controls within that container.
    ''' The ClipControls property isn't supported. Assigning a True value to this property throws an exception.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.ClipControls)>
    <Obsolete("The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public Shadows Property ClipControls As Boolean
        Get
            ' Reading always gives False. Assigning False does nothing, and only True reaches
            ' VB6Errors.UnsupportedMember.
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                ' Throw an exception
                VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Repaints the specified region of a control.
    ''' </summary>
    Public Overloads Sub Invalidate() Implements IVB6ControlContainer.Invalidate
        MyBase.Invalidate()
    End Sub

    ''' <summary>Returns or sets the current unit of measurement used when subsequently adding objects and drawing output.</summary>
    Private Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return VBRUN.ScaleModeConstants.vbTwips
        End Get
        Set(value As VBRUN.ScaleModeConstants)
        End Set
    End Property

    ''' <summary>Scales a horizontal dimension (X-axis) from one ScaleMode to another.</summary>
    Private Function ScaleX(width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        ' In design mode no conversion happens and the value comes back unchanged.
        If DesignMode Then Return width
        If fromScale < 0 Then fromScale = CType(ScaleMode, Integer)
        If toScale < 0 Then toScale = CType(ScaleMode, Integer)
        ' -1 for either scale means the current ScaleMode. When both scales are the same, the two
        ' ratios cancel, so ScaleX(1440) returns 1440.
        Return width / VB6Utils.UnitToPixelRatio(fromScale, True) * VB6Utils.UnitToPixelRatio(toScale, True)
    End Function

    ''' <summary>Scales a vertical dimension (Y-axis) from one ScaleMode to another.</summary>
    Private Function ScaleY(height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        If DesignMode Then Return height
        If fromScale < 0 Then fromScale = CType(ScaleMode, Integer)
        If toScale < 0 Then toScale = CType(ScaleMode, Integer)
        Return height / VB6Utils.UnitToPixelRatio(fromScale, False) * VB6Utils.UnitToPixelRatio(toScale, False)
    End Function

    ''' <summary>Transforms an horizontal value from the current ScaleMode to pixels.</summary>
    Friend Function ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        ' CInt rounds to the nearest integer with ties to even, so a result of 2.5 becomes 2 and
        ' 3.5 becomes 4. The isSize argument does not affect the result.
        Return CInt(ScaleX(x, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    ''' <summary>Transforms a vertical value from the current ScaleMode to pixels.</summary>
    Friend Function ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        ' Same rounding as ToPixelsX. isSize and ignoreMenu do not affect the result.
        Return CInt(ScaleY(y, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    ''' <summary>Transforms an horizontal pixel value to the current ScaleMode.</summary>
    Friend Function FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        ' Converts from vbPixels to the current ScaleMode, which is always twips here.
        Return ScaleX(x, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

    ''' <summary>Transforms a vertical pixel value to the current ScaleMode.</summary>
    Friend Function FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return ScaleY(y, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

    ''' <summary>
    ''' Returns or sets the distance between the internal left edge of an object and the left edge of its container.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' Shadows the integer base property. The value is in container units, converted by
            ' VB6Utils, with False marking a position rather than a size.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the distance between the internal top edge of an object and the top edge of its container.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the width of an object.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            ' Width and Height pass True as the size flag, unlike Left and Top.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the height of an object.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Moves an object or changes its dimensions.
    ''' </summary>
    Public Overloads Sub Move(left As Single, _
                              Optional top As Single = Single.MinValue, _
                              Optional width As Single = Single.MinValue, _
                              Optional height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument. Passing it explicitly is therefore treated as
        ' "keep the current value".
        If top = Single.MinValue Then top = Me.Top
        ' Omitted values are read back through the Width and Height properties, so they go from
        ' pixels to units and back to pixels before being applied.
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' All four values are applied in one SetBounds call rather than four separate property
        ' sets. Positions pass False and sizes pass True as the size flag.
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), _
                         VB6Utils.ToPixelY(Me, top, False, False), _
                         VB6Utils.ToPixelX(Me, width, True), _
                         VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ''' <summary>
    ''' Moves a graphical object to the top or bottom of the z-order (the order on the screen of overlapping objects).
    ''' </summary>
    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' Returns or sets the font name.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            If value <> FontName Then
                ' System.Drawing fonts cannot be changed in place. A new Font is built that keeps
                ' the current size and style. The check above avoids building one when the name is
                ' unchanged.
                MyBase.Font = New System.Drawing.Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the size in points for text or graphics.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then
                ' The Font constructor throws ArgumentException for a size that is zero, negative,
                ' infinite or NaN. Name and style are carried over from the current font.
                MyBase.Font = New System.Drawing.Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets bold font style.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(value As Boolean)
            ' Each style flag is switched on or off through VB6Utils, which keeps the other style
            ' flags as they are.
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Bold, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets italic font style.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontItalic As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Italic, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets strikethrough font style.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontStrikethru As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Strikeout, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets underline font style.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontUnderline As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the type of mouse pointer displayed when over part of an object.
    ''' IntelliSense help is not added for this property because it has a hidden designer browsable implementation.
    ''' </summary>
    <Browsable(False)>
    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            ' The cursor is built from the new pointer and the current icon before the field is
            ' stored. If SetMouseCursor throws, m_MousePointer keeps its previous value.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

    ''' <summary>
    ''' Sets a custom mouse icon.
    ''' IntelliSense help is not added for this property because it has a hidden designer browsable implementation.
    ''' </summary>
    <Browsable(False)>
    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(value As Icon)
            ' Same order as MousePointer: the cursor is built from the current pointer and the new
            ' icon, then the icon is stored.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Icon

    ''' <summary>
    ''' Returns a handle (from Microsoft Windows) to an object's window.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property hWnd As Integer
        Get
            ' Returned as Integer through VB6Utils instead of the base IntPtr Handle.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns or sets the text display direction and control visual appearance on a bidirectional system.
    ''' </summary>
    <Localizable(True)>
    <Browsable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Category("Appearance")>
    <DefaultValue(False)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the tooltip text.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Occurs when the user presses and then releases a mouse button over an object.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The base handling runs first, then the classic Click event is raised by name through the
        ' dispatcher. Only mouse clicks reach this point.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' Occurs when the user presses and releases a mouse button and then presses and releases it again over an object.
    ''' </summary>
    Public Shadows Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    ''' <summary>
    ''' Occurs when the user presses a mouse button.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The WinForms MouseEventArgs are passed on so VB6Utils can raise the classic MouseDown
        ' event with its own arguments. The same pattern applies to MouseUp and MouseMove.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    ''' <summary>
    ''' Occurs when the user releases a mouse button.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Occurs when the user moves the mouse.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Private m_HelpContextID As Integer

    ''' <summary>
    ''' Returns or sets an associated context number for an object.
    ''' </summary>
    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Returns or sets a value used to display a specific topic in response to the user choosing WhatsThis from the popup menu or pressing SHIFT+F1.
    ''' </summary>
    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    ''' <summary>
    ''' Activates the What's This mode of the control and the mouse pointer changes to a question mark.
    ''' </summary>
    Public Sub ShowWhatsThis()
        ' Uses the application help file together with both HelpContextID and WhatsThisHelpID. The
        ' window handle is read from the base Handle.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' When VB6Utils reports that help was shown, the base method is skipped, so no
        ' HelpRequested handlers run for this request.
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, MyBase.Handle, HelpContextID, Me.WhatsThisHelpID) Then
            ' Whatever the help link is, do nothing else
        Else
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' Occurs when a drag-and-drop operation is started.
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' Occurs at the completion of an OLE drag/drop operation initiated by the OLEDrag method, or in response to the user's drag/drop actions.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    ''' Occurs for the drop target when the user drags something over the drop target.
    ''' </summary>
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    ''' Occurs for the drop source each time that a DragOver event is triggered in the control that the mouse cursor is currently hovering over.
    ''' </summary>
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    ''' Occurs when a drop occurs on the drop target.
    ''' </summary>
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    ''' Occurs on the drop source when the drop target requests drag/drop data that has not been provided.
    ''' </summary>
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Forces the initiation of an OLE drag/drop operation.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Returns or sets whether this control can act as an OLE drop target (automatic or manual), and, if so, how it will respond to OLE Drag/drop operations.
    ''' IntelliSense help is not added for this property because the compatibility library provide its own tooltip.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    <Category("Behavior")>
    <Localizable(True)>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop. Without it, WinForms never
            ' calls the OnDrag overrides below.
            MyBase.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' vbEnter, vbOver and vbLeave tell the dispatched OLEDragOver event which phase of the
        ' drag it is in.
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' OnDragLeave gets no DragEventArgs, so a placeholder is built to reuse the same dispatch
        ' path. It has no data, key state 0, position (0, 0), and All for both allowed and current
        ' effect.
        Dim args As New Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Returns or sets a user's docked DragIcon image displayed as the mouse pointer in a drag-and-drop operation.
    ''' </summary>
    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As Bitmap = Nothing

    ''' <summary>
    ''' Returns or sets a value determining whether manual or automatic drag mode is used.
    ''' IntelliSense help is not added for this property because the compatibility library provide its own tooltip.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' In this class m_DragMode is never assigned outside its initialiser. It is only
            ' handed to VB6Utils.SetDragMode together with the mouse-move handler used for
            ' automatic dragging.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    ''' <summary>
    ''' Begins, ends, or cancels a drag operation of any object except Line and Menu.
    ''' </summary>
    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Occurs when a drag-and-drop operation is completed.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ''' <summary>
    ''' Occurs when the mouse is moved during a drag-and-drop operation.
    ''' </summary>
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Mouse-move handler passed to SetDragMode. VB6Utils decides from the mouse state whether
        ' an automatic drag should start.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        ' VB6 disposes of the current tooltip as soon as the mouse pointer leaves the control
        MyBase.OnMouseLeave(e)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    Public Shared Widening Operator CType(var As VB6Variant) As VB6FrameNoBorder
        ' Conversion from a variant is delegated to VB6Variant.ConvertToType. The cast is declared
        ' widening, so it needs no explicit CType at the call site.
        Return VB6Variant.ConvertToType(Of VB6FrameNoBorder)(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6FrameNoBorder) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

End Class
