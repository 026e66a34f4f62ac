' Makes a Windows Forms option button, built on VB6OptionButton, carry the property, event and
' data-binding members of a VB6 Threed option control. Binding members store their value and then
' call VB6Utils helpers, which receive the control itself. The resolved source is kept in
' m_RealDataSource. BoundValue translates between the checked state and the string held in
' OptionValue. Most of the remaining properties are fixed-value stubs whose setters hand the value
' to VB6Errors, while the Click and mouse overrides re-raise their events by name through
' dispatchers with VB6-style arguments.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Threed

' Quick class re-implementing the ss3DOption control
<DefaultEvent("Click")> _
<ToolboxItem(False)> _
<VB6Object("Threed.SSOption", DefaultPropertyValues:="TabStop=True,BackColor=&H8000000F,ForeColor=&H80000012", IgnoreMembers:="MouseIcon|Picture.+|OptionBtnGraphics", DefaultMember:="Value")> _
Public Class VB6SSOption
    Inherits VB6OptionButton
    Implements IVB6BoundControl

    ''' <summary>
    ''' No setup runs here, so every field starts from its declared initializer, and DataFormat is
    ''' created only when it is first read.
    ''' </summary>
    Public Sub New()
    End Sub

    ' The option value associated with this control
    Private m_OptionValue As String

    ''' <summary>
    ''' OptionValue is the string this button represents in its bound field: BoundValue returns it
    ''' when the button is checked and compares incoming values against it. The setter passes the
    ''' value through Functions.FixNullString before storing it.
    ''' </summary>
    <Category("Data")> _
    <DefaultValue("")> _
    Public Property OptionValue() As String
        Get
            Return m_OptionValue
        End Get
        Set(ByVal value As String)
            m_OptionValue = Functions.FixNullString(value)
        End Set
    End Property

#Region "IVB6BoundControl implementation"
    ''' <summary>
    ''' DataChanged is a plain flag exposed through IVB6BoundControl. Nothing in this class writes
    ''' it except this setter, so it changes only when outside code assigns it.
    ''' </summary>
    Private m_DataChanged As Boolean = False
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property


    ''' <summary>
    ''' The field is stored before VB6Utils.SetDataField(Me) is called, so that helper sees the new
    ''' name when it reads the property back from the control.
    ''' </summary>
    Private m_DataField As String = ""
    <Category("Data")> _
    <DefaultValue("")> _
    Public Overloads Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            m_DataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    ''' <summary>
    ''' The getter creates the format object lazily, so it never hands back Nothing. If Nothing is
    ''' assigned, the next read replaces it with a fresh VB6StdDataFormat.
    ''' </summary>
    Private m_DataFormat As VB6StdDataFormat
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            If m_DataFormat Is Nothing Then
                m_DataFormat = New VB6StdDataFormat
            End If

            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property


    ''' <summary>
    ''' The setter stores the normalized member and only then calls SetRealDataSource with both
    ''' DataSource and DataMember. This way, changing either one recomputes the real source from the
    ''' current pair, and the call reads the value that was just stored.
    ''' </summary>
    Private m_DataMember As String = ""
    <DefaultValue("")> _
    <Category("Data")> _
    Public Overloads Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = VB6Support.FixNullString0(value)
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    ''' <summary>
    ''' The setter follows the same pattern as DataMember: store the value first, then re-resolve
    ''' m_RealDataSource from the current DataSource and DataMember pair.
    ''' </summary>
    Private m_DataSource As Object = Nothing
    <TypeConverter(GetType(DataSourceConverter))> _
    <Editor(GetType(DataSourceEditor), GetType(Drawing.Design.UITypeEditor))> _
    <DefaultValue(GetType(Object), Nothing)> _
    <Category("Data")> _
    Public Overloads Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    ''' <summary>
    ''' The value kept here is whatever VB6Utils.SetDataFormatValues returns for the control and the
    ''' input, not necessarily the raw string assigned. The property is also hidden from the
    ''' property grid.
    ''' </summary>
    Private m_DataFormatValues As String = ""
    <DefaultValue("")> _
    <Browsable(False)> _
    Public Overloads Property DataFormatValues$()
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value$)
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' This field holds the resolved data source, which SetRealDataSource receives alongside the
    ''' DataSource and DataMember values.
    ''' </summary>
    Private m_RealDataSource As IVB6DataSource = Nothing

    ''' <summary>
    ''' The property is Private, so it can be reached only through an IVB6BoundControl reference,
    ''' not as a member of the control.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns OptionValue only while the base Value is True. Otherwise it returns a new
    ''' Exception instance without throwing it, so callers get an object rather than a string. The
    ''' setter checks the button when the incoming value matches OptionValue, ignoring case. For
    ''' example, with OptionValue "Red", assigning "RED" checks it and assigning "Blue" unchecks it.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            If MyBase.Value Then
                Return Me.OptionValue
            End If
            Return New Exception
        End Get
        Set(ByVal Value As Object)
            MyBase.Value = String.Compare(Functions.FixNullString(Value), Me.OptionValue, True) = 0
        End Set
    End Property
#End Region

    ' the background picture
    <Localizable(True)> _
    <Category("Appearance")> _
    <DefaultValue(GetType(Drawing.Image), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Overloads Property Picture() As Drawing.Image
        Get
            ' The property just passes the base Picture through. It is redeclared so it can carry
            ' the designer, localization and VB6 binary-format attributes.
            Return MyBase.Picture
        End Get
        Set(ByVal value As Drawing.Image)
            MyBase.Picture = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads only the horizontal part of ImageAlign: any Left alignment gives
    ''' left-of-caption, any Right alignment gives right-of-caption, and the Center column gives
    ''' justify. The setter writes MiddleLeft, MiddleRight or TopCenter, so a round trip can move
    ''' the image. For example, BottomLeft reads as ssPALeftOfCaption, and writing that back yields
    ''' MiddleLeft. Any other enum value leaves ImageAlign untouched.
    ''' </summary>
    Public Property PictureAlignment() As Constants_PictureAlignment
        Get
            Select Case ImageAlign
                Case Drawing.ContentAlignment.BottomLeft, Drawing.ContentAlignment.MiddleLeft, Drawing.ContentAlignment.TopLeft
                    Return Constants_PictureAlignment.ssPALeftOfCaption
                Case Drawing.ContentAlignment.BottomRight, Drawing.ContentAlignment.MiddleRight, Drawing.ContentAlignment.TopRight
                    Return Constants_PictureAlignment.ssPARightOfCaption
                Case Else
                    Return Constants_PictureAlignment.ssPAJustify
            End Select
        End Get
        Set(ByVal value As Constants_PictureAlignment)
            Select Case value
                Case Constants_PictureAlignment.ssPALeftOfCaption
                    ImageAlign = Drawing.ContentAlignment.MiddleLeft
                Case Constants_PictureAlignment.ssPARightOfCaption
                    ImageAlign = Drawing.ContentAlignment.MiddleRight
                Case Constants_PictureAlignment.ssPAJustify
                    ImageAlign = Drawing.ContentAlignment.TopCenter
            End Select
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureAnimationCount() As Short
        Get
            ' The getter always reports 0, and the setter passes the value with 0 as its supported
            ' value to VB6Errors.CheckSupportedValue.
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureAnimationDelay() As Short
        Get
            ' Unlike the CheckSupportedValue stubs, this setter calls VB6Errors.UnsupportedMember
            ' for every assignment, even one equal to the 60 the getter reports.
            Return 60
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureAnimationEnabled() As Boolean
        Get
            ' The getter is fixed at True, and any assignment goes to VB6Errors.UnsupportedMember
            ' whatever its value.
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureFrame() As Short
        Get
            ' The getter is fixed at 1, and any assignment goes to VB6Errors.UnsupportedMember.
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property PictureFrames() As Short
        Get
            ' The getter always reports 0, and the setter checks the value against 0 as the single
            ' supported value.
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PictureMaskColor() As Drawing.Color
        Get
            ' PictureMaskColor and PictureMaskColorSource both read and write the same base
            ' MaskColor, so setting either one changes what the other returns.
            Return MyBase.MaskColor
        End Get
        Set(ByVal value As Drawing.Color)
            MyBase.MaskColor = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PictureMaskColorSource() As Drawing.Color
        Get
            ' This property shares the base MaskColor with PictureMaskColor rather than keeping a
            ' separate source color.
            Return MyBase.MaskColor
        End Get
        Set(ByVal value As Drawing.Color)
            MyBase.MaskColor = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property PictureUseMask() As Boolean
        Get
            ' The property maps straight onto the base UseMaskColor.
            Return MyBase.UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            MyBase.UseMaskColor = value
        End Set
    End Property

    ''' <summary>
    ''' TagVariant holds any object. The StringConverter lets the property grid edit it as text, and
    ''' nothing in this class reads it.
    ''' </summary>
    Private m_TagVariant As Object
    <Category("Misc")> _
    <TypeConverter(GetType(System.ComponentModel.StringConverter))> _
    <DefaultValue(GetType(Object), Nothing)> _
    Public Property TagVariant() As Object
        Get
            Return m_TagVariant
        End Get
        Set(ByVal value As Object)
            m_TagVariant = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property Windowless() As Boolean
        Get
            ' The getter is fixed at False, and the setter checks the value against False as the
            ' single supported value.
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

    Public Sub PlaySoundFile(ByVal soundFile As String)
        ' The path goes unchanged to APIWrappers.PlayWaveFile, and the control's own state plays
        ' no part.
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

