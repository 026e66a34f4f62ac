' Wraps a WinForms PictureBox so it acts like the classic VB6 Image control. Picture, Stretch,
' BorderStyle, Appearance and the twip-based Left/Top/Width/Height are mapped onto the base
' PictureBox, while container, tooltip, data-binding, help and drag-and-drop work is handed to
' shared VB6Utils helpers. Visibility has two layers: the requested VB6 Visible value, and the
' base control's real Visible, which SetControlVisibility recomputes so an empty, borderless image
' is hidden at run time. Mouse overrides call the base handler first, then forward VB6-style
' events with twip coordinates. Data binding and OLE drag-and-drop read and write the image
' through Picture, so its setter's side effects run on those paths.
Imports System.ComponentModel, System.ComponentModel.Design, System.Drawing.Design, DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.Events

<VB6Object("VB.Image", DefaultPropertyValues:="Stretch=False", DefaultMember:="Picture"), ToolboxItem(True), DefaultEvent("Click")> _
Public Class VB6Image
    Inherits PictureBox
    Implements IVB6Control, IVB6BoundControl, IVB6TransparentControl, IVB6DragDropSource, IClassicDragDrop


#Region " Common code "

    ''' <summary>
    ''' Backing field for IsBackgroundControl; this class only stores it, and other code reads it
    ''' through IVB6TransparentControl.
    ''' </summary>
    Private m_IsBackgroundControl As Boolean = False
    ''' <summary>
    ''' The Visible value the program asked for, kept apart from MyBase.Visible because the real
    ''' visibility also depends on whether the control is transparent.
    ''' </summary>
    Private m_Visible As Boolean = True

    ''' <summary>
    ''' Field initializers run before this body, so SetControlVisibility sees no picture and no
    ''' border. At run time a freshly built Image is therefore hidden until it gets a Picture.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetControlVisibility()
    End Sub

#End Region

#Region " IVB6Component specific methods "

    ' return the underlying .NET control
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads ReadOnly Property NetObject() As PictureBox
        Get
            ' The control is its own underlying .NET object, so callers get this same instance
            ' typed as a PictureBox.
            Return Me
        End Get
    End Property

    ' the variable name of this control
    Overloads Property Name() As String _
    Implements IVB6Component.Name
        Get
            ' Name is forwarded unchanged to the base control, so the VB6 name and the WinForms
            ' name are always the same value.
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

#End Region

#Region " IVB6Control specific methods "

    ' return the Index property (-1 = no control array)
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' The index is computed by VB6Utils on every read rather than stored in this control.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ' the container of this control; may be a Form or a Frame
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            ' Reads and writes both go through VB6Utils; the setter moves the control to the new
            ' container instead of storing the value here.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    ' the parent form of this control
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows ReadOnly Property Parent() As Object _
    Implements IVB6Component.Parent
        Get
            ' The parent is resolved by VB6Utils on each read, shadowing the WinForms Parent for
            ' VB6 callers.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Only stored here; the class never reads it, so setting it has no effect on this control's
    ''' own painting or visibility.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False), _
     Description("True if this control is part of the background and is willing to forward mouse events to transparent controls above it.")> _
    Property IsBackgroundControl() As Boolean Implements IVB6TransparentControl.IsBackgroundControl
        Get
            Return m_IsBackgroundControl
        End Get
        Set(ByVal Value As Boolean)
            m_IsBackgroundControl = Value
        End Set
    End Property

#End Region

#Region " IVB6TransparentControl specific methods "

    ' convert the point to client coords
    Private Function ToClientPoint(ByVal pt As Point) As Point _
    Implements IVB6TransparentControl.ToClientPoint
        ' Maps a screen point to this control's client coordinates for the transparency interface.
        Return Me.PointToClient(pt)
    End Function

    ' return true if point is within the visible area of this control
    Overloads Function ContainsPoint(ByVal pt As Point) As Boolean _
    Implements IVB6TransparentControl.ContainsPoint
        ' pt is a screen point. The rectangle covers the control's size anchored at the client
        ' origin, mapped to screen; e.g. client origin at screen (100,50) with size 20x10 gives
        ' (100,50)-(120,60), so (110,55) returns True.
        Dim rect As New Rectangle(Point.Empty, Me.Size)
        Return Me.RectangleToScreen(rect).Contains(pt)
    End Function

    ''' <summary>
    ''' Me.Visible, Picture and BorderStyle here are this class's shadowed properties, so the test
    ''' uses the requested visibility and the VB6 border value, not MyBase.Visible.
    ''' </summary>
    Private Function IsTransparent() As Boolean Implements IVB6TransparentControl.IsTransparent
        ' a visible, empty control with no border is transparent
        Return Me.Visible AndAlso Picture Is Nothing AndAlso BorderStyle = VB6BorderStyleConstants.None
    End Function

