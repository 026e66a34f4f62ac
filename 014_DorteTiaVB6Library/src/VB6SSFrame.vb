' Provides a frame control that inherits VB6Frame and exposes the member set of a 3D frame from
' Threed. Most of the 3D-specific properties are stubs: each getter returns a fixed value, and
' each setter hands the incoming value to VB6Errors, either with that same fixed value for
' CheckSupportedValue or unconditionally through UnsupportedMember. The few working properties map
' onto WinForms state: PictureBackground and PictureBackgroundStyle map to BackgroundImage and
' BackgroundImageLayout, and TagVariant stores any object in a private field. Mouse overrides let
' the base class run first, then hand the event name to VB6SSCheck.DispatchMouseEvent so the
' shadowed VB6-style events are raised. Widening CType operators convert the control to and from
' VB6Variant.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events

''' <summary>
''' The VB6Object attribute ties this class to the "Threed.SSFrame" name, makes Caption the default
''' member, lists starting values for BackColor and ForeColor, and names members to skip.
''' ToolboxItem(False) keeps the class out of the designer toolbox, and Click is the event the
''' designer wires by default.
''' </summary>
<VB6Object("Threed.SSFrame",
        DefaultMember:="Caption",
        DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012",
        IgnoreMembers:="MouseIcon|Picture*.")>
<System.ComponentModel.ToolboxItem(False)>
<System.ComponentModel.DefaultEvent("Click")>
Public Class VB6SSFrame
    Inherits VB6Frame

