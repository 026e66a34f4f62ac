' Lets code written against the Threed SSCommand button run on the inherited VB6CommandButton.
' Alignment and PictureAlignment translate between Threed alignment constants and ContentAlignment
' on TextAlign and ImageAlign. Setting Picture switches the button Style to graphical whenever an
' image is present, and the PictureMask properties forward to MaskColor and UseMaskColor. Most
' other Threed properties report one fixed value and route assignments through VB6Errors. The
' mouse, enter/leave and validating overrides run the base handler and then forward to
' VB6SSCheck.DispatchMouseEvent or VB6Utils.DispatchValidate, while SetControlImage keeps
' TextAlign across the base image refresh.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events
Imports DataBinding = System.Windows.Forms.Binding

''' <summary>
''' The VB6Object attribute declares the Threed.SSCommand name this class stands for. It lists
''' AutoSize, MouseIcon and members matching Shape.* as ignored, translates AutoSize to AutoSize6
''' and makes Value the default member. Click is the designer's default event, and
''' ToolboxItem(False) keeps the class off the toolbox.
''' </summary>
<ToolboxItem(False),
DefaultEvent("Click"),
VB6Object("Threed.SSCommand", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", IgnoreMembers:="AutoSize|MouseIcon|Shape.*", TranslateMembers:="AutoSize=AutoSize6", DefaultMember:="Value")>
Public Class VB6SSCommand
    Inherits VB6CommandButton


    ''' <summary>
    ''' Holds the last Threed constant given to PictureAlignment, including caption-relative ones
    ''' that ImageAlign can only approximate. It starts at ssCenterMiddle, and the getter returns it
    ''' without reading ImageAlign back.
    ''' </summary>
    Private m_PictureAlignment As Threed.Constants_Alignment = Threed.Constants_Alignment.ssCenterMiddle

    ''' <summary>
    ''' Backing store for TagVariant; it can hold any object and starts as Nothing.
    ''' </summary>
    Private m_TagVariant As Object

    'Events

    Public Event MouseDown As VB6MouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler


#Region "Unsupported VB6 properties"

    ''' <summary>
    ''' Kept so Threed code still compiles: the getter reports False and the setter passes the value
    ''' and False to VB6Errors.CheckSupportedValue, which judges any difference. Most properties in
    ''' this region follow the same fixed-getter, checked-setter pattern with their own default.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Overloads Property ActiveColors() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    ''' <summary>
    ''' Maps TextAlign onto the nine Threed left/center/right by top/middle/bottom constants and
    ''' back, one for one. For example, setting ssRightMiddle stores ContentAlignment.MiddleRight,
    ''' which the getter turns back into ssRightMiddle.
    ''' </summary>
    Public Property Alignment() As Threed.Constants_Alignment
        Get
            ' ContentAlignment has nine members and each has a Case here, so every TextAlign value
            ' yields a Threed constant.
            Select Case TextAlign
                Case ContentAlignment.TopLeft
                    Return Threed.Constants_Alignment.ssLeftTop
                Case ContentAlignment.MiddleLeft
                    Return Threed.Constants_Alignment.ssLeftMiddle
                Case ContentAlignment.BottomLeft
                    Return Threed.Constants_Alignment.ssLeftBottom
                Case ContentAlignment.TopRight
                    Return Threed.Constants_Alignment.ssRightTop
                Case ContentAlignment.MiddleRight
                    Return Threed.Constants_Alignment.ssRightMiddle
                Case ContentAlignment.BottomRight
                    Return Threed.Constants_Alignment.ssRightBottom
                Case ContentAlignment.TopCenter
                    Return Threed.Constants_Alignment.ssCenterTop
                Case ContentAlignment.MiddleCenter
                    Return Threed.Constants_Alignment.ssCenterMiddle
                Case ContentAlignment.BottomCenter
                    Return Threed.Constants_Alignment.ssCenterBottom
            End Select
        End Get
        Set(ByVal value As Threed.Constants_Alignment)
            ' Caption-relative constants such as ssLeftOfCaption match no Case, so assigning them
            ' leaves TextAlign unchanged; only PictureAlignment gives them a meaning.
            Select Case value
                Case Threed.Constants_Alignment.ssLeftTop
                    TextAlign = ContentAlignment.TopLeft
                Case Threed.Constants_Alignment.ssLeftMiddle
                    TextAlign = ContentAlignment.MiddleLeft
                Case Threed.Constants_Alignment.ssLeftBottom
                    TextAlign = ContentAlignment.BottomLeft
                Case Threed.Constants_Alignment.ssRightTop
                    TextAlign = ContentAlignment.TopRight
                Case Threed.Constants_Alignment.ssRightMiddle
                    TextAlign = ContentAlignment.MiddleRight
                Case Threed.Constants_Alignment.ssRightBottom
                    TextAlign = ContentAlignment.BottomRight
                Case Threed.Constants_Alignment.ssCenterTop
                    TextAlign = ContentAlignment.TopCenter
                Case Threed.Constants_Alignment.ssCenterMiddle
                    TextAlign = ContentAlignment.MiddleCenter
                Case Threed.Constants_Alignment.ssCenterBottom
                    TextAlign = ContentAlignment.BottomCenter
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Fixed at False; assignments are checked against False.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Overloads Property AutoRepeat() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "AutoRepeat")
        End Set
    End Property

    ''' <summary>
    ''' Target of the AutoSize translation in the class attribute. The checker is given the name
    ''' "AutoSize" so reports use the member name VB6 code wrote, and only ssNoneAutoSizeButton
    ''' matches the default.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property AutoSize6() As Threed.Constants_AutoSizeButton
        Get
            Return Threed.Constants_AutoSizeButton.ssNoneAutoSizeButton
        End Get
        Set(ByVal value As Threed.Constants_AutoSizeButton)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_AutoSizeButton.ssNoneAutoSizeButton, "AutoSize")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at ssOpaque; assignments are compared with ssOpaque.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Overloads Property BackStyle() As Threed.Constants_BackStyle
        Get
            Return Threed.Constants_BackStyle.ssOpaque
        End Get
        Set(ByVal value As Threed.Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at 2; the Short being assigned is compared with 2 by the checker.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property BevelWidth() As Short
        Get
            Return 2
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 2, "BevelWidth")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at ssFollowOS, with assignments checked against that constant.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Overloads Property ButtonStyle() As Threed.Constants_ButtonStyle
        Get
            Return Threed.Constants_ButtonStyle.ssFollowOS
        End Get
        Set(ByVal value As Threed.Constants_ButtonStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_ButtonStyle.ssFollowOS, "ButtonStyle")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at ssStandard, checked the same way.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property CaptionStyle() As Threed.Constants_CaptionStyle
        Get
            Return Threed.Constants_CaptionStyle.ssStandard
        End Get
        Set(ByVal value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides the inherited Windows Forms DataBindings under this name with a
    ''' VB6DataBindings-typed property that reads Nothing. Only Nothing matches the checked default,
    ''' so code reaching DataBindings through this class gets no binding collection.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Overloads Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at ssNoneFont3D; assignments are checked against it.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Overloads Property Font3D() As Threed.Constants_Font3D
        Get
            Return Threed.Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property


    ''' <summary>
    ''' Unlike the checked properties, this setter calls VB6Errors.UnsupportedMember on every
    ''' assignment, even one that repeats the 120 the getter reports. MarqueeDirection,
    ''' MarqueeScrollAmount, PictureAnimationDelay, PictureAnimationEnabled and PictureFrame use the
    ''' same pattern.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeDelay() As Short
        Get
            Return 120
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    ''' <summary>
    ''' Reports ssMDRightToLeft; every assignment goes to UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeDirection() As Threed.Constants_MarqueeDirection
        Get
            Return Threed.Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Threed.Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property

    ''' <summary>
    ''' Reports 1; every assignment goes to UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

    ''' <summary>
    ''' Back to the value check: ssNoneMarquee is the accepted value.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property MarqueeStyle() As Threed.Constants_MarqueeStyle
        Get
            Return Threed.Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    ''' <summary>
    ''' VB6 code that reached the inner control through Object receives this control itself, so
    ''' later member calls land on the wrapper.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Object),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Fixed at True and checked against True; unlike its neighbours it stays visible in the
    ''' property grid, although it is still hidden from serialization.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(True),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Shadows Property Outline() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, True, "Outline")
        End Set
    End Property

    ''' <summary>
    ''' VB6BinaryProperty describes how the image is kept in VB6 form data. Localizable allows
    ''' per-culture images, and Nothing is the designer default, so an empty picture is not
    ''' serialized.
    ''' </summary>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1),
    Localizable(True),
    DefaultValue(GetType(Image), Nothing),
    Category("Appearance")>
    Public Overloads Property Picture() As Image
        Get
            Return MyBase.Picture
        End Get
        Set(ByVal value As Image)
            ' Style is picked before the image reaches the base: Nothing selects vbButtonStandard
            ' and any image selects vbButtonGraphical, so clearing the picture also returns the
            ' button to standard style.
            Style = Functions.IIF(value Is Nothing, _
               VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical)
            MyBase.Picture = value
        End Set
    End Property

    ''' <summary>
    ''' Maps Threed picture positions onto ImageAlign. The four caption-relative constants fall onto
    ''' the matching edge position, so ssTopOfCaption sets TopCenter exactly as ssCenterTop does.
    ''' </summary>
    Public Property PictureAlignment() As Threed.Constants_Alignment
        Get
            Return m_PictureAlignment
        End Get
        Set(ByVal value As Threed.Constants_Alignment)
            Select Case value
                Case Threed.Constants_Alignment.ssCenterBottom, Threed.Constants_Alignment.ssBottomOfCaption
                    ImageAlign = ContentAlignment.BottomCenter
                Case Threed.Constants_Alignment.ssLeftBottom
                    ImageAlign = ContentAlignment.BottomLeft
                Case Threed.Constants_Alignment.ssRightBottom
                    ImageAlign = ContentAlignment.BottomRight
                Case Threed.Constants_Alignment.ssCenterMiddle
                    ImageAlign = ContentAlignment.MiddleCenter
                Case Threed.Constants_Alignment.ssLeftMiddle, Threed.Constants_Alignment.ssLeftOfCaption
                    ImageAlign = ContentAlignment.MiddleLeft
                Case Threed.Constants_Alignment.ssRightMiddle, Threed.Constants_Alignment.ssRightOfCaption
                    ImageAlign = ContentAlignment.MiddleRight
                Case Threed.Constants_Alignment.ssCenterTop, Threed.Constants_Alignment.ssTopOfCaption
                    ImageAlign = ContentAlignment.TopCenter
                Case Threed.Constants_Alignment.ssLeftTop
                    ImageAlign = ContentAlignment.TopLeft
                Case Threed.Constants_Alignment.ssRightTop
                    ImageAlign = ContentAlignment.TopRight
            End Select
            ' The raw constant is stored after mapping, so reading back after setting
            ' ssTopOfCaption returns ssTopOfCaption, not ssCenterTop. A value matching no Case is
            ' still stored, while ImageAlign keeps its previous setting.
            m_PictureAlignment = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed at 0; assignments are checked against 0.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureAnimationCount() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property

    ''' <summary>
    ''' Reports 60; every assignment goes to UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureAnimationDelay() As Short
        Get
            Return 60
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

    ''' <summary>
    ''' Reports True; every assignment goes to UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureAnimationEnabled() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Reports 1; every assignment goes to UnsupportedMember.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureFrame() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at 0 with a value check.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing; only Nothing matches the checked default.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureDisabled() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureDisabled")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at 0 with a value check.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureDisabledFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureDisabledFrames")
        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing; assigning any image is compared with Nothing by the checker.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureDn() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureDn")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at 0 with a value check.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property PictureDnFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureDnFrames")
        End Set
    End Property

    ' Replaced by MaskColor, useful to drop references to the old ThreeDLib.References
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False)>
    Public Property PictureMaskColor() As Drawing.Color
        Get
            Return MaskColor
        End Get
        Set(ByVal value As Drawing.Color)
            MaskColor = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same MaskColor as PictureMaskColor, so setting either one changes what
    ''' both return.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False)>
    Public Property PictureMaskColorSource() As Drawing.Color
        Get
            Return MaskColor
        End Get
        Set(ByVal value As Drawing.Color)
            MaskColor = value
        End Set
    End Property

    ' Replaced by UseMaskColor, useful to drop references to the old ThreeDLib.References
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False)>
    Public Property PictureUseMask() As Boolean
        Get
            Return UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            ' Writes straight through to UseMaskColor; no separate state is kept here.
            UseMaskColor = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed at True; assignments are checked against True.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property RoundedCorners() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, True, "RoundedCorners")
        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing and only Nothing passes the check; the class attribute also lists Shape.*
    ''' among ignored members.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property Shape() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "Shape")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at ssControlToShape with a value check.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
        Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property ShapeSize() As Threed.Constants_ShapeSize
        Get
            Return Threed.Constants_ShapeSize.ssControlToShape
        End Get
        Set(ByVal value As Threed.Constants_ShapeSize)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_ShapeSize.ssControlToShape, "ShapeSize")
        End Set
    End Property

    ''' <summary>
    ''' Free-form object slot. The StringConverter lets the property grid edit it as text, and
    ''' DefaultValue Nothing keeps an unset value out of generated designer code.
    ''' </summary>
    <DefaultValue(CType(Nothing, Object)),
    Category("Misc"),
    TypeConverter(GetType(StringConverter))>
    Public Property TagVariant() As Object
        Get
            Return m_TagVariant
        End Get
        Set(ByVal value As Object)
            m_TagVariant = value
        End Set
    End Property


    ''' <summary>
    ''' Fixed at False; assignments are checked against False.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Browsable(False),
    Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")>
    Public Property Windowless() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

#End Region

#Region "Supported VB6 methods"

    ''' <summary>
    ''' Goes through PerformClick, so the same Click handlers run as for a user click.
    ''' </summary>
    Public Sub DoClick()
        PerformClick()
    End Sub

    ''' <summary>
    ''' Passes the path unchanged to APIWrappers.PlayWaveFile; no check is made here on empty or
    ''' missing paths.
    ''' </summary>
    Public Sub PlaySoundFile(ByVal soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

#End Region

#Region "Control events"

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' signal that we WON'T allow this event to be dispatched again before exiting this sub
        VB6Utils.IgnoreThisEvent = "MouseDown"
        ' The base handler runs while the ignore flag is set, and only then is the VB6-style
        ' MouseDown dispatched.
        MyBase.OnMouseDown(e)
        ' The final argument is False for the button events and True for MouseEnter and MouseExit
        ' below.
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' signal that we WON'T allow this event to be dispatched again before exiting this sub
        VB6Utils.IgnoreThisEvent = "MouseMove"
        ' Same order as OnMouseDown: set the flag, run the base handler, then dispatch MouseMove
        ' through VB6SSCheck.
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' signal that we WON'T allow this event to be dispatched again before exiting this sub
        VB6Utils.IgnoreThisEvent = "MouseUp"
        ' Same order again, dispatching MouseUp after the base handler.
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

#End Region

    'Retain the text alignment

    Private InsideSetControlImage As Boolean = False

    ''' <summary>
    ''' Runs the base image refresh while keeping TextAlign. The alignment is read first and written
    ''' back afterwards, so any change the base makes to TextAlign does not last.
    ''' </summary>
    Protected Overrides Sub SetControlImage()
        ' to avoid recursive waste of time
        If InsideSetControlImage Then Exit Sub
        ' Set before the base call, so a nested SetControlImage during that call returns at once.
        InsideSetControlImage = True

        Dim currentAlign As ContentAlignment = Me.TextAlign
        MyBase.SetControlImage()
        Me.TextAlign = currentAlign
        ' Cleared only after TextAlign is restored, so a nested call set off by that restore is
        ' skipped as well.
        InsideSetControlImage = False
    End Sub

#Region "Events and methods only in ThreedLib.SSCheck"

    ''' <summary>
    ''' These two events are raised from OnMouseEnter and OnMouseLeave through
    ''' VB6SSCheck.DispatchMouseEvent with True as its final argument.
    ''' </summary>
    Public Event MouseEnter As VB6ByValMouseEventHandler
    Public Event MouseExit As VB6ByValMouseEventHandler

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        ' No ignore flag is set here, unlike the button mouse overrides above.
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        ' Windows Forms reports leaving as MouseLeave; it is dispatched under the Threed name
        ' MouseExit to match the event declared above.
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

#End Region

#Region "Handle the Validate event"

    ''' <summary>
    ''' VB6-style counterpart of Validating, raised through VB6Utils.DispatchValidate.
    ''' </summary>
    Public Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)

        ' Base Validating handlers run first, and the same CancelEventArgs is then passed on, so a
        ' Cancel they set is already on e when the Validate dispatch sees it.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region "Unsupported VB6 events"

    ' these events are never raised
    <Obsolete("Unsupported event. This event will be never raised."),
    VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event MarqueeCycleBegin As VB6EventHandler

    <Obsolete("Unsupported event. This event will be never raised."),
    VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event MarqueeCycleEnd As VB6EventHandler

    <Obsolete("Unsupported event. This event will be never raised."),
    VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event PictureFrameChanged As VB6EventHandler

#End Region

#Region "Helper function to implement the implicit type cast operator"

    ' these helper functions allow implicit casts using CType()
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSCommand
        ' Unwraps a VB6Variant into this control type through VB6Variant.ConvertToType; what
        ' happens for a variant holding another type is decided there.
        Return VB6Variant.ConvertToType(Of VB6SSCommand)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6SSCommand) As VB6Variant
        ' Wraps the control back into a VB6Variant; because the operator is Widening, VB applies
        ' it without an explicit CType.
        Return VB6Variant.ConvertFromType(Of VB6SSCommand)(obj)
    End Operator

#End Region

End Class