#Region "Public events"
    Public Event Click As Events.VB6ByrefShortEventHandler
    ''' <summary>
    ''' The Boolean Value becomes the VB6 convention, -1 when checked and 0 otherwise. The event is
    ''' then raised by name through the ByRef Short dispatcher, which receives the control, "Click"
    ''' and that value.
    ''' </summary>
    Protected Overrides Sub OnClickEvent()
        Dim clickValue As Short = Functions.IIF(Of Short)(Me.Value, -1, 0)
        DorteTia.VB6Library.Events.VB6ByrefShortEventDispatcher.Raise(Me, "Click", clickValue)
    End Sub

    Public Shadows Event MouseDown As Events.VB6MouseEventHandler
    ''' <summary>
    ''' IgnoreThisEvent is set to the event's name before the base handler runs. The VB6-style
    ''' MouseDown is then raised through VB6SSCheck.DispatchMouseEvent with False as its last
    ''' argument.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    Public Shadows Event MouseMove As Events.VB6MouseEventHandler
    ''' <summary>
    ''' This follows the same order as OnMouseDown: mark "MouseMove" in VB6Utils.IgnoreThisEvent,
    ''' run the base handler, then dispatch through VB6SSCheck.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Public Shadows Event MouseUp As Events.VB6MouseEventHandler
    ''' <summary>
    ''' This follows the same order for "MouseUp": the flag is set before the base call, and the
    ''' dispatch comes after it.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    ''' <summary>
    ''' Nothing in this class raises DblClick. It is declared so code written against the VB6 member
    ''' list still compiles.
    ''' </summary>
    <Obsolete("The DblClick event isn't supported and never fires for this control.")> _
    Public Shadows Event DblClick As Events.VB6ByrefShortEventHandler

    Public Event MouseEnter As VB6ByValMouseEventHandler
    ''' <summary>
    ''' Unlike the button and move overrides, this one sets no IgnoreThisEvent name. It passes True
    ''' as the last argument to VB6SSCheck.DispatchMouseEvent.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    Public Event MouseExit As VB6ByValMouseEventHandler
    ''' <summary>
    ''' The .NET MouseLeave notification is re-raised under the VB6 name "MouseExit", with the same
    ''' True argument used for MouseEnter.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    ' these events are never raised
    <Obsolete("Unsupported event. This event will be never raised.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Event MarqueeCycleBegin As Events.VB6EventHandler

    <Obsolete("Unsupported event. This event will be never raised.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Event MarqueeCycleEnd As Events.VB6EventHandler

    <Obsolete("Unsupported event. This event will be never raised.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Event PictureFrameChanged As Events.VB6EventHandler

#End Region

#Region "Public properties exposed by the replacement control"

    ''' <summary>
    ''' ActiveColors shadows the base member. The getter is fixed at False, and the setter checks
    ''' the value against False.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property ActiveColors() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Alignment() As Constants_AlignTo
        Get
            ' Both directions convert by plain CType between Constants_AlignTo and
            ' VBRUN.AlignmentConstants, so each member keeps its numeric value across the cast.
            Return CType(MyBase.Alignment, Constants_AlignTo)
        End Get
        Set(ByVal value As Constants_AlignTo)
            MyBase.Alignment = CType(value, VBRUN.AlignmentConstants)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property BackStyle() As Constants_BackStyle
        Get
            ' The getter always reports ssOpaque, and the setter checks the value against ssOpaque
            ' as the single supported value.
            Return Constants_BackStyle.ssOpaque
        End Get
        Set(ByVal value As Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, value, Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property CaptionStyle() As Constants_CaptionStyle
        Get
            ' The getter always reports ssStandard, and the setter checks the value against
            ' ssStandard.
            Return Constants_CaptionStyle.ssStandard
        End Get
        Set(ByVal value As Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Overloads Property DataBindings() As VB6DataBindings
        Get
            ' The getter always returns Nothing, and the setter checks the value against Nothing
            ' as the single supported value.
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property Font3D() As Constants_Font3D
        Get
            ' The getter always reports ssNoneFont3D, and the setter checks the value against
            ' ssNoneFont3D.
            Return Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeDelay() As Short
        Get
            ' The Marquee delay, direction and scroll-amount setters all call UnsupportedMember
            ' for any value. Only MarqueeStyle uses CheckSupportedValue, with ssNoneMarquee as its
            ' supported value.
            Return 120
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeDirection() As Constants_MarqueeDirection
        Get
            Return Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property MarqueeStyle() As Constants_MarqueeStyle
        Get
            Return Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' The getter returns the control itself, so code written as control.Object.Member
            ' reaches this control's own members.
            Return Me
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property OptionBtnGraphics() As Drawing.Image
        Get
            ' The getter always returns Nothing, and the setter checks the value against Nothing.
            Return Nothing
        End Get
        Set(ByVal value As Drawing.Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "OptionBtnGraphics")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property OptionBtnMaskColor() As System.Drawing.Color
        Get
            ' The getter shares the base MaskColor with PictureMaskColor, but this setter calls
            ' UnsupportedMember for any value instead of writing that color.
            Return MyBase.MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            VB6Errors.UnsupportedMember(Me, "OptionBtnMaskColor")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property OptionBtnUseMask() As Boolean
        Get
            ' The getter is fixed at False, and the setter checks the value against False as the
            ' single supported value.
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "OptionBtnUseMask")
        End Set
    End Property

#End Region

#Region "Conversion to and from VB6Varint"
    ''' <summary>
    ''' Both widening conversions delegate to the generic VB6Variant helpers typed for VB6SSOption.
    ''' This lets the control be assigned to and from a VB6Variant without an explicit cast.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSOption
        Return VB6Variant.ConvertToType(Of VB6SSOption)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6SSOption) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSOption)(obj)
    End Operator
#End Region

End Class
