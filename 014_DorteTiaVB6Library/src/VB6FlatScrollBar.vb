Option Strict On
Option Explicit On

Imports DorteTia.VB6Library.Events

<ComponentModel.DefaultEvent("Change")>
<VB6Object("MSComCtl2.FlatScrollBar", DefaultMember:="Value", DefaultPropertyValues:="LargeChange=1,Max=32767,Orientation=1", IgnoreMembers:="Appearance|BorderStyle|Negotiate|Orientation|Orig.+")>
Partial Public Class VB6FlatScrollBar
    Implements IVB6Control, IClassicDragDrop

#Region " Private state variables "

    ' The currently active scroll bar
    Private WithEvents ScrollBar As System.Windows.Forms.ScrollBar

    ' The LargeChange value
    Private m_LargeChange As Short = 1

    ' Whether LargeChange should be ignored
    Private m_IgnoreLargeChange As Boolean = True

    ' Whether min and max are flipped (of a HScrollBar)
    Private MinMaxInverted As Boolean = False

    ' The orientation of the control
    Private m_Orientation As MSComCtl2.OrientationConstants = MSComCtl2.OrientationConstants.cc2OrientationHorizontal

#End Region

    ''' <summary>
    ''' Instantiates a new VB6FlatScrollBar object.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        VScrollBar.Dock = DockStyle.Fill
        ' Both inner bars fill the whole control, and only the one chosen by Orientation is
        ' visible.
        HScrollBar.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Specifies the appearance of the control. Cannot be changed
    ''' at runtime.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    <Obsolete("The Appearance property isn't supported. It always returns 0-fsb3D. Assigning a non-zero value throws an exception.")>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.FlatScrollBar_Appearance)>
    Public Property Appearance As MSComCtl2.FlatScrollBarAppearanceConstants
        Get
            Return MSComCtl2.FlatScrollBarAppearanceConstants.fsb3D
        End Get
        Set(value As MSComCtl2.FlatScrollBarAppearanceConstants)
            ' Reading always gives fsb3D. Assigning fsb3D is accepted silently, and any other
            ' value goes to VB6Errors.UnsupportedMember.
            If value <> MSComCtl2.FlatScrollBarAppearanceConstants.fsb3D Then
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. It always returns 0-fsb3D. Assigning a non-zero value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Specifies the arrow buttons that are to be displayed. Cannot be
    ''' changed at runtime.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.FlatScrollBar_Arrows)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.Obsolete("The Arrows property isn't supported. It always returns 0-cc2Both. Assigning a non-zero value throws an exception.")>
    Public Property Arrows As MSComCtl2.ArrowsConstants
        Get
            Return MSComCtl2.ArrowsConstants.cc2Both
        End Get
        Set(value As MSComCtl2.ArrowsConstants)
            ' This follows the same rule as Appearance: only cc2Both is accepted without a report.
            If value <> MSComCtl2.ArrowsConstants.cc2Both Then
                VB6Errors.UnsupportedMember(Me, "The Arrows property isn't supported. It always returns 0-cc2Both. Assigning a non-zero value throws an exception.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Specifies by how many units the slider moves when the
    ''' runtime user clicks either between the slider and a scroll
    ''' arrow or between the slider and the opposite scroll arrow.
    ''' </summary>
    <ComponentModel.DefaultValue(CShort(1))>
    <ComponentModel.Category("Behavior")>
    Public Property LargeChange As Short
        Get
            Return m_LargeChange
        End Get
        Set(value As Short)
            ' The value is always stored, even while IgnoreLargeChange is True, so that clearing
            ' IgnoreLargeChange later applies it.
            m_LargeChange = value
            If Not IgnoreLargeChange Then
                HScrollBar.LargeChange = value
                VScrollBar.LargeChange = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Specifies by how many units the slider moves when the user
    ''' clicks one of the scroll arrows.
    ''' </summary>
    <ComponentModel.DefaultValue(CShort(1))>
    <ComponentModel.Category("Behavior")>
    Public Property SmallChange As Short
        Get
            Return CShort(HScrollBar.SmallChange)
        End Get
        Set(value As Short)
            HScrollBar.SmallChange = value
            VScrollBar.SmallChange = value
        End Set
    End Property


    ''' <summary>
    ''' Specifies whether the LargeChange is used.
    ''' </summary>
    <ComponentModel.DefaultValue(True)>
    <ComponentModel.Category("Behavior")>
    Public Property IgnoreLargeChange As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get
        Set(value As Boolean)
            ' Only a real change touches the bars. While LargeChange is ignored, the inner bars
            ' page by 1 instead of the stored value.
            If m_IgnoreLargeChange <> value Then
                m_IgnoreLargeChange = value
                HScrollBar.LargeChange = IIF(value, 1, m_LargeChange)
                VScrollBar.LargeChange = IIF(value, 1, m_LargeChange)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Specifies the minimum slider position.
    ''' </summary>
    <ComponentModel.DefaultValue(CShort(0))>
    <ComponentModel.Category("Behavior")>
    Public Property Min As Short
        Get
            ' When Min > Max was requested, the bars hold the range swapped, so the caller's Min
            ' is the inner Maximum.
            Return CShort(IIF(Not MinMaxInverted, HScrollBar.Minimum, HScrollBar.Maximum))
        End Get
        Set(value As Short)
            SetMinMax(value, Max)
        End Set
    End Property


    ''' <summary>
    ''' Specifies the maximum slider position.
    ''' </summary>
    <ComponentModel.DefaultValue(CShort(32767))>
    <ComponentModel.Category("Behavior")>
    Public Property Max As Short
        Get
            ' This mirrors Min. When the range is inverted, the caller's Max is the inner Minimum.
            Return CShort(IIF(Not MinMaxInverted, HScrollBar.Maximum, HScrollBar.Minimum))
        End Get
        Set(value As Short)
            SetMinMax(Min, value)
        End Set
    End Property


    ''' <summary>
    ''' Sets both the minimum and maximum slider positions (Min and Max properties) for
    ''' the scroll bar control.
    ''' </summary>
    Private Sub SetMinMax(min As Short, max As Short)

        ' Save the old value to restore it afterwards
        Dim oldValue As Short = Value

        ' If our VB6FlatScrollBar supports min > max, the effectively
        ' set .Minimum can never be > .Maximum, therefore we use a helper
        ' variable and flip the bits in the Value.
        MinMaxInverted = max < min
        If MinMaxInverted Then
            Dim temp As Short = min
            min = max
            max = temp
        End If

        ' Set the minimum and maximum values
        HScrollBar.Minimum = min
        VScrollBar.Minimum = min
        HScrollBar.Maximum = max
        VScrollBar.Maximum = max

        ' Keep the old value within the new range
        If oldValue < min Then
            ' The clamp uses the swapped, ascending bounds, which cover the same values in either
            ' direction. For example, Min=100, Max=0 and an old Value of 150 clamps to 100, stored
            ' as inner value 0.
            oldValue = min
        ElseIf oldValue > max Then
            oldValue = max
        End If
        ' Value is read before MinMaxInverted changes and written after it. This keeps the
        ' position in the caller's terms when the direction flips.
        Me.Value = oldValue
    End Sub


    ''' <summary>
    ''' Returns or sets the position of the scroll box between the
    ''' maximum and minimum values.
    ''' </summary>
    <ComponentModel.DefaultValue(CShort(0))>
    <ComponentModel.Category("Behavior")>
    Public Property Value As Short
        Get
            Dim temp As Integer = GetScrollBar().Value
            ' An inverted range reports the mirrored position. With inner bars at 0..100 and an
            ' inner value of 30, Value returns 0 + (100 - 30) = 70.
            Return CShort(IIF(Not MinMaxInverted, temp, HScrollBar.Minimum + (HScrollBar.Maximum - temp)))
        End Get
        Set(value As Short)
            ' The same mirroring maps the caller's value onto the inner bars. Both bars are set so
            ' the hidden one stays aligned with the visible one.
            If MinMaxInverted Then value = CShort(HScrollBar.Minimum + (HScrollBar.Maximum - value))
            HScrollBar.Value = value
            VScrollBar.Value = value
        End Set
    End Property


    ''' <summary>
    ''' Setting the Orientation property to cc2OrientationHorizontal
    ''' or cc2OrientationVertical specifies the direction in which the
    ''' scroll bar slides, and therefore the primary direction of the
    ''' scroll bar's elongation.
    ''' </summary>
    <ComponentModel.DefaultValue(GetType(MSComCtl2.OrientationConstants), "1")>
    <ComponentModel.Category("Appearance")>
    Public Property Orientation As MSComCtl2.OrientationConstants
        Get
            Return m_Orientation
        End Get
        Set(value As MSComCtl2.OrientationConstants)
            m_Orientation = value
            HScrollBar.Visible = False
            VScrollBar.Visible = False
            ' Both bars are hidden first and then the one for the new orientation is shown, so
            ' exactly one is visible.
            GetScrollBar().Visible = True
        End Set
    End Property
    Private Function GetScrollBar() As System.Windows.Forms.ScrollBar
        ' Only cc2OrientationHorizontal selects the horizontal bar. Every other value selects the
        ' vertical one.
        If Orientation = MSComCtl2.OrientationConstants.cc2OrientationHorizontal Then
            Return HScrollBar
        Else
            Return VScrollBar
        End If
    End Function

    ''' <summary>
    ''' Returns or sets the text displayed when the mouse is over
    ''' the scroll bar control.
    ''' </summary>
    <ComponentModel.Category("Misc")>
    <ComponentModel.DefaultValue("")>
    <ComponentModel.Localizable(True)>
    Public Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
            ' The inner bars cover the control, so the tip is also attached to them. VB6Utils
            ' keeps the text that the getter returns.
            ToolTip1.SetToolTip(HScrollBar, value)
            ToolTip1.SetToolTip(VScrollBar, value)
        End Set
    End Property

    ''' <summary>
    ''' Occurs when the slider is moved.
    ''' </summary>
    Public Shadows Event Scroll As VB6EventHandler

    '''<summary>
    ''' Occurs after the slider is moved, or when the scroll bar
    ''' value is changed by code.
    '''</summary>
    Public Event Change As VB6EventHandler

    Private Sub ScrollBar_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar.Scroll, VScrollBar.Scroll
        ' Only scrolling on the visible bar counts.
        If sender IsNot GetScrollBar() Then Return
        If GetScrollBar().Value = e.NewValue Then Return
        ' The new inner position goes to both bars, so the hidden bar moves too. The VB6 Scroll
        ' event is raised afterwards.
        HScrollBar.Value = e.NewValue
        VScrollBar.Value = e.NewValue
        VB6EventDispatcher.Raise(Me, "Scroll")
    End Sub

    Private Sub ScrollBar_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar.ValueChanged, VScrollBar.ValueChanged
        ' Setting Value changes both bars and raises ValueChanged on each. This filter turns them
        ' into a single Change.
        If sender IsNot GetScrollBar() Then Return
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    '''<summary>
    ''' Returns or sets the resource used as the popup mouse
    ''' pointer for the control.
    ''' Setting the MousePointer property (or a control array that
    ''' represents a scroll bar) to cc2Custom (or 99 in Visual Basic
    ''' 6.0 and earlier) causes the MouseIcon property to be used as
    ''' the custom mouse pointer for the control or control array.
    '''</summary>
    <ComponentModel.Browsable(False)>
    <ComponentModel.DefaultValue(GetType(MSComCtl2.MousePointerConstants), "0")>
    Public Property MousePointer() As MSComCtl2.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As MSComCtl2.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer together with the current MouseIcon.
            VB6Utils.SetMouseCursor(Value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property
    Private m_MousePointer As MSComCtl2.MousePointerConstants = MSComCtl2.MousePointerConstants.cc2Default

    '''<summary>
    ''' Returns or sets the resource used as the popup mouse
    ''' pointer for the control
    ''' Setting the MousePointer property (or a control array that
    ''' represents a scroll bar) to cc2Custom (or 99 in Visual Basic
    ''' 6.0 and earlier) causes the MouseIcon property to be used as
    ''' the custom mouse pointer for the control or control array.
    '''</summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    <ComponentModel.Browsable(False)>
    <ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing)>
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ' This matches MousePointer, using the stored pointer with the new icon.
            VB6Utils.SetMouseCursor(m_MousePointer, Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property
    Private m_MouseIcon As System.Drawing.Icon

#Region " IVB6Control "

    ''' <summary>
    ''' Shadows lets Name implement IVB6Component.Name while reading and writing the base Name.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public Shadows Property Left As Single
        Get
            ' Position and size are exposed in the container's units rather than pixels, and
            ' VB6Utils converts in both directions. Width and Height pass True where Left and Top
            ' pass False.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, which keeps the current Top, Width or Height. All
    ''' four values are converted to pixels and applied in one SetBounds call.
    ''' </summary>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public ReadOnly Property hWnd As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.[Object])>
    <ComponentModel.Browsable(False)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public ReadOnly Property [Object] As Object
        Get
            ' The control itself is returned in place of a wrapped object.
            Return Me
        End Get
    End Property

#End Region

#Region "IVB6HelpSupport"

    ''' <summary>
    ''' Contains an associated context number for an object,
    ''' which is used to provide context-sensitive Help for your
    ''' application.
    ''' </summary>
    <ComponentModel.Category("Help")>
    <ComponentModel.Localizable(True)>
    <ComponentModel.DefaultValue(0)>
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
    ''' Contains the identifier of a topic in a What's This Help file.
    ''' </summary>
    <ComponentModel.Category("Help")>
    <ComponentModel.Localizable(True)>
    <ComponentModel.DefaultValue(0)>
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
        VB6Utils.ShowWhatsThisHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base handler runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region " IVB6DragDropSupport "

    ''' <summary>
    ''' Returns or sets the icon to be displayed as the pointer in
    ''' a drag-and-drop operation
    ''' </summary>
    '''<remarks>
    '''Use the Dragicon property to assign an icon to the pointer
    '''you will display during a drag operation.
    '''To control the drag state of the pointer, use the Drag method
    '''or set the DragMode property to vbAutomatic.
    '''</remarks>
    <ComponentModel.Category("DragDrop")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing)>
    Public Property DragIcon As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As System.Drawing.Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As System.Drawing.Bitmap = Nothing

    ''' <summary>
    ''' Returns or sets a value that determines whether manual or
    ''' automatic drag mode is used.
    ''' </summary>
    <ComponentModel.Category("DragDrop")>
    <ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' m_DragMode is not assigned here. It is passed to VB6Utils.SetDragMode together with
            ' the MouseMove handler.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    ''' <summary>
    ''' Begins, ends, or cancels a drag operation of any
    ''' control except: Line, Menu, Shape, Timer.
    ''' </summary>
    ''' <param name="action">Specifies
    ''' action. Values can be: vbCancel (0) Cancels drag.
    ''' vbBeginDrag (default) (1) Begins drag.
    ''' vbEndDrag (2) Ends drag
    ''' </param>
    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Occurs when a control is dropped.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ' IClassicDragDrop implementation
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ' Handles the MouseMove event if drag&drop is active
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

#Region "IVB6CheckControls"

    ''' <summary>
    ''' Centralized conversion function to <see cref="VB6Variant"/>
    ''' that will automatically dereference Class Arrays
    ''' </summary>
    ''' <param name="obj">Object to convert</param>
    ''' <remarks>See http://msdn.microsoft.com/en-us/library/z5z9kes2(v=vs.110).aspx for a description
    ''' of widening conversion operators.</remarks>
    Public Shared Widening Operator CType(obj As VB6FlatScrollBar) As VB6Variant
        ' Conversions go through VB6Variant so the control can be stored in variants and read back
        ' from them.
        Return VB6Variant.ConvertFromType(Of VB6FlatScrollBar)(obj)
    End Operator

    ''' <summary>
    ''' Centralized conversion function from <see cref="VB6Variant"/>
    ''' that will automatically create and initialize class arrays.
    ''' </summary>
    ''' <param name="var">Object to convert</param>
    ''' <remarks>See http://msdn.microsoft.com/en-us/library/z5z9kes2(v=vs.110).aspx for a description
    ''' of widening conversion operators.</remarks>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6FlatScrollBar
        Return VB6Variant.ConvertToType(Of VB6FlatScrollBar)(var)
    End Operator

#End Region

End Class