#End Region

#Region " Public properties and methods "

    ' VB6 Image uses PictureBoxSizeMode differently, and names differently...

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property Stretch() As Boolean
        Get
            ' Stretch is not stored separately; it is read back from SizeMode, so only
            ' StretchImage reports True.
            Return SizeMode = Windows.Forms.PictureBoxSizeMode.StretchImage
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' True maps to StretchImage and False to AutoSize, so Stretch=False makes the
                ' control take the image's size.
                SizeMode = Windows.Forms.PictureBoxSizeMode.StretchImage
            Else
                SizeMode = Windows.Forms.PictureBoxSizeMode.AutoSize
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter map the VB6 Picture straight onto the base Image; the setter then
    ''' re-applies SizeMode and recomputes visibility, so assigning or clearing an image can resize,
    ''' show or hide the control.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Picture() As Image
        Get
            Return Me.Image
        End Get
        Set(ByVal Value As Image)
            Me.Image = Value
            ' force reevaluation of SizeMode (affected by presence/absence of image)
            Me.Stretch = Me.Stretch
            ' Adding or removing the image can make the control stop or start being transparent,
            ' so real visibility is recomputed after each assignment.
            SetControlVisibility()
        End Set
    End Property

    ' change the NET "Visible" property to take into account the presence of the image
    <Category("Appearance"), Localizable(True), DefaultValue(True)> _
    Shadows Property Visible() As Boolean
        Get
            ' Returns the requested value, which can be True while the base control is hidden
            ' because the image is empty and borderless.
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            ' update the Visible property
            SetControlVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Skipped in design mode so the designer always shows the control. At run time the control is
    ''' shown only when Visible is True and it is not transparent; e.g. Visible=True, no Picture and
    ''' BorderStyle None hides it, and assigning a Picture shows it.
    ''' </summary>
    Private Sub SetControlVisibility()
        If VB6Utils.IsDesignMode Then Return
        ' an invisible or transparent control is hidden
        Dim isVisible As Boolean
        If Not m_Visible OrElse IsTransparent() Then
            isVisible = False
        Else
            isVisible = True
        End If
        ' The base Visible and the container's TransparentControls are touched only when the
        ' visibility VB6Utils reports differs from the computed one, so repeated calls with no
        ' change do nothing.
        If VB6Utils.GetControlVisibilityState(Me) <> isVisible Then
            MyBase.Visible = isVisible
            Dim vb6Container As IVB6ControlContainer = TryCast(Me.Container, IVB6ControlContainer)
            ' Setting TransparentControls to Nothing happens only when the container implements
            ' IVB6ControlContainer; other containers are left alone.
            If vb6Container IsNot Nothing Then vb6Container.TransparentControls = Nothing
        End If
    End Sub

    ' the control appearance (flat or 3-D)
    <Category("Appearance"), DefaultValue(GetType(VB6AppearanceConstants), "1"), Localizable(True)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            ' Appearance only changes the border when BorderStyle is not None; see SetBorderStyle.
            Return m_Appearance
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            If Value <> VB6AppearanceConstants.Flat AndAlso _
               Value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' The border is rebuilt only when the value actually changes.
            If m_Appearance <> Value Then
                m_Appearance = Value
                SetBorderStyle()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to ThreeD, matching the "1" in the DefaultValue attribute above.
    ''' </summary>
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD

    ' the border style of this control
    <Category("Appearance"), DefaultValue(GetType(VB6BorderStyleConstants), "0"), Localizable(True)> _
    Public Property BorderStyle() As VB6BorderStyleConstants
        Get
            ' This is the VB6 border value; the WinForms border actually applied also depends on
            ' Appearance.
            Return m_BorderStyle
        End Get
        Set(ByVal Value As VB6BorderStyleConstants)
            If Value <> VB6BorderStyleConstants.None AndAlso _
               Value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' As with Appearance, SetBorderStyle runs only on a real change. Changing the border
            ' does not re-run SetControlVisibility, even though IsTransparent reads it.
            If m_BorderStyle <> Value Then
                m_BorderStyle = Value
                SetBorderStyle()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to None, matching the "0" in the DefaultValue attribute, and is one of the
    ''' conditions IsTransparent checks.
    ''' </summary>
    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.None

    ' update the control border style based on BorderStyle and Appearance property values
    Private Sub SetBorderStyle()
        ' activate Fixed3D appearance only if BorderStyle <> None
        If BorderStyle = VB6BorderStyleConstants.None Then
            ' simple case
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            ' flat control
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            ' 3-D control
            MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    ' the coordinates and dimensions (expressed in fractional twips)
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Left() As Single
        Get
            ' Position properties pass False and size properties pass True as the third argument
            ' of the same VB6Utils converters; keep that split when changing any of the four.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property Top() As Single
        Get
            ' Top and Height use the Y converters, which take one more flag than the X ones; this
            ' class always passes False for it.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property Width() As Single
        Get
            ' Width is converted with the size flag set, unlike Left, which shares the same X
            ' converter.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property Height() As Single
        Get
            ' Height uses the Y converter with the size flag set and the extra flag False,
            ' mirroring Top.
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property
    ''' <summary>
    ''' Single.MinValue marks an omitted argument, so passing it explicitly also keeps the current
    ''' value. Omitted values are read back in twips and converted again, then all four go through
    ''' one SetBounds call.
    ''' </summary>
    Overloads Sub Move(ByVal left As Single, _
                       Optional ByVal top As Single = Single.MinValue, _
                       Optional ByVal width As Single = Single.MinValue, _
                       Optional ByVal height As Single = Single.MinValue)
        ' initialize optional args
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ' change the Z-order of this control
    Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Position 0 is the default; its meaning is decided by VB6Utils.ZOrder.
        VB6Utils.ZOrder(Me, position)
    End Sub

    ' the mouse pointer of this control
    <Browsable(False), DefaultValue(GetType(MousePointerConstants), "0")> _
    Shadows Property MousePointer() As MousePointerConstants
        Get
            ' Returns the stored value; the actual cursor was set by the setter.
            Return m_MousePointer
        End Get
        Set(ByVal Value As MousePointerConstants)
            ' The cursor is built from the new pointer and the current MouseIcon before the new
            ' pointer is stored.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to vbDefault, matching the "0" in the DefaultValue attribute.
    ''' </summary>
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault

    ' the custom mousepointer for this control
    <Browsable(False), DefaultValue(GetType(Drawing.Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Shadows Property MouseIcon() As Drawing.Icon
        Get
            ' Returns the stored icon; MousePointer and MouseIcon both rebuild the cursor from the
            ' pair.
            Return m_MouseIcon
        End Get
        Set(ByVal value As Drawing.Icon)
            ' The cursor is rebuilt from the current pointer and the new icon, and the icon is
            ' stored afterwards.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    ''' <summary>
    ''' Shared by the MousePointer and MouseIcon setters to build the cursor.
    ''' </summary>
    Private m_MouseIcon As Drawing.Icon

#End Region

#Region " Public events "

    ' the standard events
    Public Shadows Event Click As VB6EventHandler
    ''' <summary>
    ''' Each override below runs the WinForms handler first, then raises the VB6 event whose name
    ''' matches the string passed.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Click is raised from a mouse click, so it fires only for mouse clicks on this control.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub
    Public Event DblClick As VB6EventHandler
    ''' <summary>
    ''' DblClick follows the WinForms double-click, after the base handler has run.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' The event name string matches the DblClick declaration above.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub
    ''' <summary>
    ''' MouseDown, MouseUp and MouseMove go through DispatchMouseEvent, which adds button, shift and
    ''' twip coordinates.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Passes Me as the source control to the shared dispatch routine.
        Me.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Same route as MouseDown, with a different event name.
        Me.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Runs on every mouse move; Control_MouseMove and Control_MouseMoveDD are separate
        ' handlers that drag code can attach.
        Me.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
    ''' <summary>
    ''' If there is no container and the control is not its own container, the event is dropped
    ''' silently. Otherwise the args are turned into VB6 Button, Shift, X and Y before
    ''' VB6Utils.DispatchEvent.
    ''' </summary>
    Protected Sub DispatchMouseEvent(ByVal ctrl As VB6Image, ByVal e As MouseEventArgs, ByVal eventName As String)
        Dim vb6Container As IVB6ControlContainer = VB6Utils.GetControlContainerOrSelf(ctrl)
        If vb6Container Is Nothing Then Exit Sub
        ' WinForms MouseButtons flags start at &H100000, so integer division shifts them down:
        ' Left (&H100000) gives 1, Right (&H200000) gives 2.
        Dim Button As Short = e.Button \ &H100000
        ' ModifierKeys flags start at &H10000, so Shift gives 1, Control 2 and Alt 4, and their
        ' sum gives combinations, e.g. Shift+Control is 3.
        Dim Shift As Short = Control.ModifierKeys \ &H10000
        ' Pixels become twips by multiplying by the current twips-per-pixel; e.g. with 15 twips
        ' per pixel, X=10 becomes 150.
        Dim x As Single = e.X * SupportMethods.TwipsPerPixelX()
        Dim y As Single = e.Y * SupportMethods.TwipsPerPixelY()
        ' The dispatch goes through VB6Utils with the control and event name rather than raising
        ' the shadowed event directly.
        VB6Utils.DispatchEvent(ctrl, eventName, Button, Shift, x, y)
    End Sub

#End Region

#Region " Other Public properties "

    ' the tooltip text (unique for all aliased controls)
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property ToolTipText() As String
        Get
            ' The tooltip is stored and read through VB6Utils, not in a field of this control.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    ' databinding-related methods and properties
    ' (used to implement databinding via DataSource control)
    Private m_DataChanged As Boolean = False
    ''' <summary>
    ''' Only stored here; the class never sets it.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            ' Exposed through IVB6BoundControl for code outside this class.
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the normalized name first, then lets VB6Utils update the binding, so
    ''' VB6Utils sees the new field name.
    ''' </summary>
    <Category("Data"), DefaultValue("")> _
    Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal Value As String)
            ' The incoming value is normalized with FixNullString0 before it is stored.
            m_DataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    ''' <summary>
    ''' The getter creates a VB6StdDataFormat on first read, so it never returns Nothing, even after
    ''' Nothing is assigned.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Lazy creation: the first read after construction or after Nothing was assigned
            ' builds a new default format.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            ' Stored as given; a Nothing value is replaced on the next read.
            m_DataFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until first read or assignment.
    ''' </summary>
    Private m_DataFormat As VB6StdDataFormat

    ''' <summary>
    ''' Changing DataMember or DataSource recomputes the real data source from both values.
    ''' </summary>
    <Category("Data"), DefaultValue("")> _
    Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal Value As String)
            ' The value is normalized with FixNullString0 and stored before recomputing, so
            ' SetRealDataSource sees the new member.
            m_DataMember = VB6Support.FixNullString0(Value)
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    ''' <summary>
    ''' The designer uses the converter and editor attributes to pick a source; the setter stores
    ''' the object, then recomputes the real source.
    ''' </summary>
    <Category("Data"), TypeConverter(GetType(DataSourceConverter)), _
     Editor(GetType(DataSourceEditor), GetType(UITypeEditor)), DefaultValue(GetType(Object), Nothing)> _
    Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            ' Stored before the recompute, so Me.DataSource in the next call already holds the new
            ' value.
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, matching the DefaultValue attribute.
    ''' </summary>
    Private m_DataSource As Object = Nothing

    ''' <summary>
    ''' The stored string is whatever VB6Utils.SetDataFormatValues returns for the incoming value,
    ''' not the raw value itself.
    ''' </summary>
    <Browsable(False), DefaultValue("")> _
    Property DataFormatValues() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' Passes this control along with the value, so the helper can apply the format values
            ' to it.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    ''' <summary>
    ''' Starts empty, matching the DefaultValue attribute.
    ''' </summary>
    Private m_DataFormatValues As String = ""

#End Region

#Region " Private members to support IVB6BoundControl "

    ''' <summary>
    ''' Holds the source resolved from DataSource and DataMember; it is also passed to
    ''' SetRealDataSource on each recompute.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            ' Reached only through IVB6BoundControl, since the property is Private.
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            ' The interface can overwrite the resolved source directly.
            m_RealDataSource = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing until DataSource or DataMember is set, or the interface assigns it.
    ''' </summary>
    Private m_RealDataSource As IVB6DataSource = Nothing

    ''' <summary>
    ''' The bound value is the picture. Writing goes through the Picture setter, so binding also
    ''' refreshes SizeMode and visibility.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' Reads the current image through Picture.
            Return Me.Picture
        End Get
        Set(ByVal value As Object)
            ' The incoming value is converted to an Image by VB6Utils before it is assigned.
            Me.Picture = VB6Utils.ValueToBoundProperty(Of Image)(value)
        End Set
    End Property

#End Region

#Region " Help-related methods and properties "

    ' ContextID
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Property HelpContextID() As Integer
        Get
            ' Stored only; it is used by ShowWhatsThis and the help handler below.
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            ' No range check; any Integer is accepted.
            m_HelpContextID = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero by default, matching the DefaultValue attribute.
    ''' </summary>
    Private m_HelpContextID As Integer

    ' WhatsThisHelpID
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Property WhatsThisHelpID() As Integer
        Get
            ' Stored only; passed with HelpContextID to the help helpers.
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            ' No range check; any Integer is accepted.
            m_WhatsThisHelpID = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero by default, matching the DefaultValue attribute.
    ''' </summary>
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Uses the application's help file, this control's window handle and both help IDs.
    ''' </summary>
    Overloads Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The WinForms help handling runs only when VB6Utils.ShowHelp returns False.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region " OLE drag-and-drop properties and events "

    ' PROPERTIES

    <Category("Behavior"), DefaultValue(GetType(OLEDragConstants), "0"), Localizable(True)> _
     Public Property OLEDragMode() As OLEDragConstants
        Get
            ' The setter passes Control_MouseMove to VB6Utils, along with the old and new modes.
            Return m_OLEDragMode
        End Get
        Set(ByVal Value As OLEDragConstants)
            ' The setter leaves storing the new mode to VB6Utils.SetOLEDragMode; no assignment
            ' happens here.
            VB6Utils.SetOLEDragMode(Me, Value, m_OLEDragMode, AddressOf Control_MouseMove)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to manual, so dragging starts only when OLEDrag is called.
    ''' </summary>
    Private m_OLEDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual

    ' EVENTS

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    ' METHODS

    Overloads Sub OLEDrag()
        ' Starts an OLE drag with Nothing as the second argument; OLEStart is where the picture
        ' data is supplied.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Any mode other than None turns on the WinForms AllowDrop, so drag events reach this control.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(OLEDropConstants), "0"), Localizable(True)> _
     Property OLEDropMode() As OLEDropConstants
        Get
            ' Returns the stored mode, which ProcessDragOver and ProcessDragDrop also read.
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As OLEDropConstants)
            ' The mode is stored before AllowDrop is changed.
            m_OLEDropMode = Value
            MyBase.AllowDrop = Value <> OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    ''' <summary>
    ''' Defaults to None, so the control does not accept drops until this is changed.
    ''' </summary>
    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

    ' manage drag-drop events

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        ' The base handler runs first; ProcessDragOver then handles the VB6 side with the enter
        ' state.
        MyBase.OnDragEnter(e)
        ' let the container raise OLEDragOver event
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    ''' <summary>
    ''' Called repeatedly while dragging; each call uses the over state.
    ''' </summary>
    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ' let the container raise OLEDragOver event
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' WinForms gives no DragEventArgs on leave, so a placeholder with no data, zero key state and
    ''' position, and All effects is built to pass the leave state along.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' The data argument is Nothing, so code handling the leave state must not read e.Data.
        Dim ea As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(ea, DragOverConstants.vbLeave)
    End Sub

    ''' <summary>
    ''' The base handler runs before the VB6 drop processing.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ' let the container raise OLEDragDrop event
        ProcessDragDrop(e)
    End Sub

    ' manage OLEDrop events

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As DragOverConstants)
        ' Passes the current drop mode and Bitmap as the data format to VB6Utils for the over,
        ' enter and leave states.
        VB6Utils.ProcessOLEDragOver(Me, CInt(OLEDropMode), DataFormats.Bitmap, e, state)
    End Sub

    ''' <summary>
    ''' In automatic mode a dropped bitmap replaces Picture directly and the VB6 drop events are not
    ''' dispatched. In manual mode the drop is dispatched to VB6Utils.
    ''' </summary>
    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        ' don't do anything if we aren't in run-time mode
        If VB6Utils.IsDesignMode Then Exit Sub
        ' Only vbOLEDropAutomatic takes the direct path; every other mode goes to
        ' VB6Utils.DispatchOLEDragDropEvent.
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            ' automatic processing
            If e.Data.GetDataPresent(DataFormats.Bitmap, True) Then
                ' A failed read or cast is swallowed, leaving the current picture unchanged; if
                ' the data has no bitmap, nothing happens.
                Try
                    ' The True argument lets the data object convert to Bitmap, and assigning goes
                    ' through Picture, so SizeMode and visibility update.
                    Me.Picture = CType(e.Data.GetData(DataFormats.Bitmap, True), Image)
                Catch ex As Exception
                    ' ignore errors here
                End Try
            End If
        Else
            ' let the method raise the VB-compatible events
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Handler passed to SetOLEDragMode; it passes the current drag mode and mouse args to VB6Utils
    ''' on each move.
    ''' </summary>
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' process automatic drags
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' Offers the picture as drag data only when one is present; with no picture, data and effects
    ''' stay as the caller passed them.
    ''' </summary>
    Private Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If Me.Picture IsNot Nothing Then
            data.SetData(Me.Picture, 2)
            effects = 3
        End If
    End Sub

    ''' <summary>
    ''' Feedback handling is passed straight to VB6Utils with both ByRef values.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    ''' <summary>
    ''' Clearing Picture goes through its setter, so a borderless control becomes transparent and is
    ''' hidden after the move.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        ' implement MOVE effect
        If effects = 2 Then
            ' remove all data
            Me.Picture = Nothing
        End If
    End Sub

#End Region

#Region " Classic drag-and-drop properties and methods "

    ''' <summary>
    ''' Stored only; it is exposed through IClassicDragDrop for the classic drag code.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Drawing.Icon), Nothing)> _
    Public Property DragIcon() As Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            ' Returns whatever was last assigned; there is no conversion.
            Return m_DragIcon
        End Get
        Set(ByVal value As Drawing.Bitmap)
            ' No validation; Nothing is allowed.
            m_DragIcon = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing.
    ''' </summary>
    Private m_DragIcon As Drawing.Bitmap = Nothing

    ''' <summary>
    ''' The setter passes Control_MouseMoveDD to VB6Utils, along with the old and new modes.
    ''' </summary>
    <DefaultValue(GetType(DragModeConstants), "0")> _
     Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            ' Returns the stored mode.
            Return m_DragMode
        End Get
        Set(ByVal Value As DragModeConstants)
            ' As with OLEDragMode, storing the new mode is left to the VB6Utils call.
            VB6Utils.SetDragMode(Me, Value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to manual, so classic dragging starts only through Drag.
    ''' </summary>
    Private m_DragMode As DragModeConstants = DragModeConstants.vbManual

    ''' <summary>
    ''' The default action is vbBeginDrag; other actions are passed through to
    ''' VB6Utils.StartDragDrop.
    ''' </summary>
    Overloads Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' These shadow the WinForms DragDrop and DragOver events with VB6 signatures required by
    ''' IClassicDragDrop.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Handler passed to SetDragMode; it passes this control and the mouse args to VB6Utils, with
    ''' Nothing as the third argument.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

#Region " Type converters "

    ' conversion operators to simplify automatic conversions between Control and Variant
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Image
        ' Lets a VB6Variant be assigned to a VB6Image variable, with the conversion done by
        ' VB6Variant.ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6Image)(var)
    End Operator
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6Image) As VB6Variant
        ' The reverse conversion, used when this control is stored in a VB6Variant.
        Return VB6Variant.ConvertFromType(Of VB6Image)(obj)
    End Operator

#End Region

End Class