#Region "Common properties"
    ''' <summary>
    ''' The stubs in this region share one pattern: the getter returns the fixed default, and the
    ''' setter passes the new value and that same default to VB6Errors.CheckSupportedValue. Whatever
    ''' happens for a differing value is therefore decided there, and the control stores nothing.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property ActiveColors() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property Alignment() As Threed.Constants_AlignFrameText
        Get
            Return Threed.Constants_AlignFrameText.ssTopLeft
        End Get
        Set(value As Threed.Constants_AlignFrameText)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_AlignFrameText.ssTopLeft, "Alignment")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property BackStyle() As Threed.Constants_BackStyle
        Get
            Return Threed.Constants_BackStyle.ssOpaque
        End Get
        Set(value As Threed.Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property CaptionStyle() As Threed.Constants_CaptionStyle
        Get
            Return Threed.Constants_CaptionStyle.ssStandard
        End Get
        Set(value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property
    ''' <summary>
    ''' Shadows hides Control.DataBindings for callers typed as this class, so they get Nothing here
    ''' rather than the base binding collection. Code that reaches the control through a Control
    ''' reference still sees the base property.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property Font3D() As Threed.Constants_Font3D
        Get
            Return Threed.Constants_Font3D.ssNoneFont3D
        End Get
        Set(value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property
    ''' <summary>
    ''' Unlike the CheckSupportedValue stubs, this setter ignores the value and always calls
    ''' UnsupportedMember. Even assigning the same 120 the getter returns reaches VB6Errors; the
    ''' other Marquee and PictureAnimation setters that call UnsupportedMember behave the same way.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeDelay() As Short
        Get
            Return 120
        End Get
        Set(value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeDirection() As Threed.Constants_MarqueeDirection
        Get
            Return Threed.Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(value As Threed.Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeStyle() As Threed.Constants_MarqueeStyle
        Get
            Return Threed.Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property
    ''' <summary>
    ''' Returns the control instance itself, so code that reads .Object to reach the underlying
    ''' control gets back this same frame.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.[Object]), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property
    ''' <summary>
    ''' Always reads as Nothing, and only Nothing is passed as the accepted value. A picture that
    ''' should actually be drawn goes through PictureBackground, which is backed by BackgroundImage.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property Picture() As Image
        Get
            Return Nothing
        End Get
        Set(value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "Picture")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureAlignment() As Threed.Constants_PictureAlignment
        Get
            Return Threed.Constants_PictureAlignment.ssPALeftOfCaption
        End Get
        Set(value As Threed.Constants_PictureAlignment)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_PictureAlignment.ssPALeftOfCaption, "PictureAlignment")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureAnimationCount() As Short
        Get
            Return 0
        End Get
        Set(value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureAnimationDelay() As Short
        Get
            Return 60
        End Get
        Set(value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureAnimationEnabled() As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureFrame() As Short
        Get
            Return 1
        End Get
        Set(value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureFrames() As Short
        Get
            Return 0
        End Get
        Set(value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property
#End Region

#Region "VS.NET properties"
    ''' <summary>
    ''' A thin pass-through to BackgroundImage, so the image and the base class painting share one
    ''' source. With a DefaultValue of Nothing, the designer writes this property only when an image
    ''' is set.
    ''' </summary>
    <DefaultValue(GetType(Image), Nothing), Category("Appearance")>
    Public Property PictureBackground() As Image
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(ByVal value As Image)
            MyBase.BackgroundImage = value
        End Set
    End Property

    ''' <summary>
    ''' Translates between the Threed background style enum and BackgroundImageLayout. The layout is
    ''' not kept as a separate field, so reading the property always recomputes the style from the
    ''' base layout.
    ''' </summary>
    <DefaultValue(GetType(Threed.Constants_PictureBackgroundStyle), "0")>
    <Category("Appearance")>
    Public Property PictureBackgroundStyle() As Threed.Constants_PictureBackgroundStyle
        Get
            Select Case MyBase.BackgroundImageLayout
                Case ImageLayout.Stretch
                    Return Threed.Constants_PictureBackgroundStyle.ssStretched
                Case ImageLayout.Tile
                    Return Threed.Constants_PictureBackgroundStyle.ssTiled
                ' None, Zoom and Center all read back as ssCentered, including layouts set
                ' directly on BackgroundImageLayout by other code.
                Case Else
                    Return Threed.Constants_PictureBackgroundStyle.ssCentered
            End Select
        End Get
        Set(ByVal value As Threed.Constants_PictureBackgroundStyle)
            ' A value that matches none of the cases leaves BackgroundImageLayout as it was, with
            ' no error.
            Select Case value
                Case Threed.Constants_PictureBackgroundStyle.ssCentered
                    MyBase.BackgroundImageLayout = ImageLayout.Center
                ' Both stretched styles share ImageLayout.Stretch, so the mapping does not
                ' round-trip. Setting ssStretchedHiRes and reading the property back yields
                ' ssStretched.
                Case Threed.Constants_PictureBackgroundStyle.ssStretched, Threed.Constants_PictureBackgroundStyle.ssStretchedHiRes
                    MyBase.BackgroundImageLayout = ImageLayout.Stretch
                Case Threed.Constants_PictureBackgroundStyle.ssTiled
                    MyBase.BackgroundImageLayout = ImageLayout.Tile
            End Select
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureBackgroundUseMask() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "PictureBackgroundUseMask")
        End Set
    End Property

    ''' <summary>
    ''' This property and the next two carry no Obsolete or VB6Annotation marker. They are only
    ''' hidden from the property grid and from designer serialization, so compiling code that uses
    ''' them raises no warning.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property PictureMaskColor() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            VB6Errors.UnsupportedMember(Me, "PictureMaskColor")
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property PictureMaskColorSource() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            VB6Errors.UnsupportedMember(Me, "PictureMaskColorSource")
        End Set
    End Property

    ''' <summary>
    ''' This follows the CheckSupportedValue pattern with False as the only accepted value, while
    ''' the two mask color setters call UnsupportedMember for any color.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property PictureUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "PictureUseMask")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property ShadowStyle() As Threed.Constants_ShadowStyle
        Get
            Return Threed.Constants_ShadowStyle.ssInsetShadow
        End Get
        Set(value As Threed.Constants_ShadowStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_ShadowStyle.ssInsetShadow, "ShadowStyle")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property ShadowColor() As Threed.Constants_ShadowColor
        Get
            Return Threed.Constants_ShadowColor.ssDarkGrey
        End Get
        Set(value As Threed.Constants_ShadowColor)
            VB6Errors.CheckSupportedValue(Me, value, 0, "ShadowColor")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <System.Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property Windowless() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property
#End Region

#Region "VB6 Extensions"
    ''' <summary>
    ''' Holds an arbitrary object for caller use. DefaultValue(CStr(Nothing)) makes a null reference
    ''' the default, so the designer writes the property only when it is set. StringConverter lets
    ''' the property grid edit the value as text.
    ''' </summary>
    <DefaultValue(CStr(Nothing))>
    <Category("Misc")>
    <TypeConverter(GetType(System.ComponentModel.StringConverter))>
    Public Property TagVariant() As Object
        Get
            Return m_TagVariant
        End Get
        Set(ByVal value As Object)
            m_TagVariant = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Backing store for TagVariant, starting as Nothing. The stored reference is kept and returned
    ''' without conversion.
    ''' </summary>
    Private m_TagVariant As Object

#Region "Multimedia methods and events"
    ''' <summary>
    ''' Forwards the path unchanged to APIWrappers.PlayWaveFile. No check on the string is made
    ''' here, so any handling of empty or missing files rests with that wrapper.
    ''' </summary>
    Public Sub PlaySoundFile(soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub
#End Region

#Region "VB6 events"
    ''' <summary>
    ''' These Shadows declarations hide the Control mouse events behind VB6 handler signatures.
    ''' Handlers attached through this type subscribe to these events, not to the base ones.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' The event name is recorded in VB6Utils.IgnoreThisEvent before the base call, so that
        ' whatever MyBase.OnMouseDown triggers can consult it. The VB6 event is then raised
        ' afterwards through DispatchMouseEvent with the False flag. Keep this order: set, base
        ' call, dispatch. OnMouseMove and OnMouseUp follow the same sequence.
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

    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    Public Event MouseExit As VB6ByValMouseEventHandler

    ''' <summary>
    ''' Enter and leave skip the IgnoreThisEvent step and pass True to DispatchMouseEvent, matching
    ''' the ByVal handler type declared for MouseEnter and MouseExit.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As EventArgs)
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As EventArgs)
        MyBase.OnMouseLeave(eventargs)
        ' The base MouseLeave notification is dispatched under the name "MouseExit", so the name
        ' passed must match the declared MouseExit event.
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    ''' <summary>
    ''' Nothing in this class raises MarqueeCycleBegin, MarqueeCycleEnd or PictureFrameChanged, so
    ''' handlers attached to them are never called.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    <System.Obsolete("Unsupported event. This event will be never raised.")>
    Public Event MarqueeCycleBegin As VB6EventHandler
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    <System.Obsolete("Unsupported event. This event will be never raised.")>
    Public Event MarqueeCycleEnd As VB6EventHandler

    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    <System.Obsolete("Unsupported event. This event will be never raised.")>
    Public Event PictureFrameChanged As VB6EventHandler
#End Region

    ''' <summary>
    ''' Both operators are Widening, so a VB6Variant and a VB6SSFrame convert implicitly even with
    ''' Option Strict on. The real conversion work is done by VB6Variant.ConvertToType and
    ''' ConvertFromType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSFrame
        Return VB6Variant.ConvertToType(Of VB6SSFrame)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6SSFrame) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSFrame)(obj)
    End Operator

End Class
