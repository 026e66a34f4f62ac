' Stands in for a Threed.SSCheck checkbox on top of VB6CheckBox, mapping its Threed-specific
' properties, values and events onto the base control. Supported properties forward to base
' members such as ThreeState, ImageAlign, MaskColor and Picture, sometimes translating enums.
' Unsupported ones report a fixed value and hand any assignment to VB6Errors. Overridden event
' hooks read the mouse state through VB6Utils and raise the VB6-style events by name through the
' dispatcher classes; the by-value dispatcher is used only for MouseEnter and MouseExit. Members
' declared Shadows apply only to references typed as VB6SSCheck; a reference typed as the base
' class reaches the base member.
Option Explicit On
Option Strict Off

Imports DorteTia.VB6Library.Internal
Imports DorteTia.VB6Library.Events
Imports System.ComponentModel

<VB6Object("Threed.SSCheck",
           IgnoreMembers:="MouseIcon|Picture.+|CheckBoxGraphics",
           DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012",
           DefaultMember:="Value")>
<ToolboxItem(False), DefaultEvent("Click")>
Public Class VB6SSCheck : Inherits VB6CheckBox

    ''' <summary>
    ''' Backing store for TagVariant; it starts as Nothing, which matches that property's declared
    ''' DefaultValue.
    ''' </summary>
    Private m_TagVariant As Object

    ''' <summary>
    ''' Shape shared by every fixed-value property here: the getter returns one constant and stores
    ''' nothing, and the setter passes the incoming value, the same constant and the property name
    ''' to VB6Errors.CheckSupportedValue. As a result, reading back after any assignment always
    ''' yields ssStandard.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property CaptionStyle() As Threed.Constants_CaptionStyle
        Get
            Return Threed.Constants_CaptionStyle.ssStandard
        End Get
        Set(Value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, Value, Threed.Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property BackStyle() As Threed.Constants_BackStyle
        Get
            Return Threed.Constants_BackStyle.ssOpaque
        End Get
        Set(Value As Threed.Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, Value, Threed.Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property Font3D() As Threed.Constants_Font3D
        Get
            Return Threed.Constants_Font3D.ssNoneFont3D
        End Get
        Set(Value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, Value, Threed.Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property

    ''' <summary>
    ''' Converts between the Threed and VBRUN alignment enums by their underlying numbers, so each
    ''' value maps to the constant of the other enum that has the same number.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Alignment() As Threed.Constants_AlignTo
        Get
            Return CType(MyBase.Alignment, Threed.Constants_AlignTo)
        End Get
        Set(Value As Threed.Constants_AlignTo)
            MyBase.Alignment = CType(Value, VBRUN.AlignmentConstants)
        End Set
    End Property

    ''' <summary>
    ''' Always reads as Nothing and passes Nothing as the supported value. Code that reaches the
    ''' base class's DataBindings through a VB6CheckBox-typed reference is not affected by this
    ''' member.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(Value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, Value, Nothing, "DataBindings")
        End Set
    End Property

    ''' <summary>
    ''' Returns the control itself, so code that called members through .Object reaches the same
    ''' members on this instance.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Object), Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public Overloads ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property PictureAnimationCount() As Short
        Get
            Return 0
        End Get
        Set(Value As Short)
            VB6Errors.CheckSupportedValue(Me, Value, 0, "PictureAnimationCount")
        End Set
    End Property

    ''' <summary>
    ''' Unlike the CheckSupportedValue properties, the setter calls UnsupportedMember for every
    ''' value, including the 60 the getter reports. PictureAnimationEnabled, PictureFrame,
    ''' MarqueeScrollAmount, MarqueeDelay and MarqueeDirection follow this same pattern.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property PictureAnimationDelay() As Short
        Get
            Return 60
        End Get
        Set(Value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property PictureAnimationEnabled() As Boolean
        Get
            Return True
        End Get
        Set(Value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property PictureFrame() As Short
        Get
            Return 1
        End Get
        Set(Value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property PictureFrames() As Short
        Get
            Return 0
        End Get
        Set(Value As Short)
            VB6Errors.CheckSupportedValue(Me, Value, 0, "PictureFrames")
        End Set
    End Property

    ''' <summary>
    ''' Maps straight onto the base UseMaskColor, so this property and that base member always hold
    ''' the same flag.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property PictureUseMask() As Boolean
        Get
            Return MyBase.UseMaskColor
        End Get
        Set(Value As Boolean)
            MyBase.UseMaskColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Both this property and PictureMaskColorSource read and write the single base MaskColor.
    ''' Setting either one changes what the other returns, and what CheckBoxMaskColor returns too.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property PictureMaskColor() As System.Drawing.Color
        Get
            Return MyBase.MaskColor
        End Get
        Set(Value As System.Drawing.Color)
            MyBase.MaskColor = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property PictureMaskColorSource() As System.Drawing.Color
        Get
            Return MyBase.MaskColor
        End Get
        Set(Value As System.Drawing.Color)
            MyBase.MaskColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Re-declared so it can carry localization, binary-format and default-value attributes; the
    ''' image itself is still stored in MyBase.Picture.
    ''' </summary>
    <Localizable(True)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    <DefaultValue(GetType(System.Drawing.Image), Nothing)>
    <Category("Appearance")>
    Public Shadows Property Picture() As System.Drawing.Image
        Get
            Return MyBase.Picture
        End Get
        Set(value As System.Drawing.Image)
            MyBase.Picture = value
        End Set
    End Property

    ''' <summary>
    ''' Converts between ImageAlign and three Threed picture positions. Reading depends only on the
    ''' column: all three left alignments give ssPALeftOfCaption, all three right alignments give
    ''' ssPARightOfCaption, and the centre column gives ssPAJustify.
    ''' </summary>
    Public Property PictureAlignment() As Threed.Constants_PictureAlignment
        Get
            ' For example, an ImageAlign of BottomCenter reads as ssPAJustify, and writing
            ' ssPAJustify back stores TopCenter. The column is kept, but the row is not.
            Select Case MyBase.ImageAlign
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    Return Threed.Constants_PictureAlignment.ssPALeftOfCaption
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    Return Threed.Constants_PictureAlignment.ssPARightOfCaption
                Case Else
                    Return Threed.Constants_PictureAlignment.ssPAJustify
            End Select
        End Get
        Set(value As Threed.Constants_PictureAlignment)
            ' Writing uses one fixed row per column: MiddleLeft, MiddleRight or TopCenter. Any
            ' value outside these three cases leaves ImageAlign unchanged, and no error is raised.
            Select Case value
                Case Threed.Constants_PictureAlignment.ssPALeftOfCaption
                    MyBase.ImageAlign = ContentAlignment.MiddleLeft
                Case Threed.Constants_PictureAlignment.ssPARightOfCaption
                    MyBase.ImageAlign = ContentAlignment.MiddleRight
                Case Threed.Constants_PictureAlignment.ssPAJustify
                    MyBase.ImageAlign = ContentAlignment.TopCenter
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Property Windowless() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

    ''' <summary>
    ''' Holds any object with no conversion. The StringConverter lets designer edits of this
    ''' property be entered as text.
    ''' </summary>
    <TypeConverter(GetType(StringConverter)), DefaultValue(CStr(Nothing))>
    <Category("Misc")>
    Public Property TagVariant() As Object
        Get
            Return m_TagVariant
        End Get
        Set(Value As Object)
            m_TagVariant = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps onto the base ThreeState, and that flag decides how Value reads and writes the grayed
    ''' state.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property TripleState() As Boolean
        Get
            Return MyBase.ThreeState
        End Get
        Set(Value As Boolean)
            MyBase.ThreeState = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Value As VBRUN.CheckBoxConstants
        Get
            ' When the box is two-state and checked, the getter reports -1 rather than vbChecked.
            ' In every other case, including any state read while ThreeState is set, the base
            ' value is returned unchanged.
            If Not MyBase.ThreeState AndAlso MyBase.Value = VBRUN.CheckBoxConstants.vbChecked Then
                Return CType(-1, VBRUN.CheckBoxConstants)
            Else
                Return MyBase.Value
            End If
        End Get
        Set(v As VBRUN.CheckBoxConstants)
            ' The setter reduces any input to three stored states. vbUnchecked stays unchecked,
            ' vbGrayed becomes grayed only when ThreeState is set, and everything else is stored
            ' as vbChecked. For example, with TripleState False, assigning vbGrayed stores
            ' vbChecked, and Value then reads -1. Writing that -1 back stores vbChecked again, so
            ' the round trip holds.
            If v = VBRUN.CheckBoxConstants.vbUnchecked Then
                MyBase.Value = VBRUN.CheckBoxConstants.vbUnchecked
            ElseIf v = VBRUN.CheckBoxConstants.vbGrayed AndAlso MyBase.ThreeState Then
                MyBase.Value = VBRUN.CheckBoxConstants.vbGrayed
            Else
                MyBase.Value = VBRUN.CheckBoxConstants.vbChecked
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always reads False. The setter passes the value to CheckSupportedValue under the name
    ''' "UseMaskColor", not this property's name.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property CheckBoxUseMask() As Boolean
        Get
            Return False
        End Get
        Set(Value As Boolean)
            VB6Errors.CheckSupportedValue(Me, Value, False, "UseMaskColor")
        End Set
    End Property

    ''' <summary>
    ''' The getter shows the shared base MaskColor, the same value that PictureMaskColor returns,
    ''' while the setter calls UnsupportedMember for every value.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property CheckBoxMaskColor() As System.Drawing.Color
        Get
            Return MyBase.MaskColor
        End Get
        Set(Value As System.Drawing.Color)
            VB6Errors.UnsupportedMember(Me, "MaskColor")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property CheckBoxGraphics() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(value As System.Drawing.Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "CheckBoxGraphics")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property ActiveColors() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(Value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property MarqueeStyle() As Threed.Constants_MarqueeStyle
        Get
            Return Threed.Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property MarqueeDelay() As Short
        Get
            Return 120
        End Get
        Set(Value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property MarqueeDirection() As Threed.Constants_MarqueeDirection
        Get
            Return Threed.Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(value As Threed.Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property


#Region "Methods"

    ''' <summary>
    ''' Passes the path unchanged to APIWrappers.PlayWaveFile; nothing here checks the path before
    ''' the call.
    ''' </summary>
    Public Sub PlaySoundFile(soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Replaces the base Click with a handler type that receives the checkbox value as a Short.
    ''' </summary>
    Public Shadows Event Click As VB6ByrefShortEventHandler
    Protected Overrides Sub OnClickEvent()
        ' Reads through this class's Value getter, so a checked two-state box is raised as -1.
        ' tmpValue is not read after Raise returns, so a handler that changes the argument does
        ' not change the checkbox state.
        Dim tmpValue As Short = CType(Value, Short)
        VB6ByrefShortEventDispatcher.Raise(Me, "Click", tmpValue)
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <summary>
    ''' The base MouseEventArgs is not used to build the event arguments; DispatchMouseEvent reads
    ''' the mouse state itself. MouseMove and MouseUp follow the same sequence.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' Order matters here: the event name is stored in VB6Utils.IgnoreThisEvent before MyBase
        ' handles the event, and the VB6-style MouseDown is raised only after the base handler
        ' returns.
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    ' MouseEnter/MouseExit events are byval
    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    ''' <summary>
    ''' MouseEnter and MouseExit use the by-value handler type, and their hooks do not set
    ''' IgnoreThisEvent.
    ''' </summary>
    Public Shadows Event MouseExit As VB6ByValMouseEventHandler

    Protected Overrides Sub OnMouseEnter(eventargs As EventArgs)
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    ''' <summary>
    ''' The framework's MouseLeave is raised under the VB6 event name "MouseExit", which matches the
    ''' event declared above.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(eventargs As EventArgs)
        MyBase.OnMouseLeave(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    ''' <summary>
    ''' Shared so that any IVB6Control can use it. It fills Button, Shift, X and Y from
    ''' VB6Utils.GetMouseInfo, then raises eventName through the dispatcher that matches the handler
    ''' type: by-value for MouseEnter and MouseExit, and the standard mouse dispatcher otherwise.
    ''' </summary>
    Friend Shared Sub DispatchMouseEvent(ctrl As IVB6Control, eventName As String, useByvalDelegate As Boolean)
        Dim Button As Short
        Dim Shift As Short
        Dim X As Single
        Dim Y As Single
        ' The four locals start at zero and are passed to GetMouseInfo to be filled in; whatever
        ' it leaves in them is exactly what gets raised.
        VB6Utils.GetMouseInfo(ctrl, Button, Shift, X, Y, 1)
        If useByvalDelegate Then
            VB6ByValMouseEventDispatcher.Raise(ctrl, eventName, Button, Shift, X, Y)
        Else
            VB6MouseEventDispatcher.Raise(ctrl, eventName, Button, Shift, X, Y)
        End If
    End Sub

    ''' <summary>
    ''' These three events are declared only so that handler code can still compile against them;
    ''' nothing in this class ever raises them.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent), Obsolete("Unsupported event. This event will be never raised.")>
    Public Shadows Event MarqueeCycleBegin As VB6EventHandler
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent), Obsolete("Unsupported event. This event will be never raised.")>
    Public Shadows Event MarqueeCycleEnd As VB6EventHandler
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent), Obsolete("Unsupported event. This event will be never raised.")>
    Public Shadows Event PictureFrameChanged As VB6EventHandler

#End Region

#Region "Conversion methods"

    ''' <summary>
    ''' Converts a VB6Variant to this control type by delegating to VB6Variant.ConvertToType.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(var As VB6Variant) As VB6SSCheck
        Return VB6Variant.ConvertToType(Of VB6SSCheck)(var)
    End Operator

    ''' <summary>
    ''' The reverse conversion wraps the control in a VB6Variant through VB6Variant.ConvertFromType.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(obj As VB6SSCheck) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

#End Region

End Class
