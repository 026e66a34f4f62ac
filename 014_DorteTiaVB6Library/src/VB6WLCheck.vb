' A Windows Forms CheckBox subclass that offers the property, event and method set of a classic
' windowless check control and maps each classic value onto the matching .NET property.
' SetControlImage is the shared routine that visual setters and the Enabled, Parent and CheckState
' overrides call to recompute the base Appearance, Image, TextAlign and BackColor from Style,
' Value, Enabled, the three pictures and the alignment settings. Position and size go through
' VB6Utils unit conversions, and most .NET event overrides call the base handler first and then
' raise the matching classic event through a dispatcher helper. Data binding runs through
' OnCheckStateChanged, which marks DataChanged and pushes the value to RealDataSource, while
' BoundValue converts between Boolean values and the three check states.
Option Strict On
Option Explicit On

<System.ComponentModel.ToolboxItem(False)> _
<VB6Object("MSWLess.WLCheck", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", DefaultMember:="Value")> _
<System.ComponentModel.DefaultEvent("Click")> _
Public Class VB6WLCheck
    Inherits System.Windows.Forms.CheckBox
    Implements IVB6Control
    Implements IVB6BoundControl
    Implements IClassicDragDrop

#Region "Fields"
    ''' <summary>
    ''' Shared default for MaskColor; ShouldSerializeMaskColor and SetMaskColor both compare against
    ''' it, so a mask equal to this value is never serialized and never applied.
    ''' </summary>
    Private Shared Transparent_Color As Color = Color.FromArgb(&HC0C0C0)

#End Region

#Region "VB6-compatible Methods and Properties"

    '+Properties
    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            ' Only forwards to the base Name; the Shadows declaration exists so the member can
            ' carry the IVB6Control implementation.
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' Computed by the helper on every read; the control keeps no index field of its own.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            ' The container is not stored here: reads ask the helper and writes hand the move to
            ' VB6Utils.ChangeContainer.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Shadows Property Parent() As Object Implements IVB6Control.Parent
        Get
            ' Shadows the base Parent with an Object-typed, read-only version resolved by the
            ' helper.
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.CheckBox
        Get
            ' Returns the instance typed as CheckBox, so callers reach the base members that this
            ' class hides with Shadows (Appearance, TextAlign, Left, Width and so on).
            Return Me
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Alignment() As MSWLess.AlignmentConstants
        Get
            ' Only CheckAlign = MiddleRight reads as right; every other CheckAlign value,
            ' including TopRight or BottomRight set through NetObject, reads as left.
            If CheckAlign = Drawing.ContentAlignment.MiddleRight Then Return MSWLess.AlignmentConstants.wlRight
            Return MSWLess.AlignmentConstants.wlLeft
        End Get
        Set(ByVal value As MSWLess.AlignmentConstants)
            ' Left and right become the vertically centred MiddleLeft and MiddleRight; for any
            ' other value the error helper is called and CheckAlign keeps its previous value.
            Select Case value
                Case MSWLess.AlignmentConstants.wlLeft
                    Me.CheckAlign = Drawing.ContentAlignment.MiddleLeft

                Case MSWLess.AlignmentConstants.wlRight
                    Me.CheckAlign = Drawing.ContentAlignment.MiddleRight

                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select

            ' Refresh is needed because, in standard style without UseTextAlignment, the text
            ' alignment SetControlImage picks depends on Alignment.
            SetControlImage()
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Appearance() As MSWLess.AppearanceConstants
        Get
            ' Only FlatStyle.Flat counts as flat; Popup and System read back as 3D.
            If FlatStyle = FlatStyle.Flat Then Return MSWLess.AppearanceConstants.wlFlat
            Return MSWLess.AppearanceConstants.wl3D
        End Get
        Set(ByVal value As MSWLess.AppearanceConstants)
            ' wl3D maps to FlatStyle.Standard, so a Popup or System style set through NetObject is
            ' replaced the next time this setter runs.
            Select Case value
                Case MSWLess.AppearanceConstants.wlFlat
                    FlatStyle = FlatStyle.Flat

                Case MSWLess.AppearanceConstants.wl3D
                    FlatStyle = FlatStyle.Standard

                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    '+Events
    Public Shadows Event OLEStartDrag As Events.VB6OLEStartDragEventHandler
    Public Shadows Event OLECompleteDrag As Events.VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragOver As Events.VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As Events.VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLEDragDrop As Events.VB6OLEDragDropEventHandler
    Public Shadows Event OLESetData As Events.VB6OLESetDataEventHandler

#Region "Picture-related Properties"

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(GetType(Image), Nothing), _
     System.ComponentModel.Localizable(True), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray1)> _
     Public Property Picture() As System.Drawing.Image
        Get
            ' Picture is held apart from the base Image property; SetControlImage clears Image in
            ' standard style, so Picture is drawn only when Style is wlGraphical.
            Return m_Picture
        End Get
        Set(ByVal value As System.Drawing.Image)
            m_Picture = value
            SetControlImage()
        End Set
    End Property
    Private m_Picture As Image = Nothing

    <System.ComponentModel.DefaultValue(GetType(MSWLess.StyleConstants), "0"), _
     System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.All), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.Category("Appearance")> _
    Public Property Style() As MSWLess.StyleConstants
        Get
            ' Returns the stored field; the base Appearance that actually changes the look is
            ' derived from it in SetControlImage.
            Return m_Style
        End Get
        Set(ByVal value As MSWLess.StyleConstants)
            Select Case value
                ' Only the two known styles are stored and trigger a refresh; any other value goes
                ' to the error helper and leaves m_Style and the display unchanged.
                Case MSWLess.StyleConstants.wlStandard, MSWLess.StyleConstants.wlGraphical
                    m_Style = value
                    SetControlImage()

                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
    Private m_Style As MSWLess.StyleConstants = MSWLess.StyleConstants.wlStandard

    <System.ComponentModel.DefaultValue(GetType(Image), Nothing), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.Category("Appearance"), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray1)> _
    Public Property DownPicture() As System.Drawing.Image
        Get
            ' DownPicture is shown in graphical style only while Value is wlChecked, the control
            ' is enabled or has no DisabledPicture, and DownPicture is not Nothing.
            Return m_DownPicture
        End Get
        Set(ByVal value As System.Drawing.Image)
            m_DownPicture = value
            SetControlImage()
        End Set
    End Property
    Private m_DownPicture As Image

    <System.ComponentModel.DefaultValue(GetType(Image), Nothing), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.Category("Appearance"), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray1)> _
    Public Property DisabledPicture() As System.Drawing.Image
        Get
            ' When the control is disabled, DisabledPicture takes precedence over both DownPicture
            ' and Picture.
            Return m_DisabledPicture
        End Get
        Set(ByVal value As System.Drawing.Image)
            m_DisabledPicture = value
            SetControlImage()
        End Set
    End Property
    Private m_DisabledPicture As Image

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Value() As MSWLess.CheckValueConstants
        Get
            ' CheckState has exactly three members and each maps to one classic value, so every
            ' branch returns.
            Select Case CheckState
                Case Windows.Forms.CheckState.Unchecked
                    Return MSWLess.CheckValueConstants.wlUnchecked

                Case Windows.Forms.CheckState.Checked
                    Return MSWLess.CheckValueConstants.wlChecked

                Case Windows.Forms.CheckState.Indeterminate
                    Return MSWLess.CheckValueConstants.wlGrayed

            End Select
        End Get

        Set(ByVal value As MSWLess.CheckValueConstants)
            ' Assigning CheckState makes the base class call OnCheckStateChanged when the state
            ' really changes, so setting Value from code also raises Click and updates the data
            ' source.
            Select Case value
                Case MSWLess.CheckValueConstants.wlUnchecked
                    CheckState = Windows.Forms.CheckState.Unchecked

                Case MSWLess.CheckValueConstants.wlChecked
                    CheckState = Windows.Forms.CheckState.Checked

                Case MSWLess.CheckValueConstants.wlGrayed
                    CheckState = Windows.Forms.CheckState.Indeterminate

                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select

            ' Runs even when the new value equals the old one, in which case OnCheckStateChanged
            ' is not reached and this is the only refresh.
            SetControlImage()
        End Set
    End Property
    ''' <summary>
    ''' Recomputes the whole look from current state each time it runs, so callers only need to
    ''' change their own field and call it. BackColor must be captured before MyBase.Appearance is
    ''' assigned, because the value written back at the end is the one read here (possibly
    ''' lightened).
    ''' </summary>
    Private Sub SetControlImage()
        Dim newBackColor As Color = BackColor

        ' Standard style draws the normal check box; Image is cleared so none of the three
        ' pictures appears.
        If Style = MSWLess.StyleConstants.wlStandard Then
            MyBase.Appearance = Windows.Forms.Appearance.Normal
            Image = Nothing

            ' With UseTextAlignment the stored TextAlign wins; otherwise the text alignment is
            ' derived from Alignment, e.g. Alignment = wlRight gives MiddleRight.
            If Me.UseTextAlignment Then
                MyBase.TextAlign = Me.TextAlign

            Else
                If Alignment <> MSWLess.AlignmentConstants.wlRight Then
                    MyBase.TextAlign = Drawing.ContentAlignment.MiddleLeft
                Else
                    MyBase.TextAlign = Drawing.ContentAlignment.MiddleRight
                End If
            End If

        Else
            ' Graphical style draws a push button with the chosen picture centred on it.
            MyBase.Appearance = Windows.Forms.Appearance.Button
            Me.ImageAlign = Drawing.ContentAlignment.MiddleCenter

            ' Precedence: DisabledPicture when disabled, then DownPicture when checked, then
            ' Picture, which may itself be Nothing and leave the button without an image. A grayed
            ' value is not wlChecked, so it never selects DownPicture.
            If Not Enabled AndAlso DisabledPicture IsNot Nothing Then
                Image = DisabledPicture

            ElseIf Value = MSWLess.CheckValueConstants.wlChecked AndAlso DownPicture IsNot Nothing Then
                Image = DownPicture

            Else
                Image = Picture
            End If

            If Me.UseTextAlignment Then
                MyBase.TextAlign = Me.TextAlign

            Else
                ' Text moves to BottomCenter when an image is present so that it sits below the
                ' centred picture; without an image it is centred.
                If Image IsNot Nothing Then
                    MyBase.TextAlign = Drawing.ContentAlignment.BottomCenter
                Else
                    MyBase.TextAlign = Drawing.ContentAlignment.MiddleCenter
                End If
            End If

            'Hack: In Windows XP's classic style appearance, VB6 uses a slightly lighter background color
            'if the control is enabled and checked. But .NET won't brighten backcolors that are already light.
            If Enabled AndAlso Checked Then
                ' Each channel moves halfway toward 255 using integer division, e.g. R = 240 gives
                ' 240 + (15 \ 2) = 247 and R = 100 gives 100 + 77 = 177. Alpha is forced to 255.
                ' Checked is True for both Checked and Indeterminate, so a grayed button is
                ' lightened too.
                newBackColor = Drawing.Color.FromArgb( _
                    255, _
                    Math.Min(255, newBackColor.R + (255 - newBackColor.R) \ 2), _
                    Math.Min(255, newBackColor.G + (255 - newBackColor.G) \ 2), _
                    Math.Min(255, newBackColor.B + (255 - newBackColor.B) \ 2))
            End If
        End If

        'This procedure changes the appearance of this control, but changing the Appearance resets the
        'BackColor in the .NET control so we need to keep the original value of BackColor and reset
        'it after the change:
        MyBase.BackColor = newBackColor

    End Sub
    ''' <summary>
    ''' The base runs first so that Enabled already holds the new value when SetControlImage selects
    ''' between DisabledPicture and the other pictures.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        SetControlImage()
    End Sub
#End Region

    <System.ComponentModel.DefaultValue(Drawing.ContentAlignment.MiddleLeft), _
     System.ComponentModel.Category("Appearance")> _
    Public Shadows Property TextAlign() As Drawing.ContentAlignment
        Get
            ' Shadows the base TextAlign: the stored value reaches the base property only through
            ' SetControlImage, and only while UseTextAlignment is True.
            Return m_TextAlign
        End Get
        Set(ByVal value As Drawing.ContentAlignment)
            ' Storing alone has no visible effect unless UseTextAlignment is True, because
            ' SetControlImage otherwise derives the alignment from Alignment or Style.
            m_TextAlign = value
            SetControlImage()
        End Set
    End Property
    ''' <summary>
    ''' Default matches the DefaultValue attribute above, so the designer skips serializing an
    ''' unchanged value.
    ''' </summary>
    Private m_TextAlign As System.Drawing.ContentAlignment = Drawing.ContentAlignment.MiddleLeft

    <System.ComponentModel.DefaultValue(False), _
      System.ComponentModel.Category("Appearance"), _
      System.ComponentModel.Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior")> _
     Public Property UseTextAlignment() As Boolean
        Get
            Return m_UseTextAlignment
        End Get
        Set(ByVal value As Boolean)
            ' Switching this flag decides whether SetControlImage copies m_TextAlign to the base
            ' or derives the alignment itself.
            m_UseTextAlignment = value
            SetControlImage()
        End Set
    End Property
    Private m_UseTextAlignment As Boolean

    ''' <summary>
    ''' Each of the two assignments calls SetControlImage, so the control is refreshed twice. With
    ''' force omitted (True) the alignment takes effect at once; with force False it is only stored
    ''' and the derived alignment stays in use.
    ''' </summary>
    Public Sub SetTextAlignment(ByVal align As System.Drawing.ContentAlignment, Optional ByVal force As Boolean = True)
        Me.TextAlign = align
        Me.UseTextAlignment = force
    End Sub

    '+Methods
    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        'Ensures that the colors are set properly after container is set:
        MyBase.OnParentChanged(e)
        ' The base runs first, so SetControlImage sees the control already attached to its new
        ' parent.
        SetControlImage()
    End Sub


    <System.ComponentModel.Description("True if a dotted rectangle should be displayed when the control has the input focus"), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.DefaultValue(False)> _
     Public Property DisplayFocusCues() As Boolean
        Get
            ' Read by the ShowFocusCues override below; the setter does not request a repaint, so
            ' the change appears on the next paint.
            Return m_DisplayFocusCues
        End Get
        Set(ByVal value As Boolean)
            m_DisplayFocusCues = value
        End Set
    End Property
    ''' <summary>
    ''' Initial value is read from VB6Config when the instance is created; later changes to the
    ''' config value do not affect existing controls.
    ''' </summary>
    Private m_DisplayFocusCues As Boolean = VB6Config.DisplayFocusCues
    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' Overriding ShowFocusCues makes the base painting follow DisplayFocusCues rather than
            ' the system keyboard-cue state.
            Return DisplayFocusCues
        End Get
    End Property

#Region "BitMap-related Properties"
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Localizable(True)> _
     Public Property MaskColor() As Color
        Get
            ' Returns the stored mask; the image that the mask affects is BackgroundImage, not
            ' Picture or Image.
            Return m_MaskColor
        End Get
        Set(ByVal value As Color)
            m_MaskColor = value
            SetMaskColor()
        End Set
    End Property
    Private m_MaskColor As Color = Transparent_Color
    <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
     Public Function ShouldSerializeMaskColor() As Boolean
        ' The designer writes MaskColor only when it differs from the shared default, which stands
        ' in for a DefaultValue attribute on a Color property.
        Return Not m_MaskColor.Equals(Transparent_Color)
    End Function

    <System.ComponentModel.DefaultValue(False), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Localizable(True)> _
     Public Property UseMaskColor() As Boolean
        Get
            Return m_UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            ' Setting the flag to True runs SetMaskColor immediately; setting it to False runs it
            ' too but does nothing, so an earlier transparent copy stays in BackgroundImage.
            m_UseMaskColor = value
            SetMaskColor()
        End Set
    End Property
    Private m_UseMaskColor As Boolean
    Private Sub SetMaskColor()
        ' Acts only when UseMaskColor is True, the mask differs from the shared default, and a
        ' BackgroundImage exists; otherwise nothing changes.
        If UseMaskColor Then
            If Not MaskColor.Equals(Transparent_Color) AndAlso Not (Me.BackgroundImage Is Nothing) Then
                ' Works on a new Bitmap copy and then replaces BackgroundImage, so each call
                ' applies the mask to whatever image is currently there.
                Dim bmp As New Drawing.Bitmap(Me.BackgroundImage)
                bmp.MakeTransparent(MaskColor)
                Me.BackgroundImage = bmp
            End If
        End If
    End Sub
#End Region

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Caption() As String
        Get
            ' Caption and Text share the same storage; the setter passes the value through
            ' VB6Utils.SetCaption before storing it.
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = VB6Utils.SetCaption(value)
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Object), _
      System.Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), _
     System.ComponentModel.BrowsableAttribute(False), _
     System.ComponentModel.DesignerSerializationVisibilityAttribute( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Shadows Property [Object]() As Object
        Get
            ' Returns the control itself, as the Obsolete message states.
            Return Me
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.DefaultValue(False), _
     System.ComponentModel.Localizable(True)> _
    Public Shadows Property RightToLeft() As Boolean
        Get
            ' Exposes right-to-left as a Boolean and leaves the mapping to the base RightToLeft
            ' enum to the helpers.
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

#Region "OLE DragDrop-related Methods, Properties, and Events"
    'These properties and methods are not supported by Windows Forms 2.0; here they are implemented for backward compatibility

    '-Methods:
    Public Sub OLEDrag()
        ' Starts an OLE drag with no data object supplied here.
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    '-Properties:
    <System.ComponentModel.DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), _
     System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, without which the .NET drag
            ' events below would never reach this control.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    '-Events:
    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        ' Each drag override calls the base first, so handlers attached to the .NET events run
        ' before the classic OLE events are dispatched.
        MyBase.OnDragEnter(drgevent)
        ProcessDragOver(drgevent, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(drgevent)
        ProcessDragOver(drgevent, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so one is built with no data, key state 0, point
        ' (0, 0) and All as both allowed and current effect, letting leave share the same dispatch
        ' path as enter and over.
        Dim dragEvent As New Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(dragEvent, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(drgevent)
        ProcessDragDrop(drgevent)
    End Sub

    Private Sub ProcessDragOver(ByVal drgevent As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)

        ' The state argument tells the dispatcher whether this is enter, over or leave.
        VB6Utils.DispatchOLEDragOverEvent(Me, drgevent, state)
    End Sub


    Private Sub ProcessDragDrop(ByVal drgevent As System.Windows.Forms.DragEventArgs)

        ' Dispatches the drop with the unmodified .NET event arguments.
        VB6Utils.DispatchOLEDragDropEvent(Me, drgevent)
    End Sub
#End Region

#Region "Manual DragDrop-related Methods, Properties, and Events"

    '-Methods:
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        ' With no argument the call begins a manual drag.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    '-Properties:
    <System.ComponentModel.DefaultValue(GetType(System.Drawing.Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0), _
     System.ComponentModel.Category("DragDrop")> _
    Public Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            ' Only stores the bitmap; this class never reads it, and the value is exposed through
            ' IClassicDragDrop.
            Return m_DragIcon
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As Drawing.Bitmap = Nothing

    <System.ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0"), _
     System.ComponentModel.Category("DragDrop")> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' The setter never assigns m_DragMode itself; it hands the field, the new value and
            ' Control_MouseMoveDD to the helper.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    '-Events:
    Public Shadows Event DragDrop As Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' Mouse-move handler given to SetDragMode; it forwards each move to the automatic drag check.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Move implementation"
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            ' Shadows the pixel-based Left with a Single in the classic scale; the False flag
            ' marks a position, while Width and Height pass True.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            ' Top and Height pass a second flag to the Y conversions, which is always False in
            ' this class.
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            ' The setter converts back to pixels, so a value read and then written may be rounded
            ' by the two conversions.
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    Public Shadows Sub Move(ByVal left As Single, _
        Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, _
        Optional ByVal height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument, so passing that exact value explicitly also
        ' keeps the current setting. The current values come from the shadowed properties, already
        ' in classic units, and are converted back below.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        ' One SetBounds call moves and resizes together, so layout events fire once rather than
        ' four times.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Position defaults to 0; its meaning is left to VB6Utils.ZOrder.
        VB6Utils.ZOrder(Me, position)
    End Sub
#End Region

#Region "Font Implementation"

#Region "font name"
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' Returns early on an equal name so that no new Font object is created when nothing
            ' changes.
            If value = Me.FontName Then Exit Property
            ' A Font is immutable, so any change builds a new one keeping the current size and
            ' style.
            MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property
#End Region

#Region "font size"
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            ' Same early exit as FontName; a different size builds a new Font with the current
            ' name and style.
            If value = Me.FontSize Then Exit Property
            MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property
#End Region

#Region "font style"
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontBold() As Boolean
        Get
            ' Reads come straight from the current Font, while all four style setters go through
            ' VB6Utils.SetVB6FontStyle with the matching FontStyle flag.
            Return Me.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontItalic() As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontStrikethru() As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

#End Region

#End Region

#Region "Validate Implementation"
    Public Shadows Event Validate As Events.VB6CancelEventHandler
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        ' The base Validating handlers run first, then the same CancelEventArgs instance is passed
        ' on to the classic Validate dispatch.
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Events with fixed arguments"
    Public Shadows Event Click As Events.VB6EventHandler
    Protected Overrides Sub OnCheckStateChanged(ByVal e As System.EventArgs)
        ' Reached for user clicks, keyboard toggles and code that changes Value or CheckState, so
        ' the classic Click fires for all of them and not only for mouse clicks.
        MyBase.OnCheckStateChanged(e)

        ' Every state change marks the bound value dirty; nothing in this class clears the flag
        ' again.
        DataChanged = True
        ' Refresh comes before raising Click, so handlers see DownPicture and the lightened back
        ' color already applied.
        SetControlImage()

        ' Raise VB6 Click event
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "Click")

        ' Update real data source (only data-aware controls)
        If Not RealDataSource Is Nothing Then RealDataSource.UpdateDataSource(Me)

    End Sub

    Public Shadows Event DblClick As Events.VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' Raised by name through the dispatcher after the base handler, like the other
        ' fixed-argument events here.
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The mouse events pass the original MouseEventArgs plus the event name, leaving the
        ' conversion of buttons and coordinates to the helper.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As Events.VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    'KeyDown and KeyUp events
    Public Shadows Event KeyDown As Events.VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Key events pass the name and the .NET arguments to one shared helper after the base
        ' handler runs.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Shadows Event KeyUp As Events.VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Shadows Event KeyPress As Events.VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' KeyPress has its own helper because its arguments carry a character instead of a key
        ' code.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Shadows Sub SetFocus()
        ' The Boolean returned by Focus is discarded, so callers get no sign of whether focus was
        ' taken.
        Me.Focus()
    End Sub

    Public Shadows Event GotFocus As Events.VB6EventHandler
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' Raised after the base handler, so .NET GotFocus subscribers run first.
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As Events.VB6EventHandler
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        DorteTia.VB6Library.Events.VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub
#End Region

#Region "MousePointer and MouseIcon Implementation"
    <System.ComponentModel.DefaultValue(GetType(MSWLess.MousePointerConstants), "0"), _
     System.ComponentModel.Browsable(False)> _
     Public Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSWLess.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer and the current icon before the field is
            ' updated.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault

    <System.ComponentModel.DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray1), _
     System.ComponentModel.Browsable(False)> _
     Public Property MouseIcon() As Drawing.Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Drawing.Icon)
            ' The mirror of MousePointer: the current pointer is combined with the new icon before
            ' the field is stored.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As Drawing.Icon
#End Region

#Region "Tooltip Text Implementation"
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String
        Get
            ' The tooltip text lives in the helper rather than in a field of this control.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

#End Region

#End Region

#Region "Data and Bound Events and properties"

#Region "Public Properties"
    <System.ComponentModel.Browsable(False), _
     System.Obsolete("The DataBindings property isn't supported and always returns Nothing."), _
     VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Always Nothing, matching the Obsolete message.
            Return Nothing
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            ' Set to True by OnCheckStateChanged; callers or binding code must reset it
            ' themselves.
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property
    Private m_DataChanged As Boolean = False

    <System.ComponentModel.Category("Data"), _
     System.ComponentModel.DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            ' The incoming string is normalised by FixNullString0 before it is stored, and
            ' SetDataField then applies the new field name.
            m_DataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private m_DataField As String = ""

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily on first read, so the getter never returns Nothing, even right after
            ' Nothing has been assigned.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat()
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property
    Private m_DataFormat As VB6StdDataFormat

    <System.ComponentModel.Category("Data"), _
     System.ComponentModel.DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = VB6Support.FixNullString0(value)
            ' DataMember and DataSource setters both re-resolve m_RealDataSource from the current
            ' pair, so assigning both triggers two resolutions and the later one wins.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private m_DataMember As String = ""

    <System.ComponentModel.Category("Data"), _
     System.ComponentModel.DefaultValue(GetType(Object), Nothing), _
     System.ComponentModel.TypeConverter(GetType(DataSourceConverter)), _
     System.ComponentModel.Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Shadows Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            ' Stored as given; the resolved source that OnCheckStateChanged actually updates is
            ' m_RealDataSource.
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private m_DataSource As Object = Nothing

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DefaultValue("")> _
    Public Property DataFormatValues() As String
        Get
            Return m_DataFormatValues
        End Get
        Set(ByVal value As String)
            ' Stores whatever the helper returns, which is not necessarily the string passed in.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    Private m_DataFormatValues As String = ""

#End Region

#Region "IVB6BoundControl Interface"

    Private m_RealDataSource As IVB6DataSource = Nothing

    ''' <summary>
    ''' Private, so it is reachable only through the IVB6BoundControl interface; OnCheckStateChanged
    ''' reads it to push changes.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            m_RealDataSource = Value
        End Set
    End Property

    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            ' Checked maps to True and Unchecked to False; grayed falls through and yields
            ' Nothing.
            Select Case Me.Value
                Case MSWLess.CheckValueConstants.wlChecked : Return True
                Case MSWLess.CheckValueConstants.wlUnchecked : Return False
            End Select
            Return Nothing
        End Get

        Set(ByVal value As Object)
            ' True.Equals matches only a boxed Boolean True, so values such as integer 1, the
            ' string "True", Nothing or DBNull all fall through. Because setting Value raises
            ' OnCheckStateChanged, an assignment here that changes the state also sets DataChanged
            ' and calls UpdateDataSource.
            If True.Equals(value) Then
                Me.Value = MSWLess.CheckValueConstants.wlChecked

            ElseIf False.Equals(value) Then
                Me.Value = MSWLess.CheckValueConstants.wlUnchecked

            Else
                ' Any value that is not a Boolean, e.g. Nothing or -1, shows as the grayed state.
                Me.Value = MSWLess.CheckValueConstants.wlGrayed
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Help Implementation and window procedure"
    <System.ComponentModel.Category("Help"), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.DefaultValue(0)> _
    Public Property HelpContextID() As Integer
        Get
            ' HelpContextID and WhatsThisHelpID are only stored here and are read by ShowWhatsThis
            ' and OnHelpRequested.
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <System.ComponentModel.Category("Help"), _
     System.ComponentModel.Localizable(True), _
     System.ComponentModel.DefaultValue(0)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    Public Sub ShowWhatsThis()
        ' Passes the application help file, this window handle and both IDs; reading Handle
        ' creates the window if it does not yet exist.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' The base handler, and with it any .NET HelpRequested subscribers, runs only when the
        ' classic help could not be shown.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(hlpevent)
        End If
    End Sub

#End Region

    ' Conversion operators allow handle conversions between VB6Variant
    ' and the control's class (useful when communicating with intrinsic
    ' objects that return Variants when used)

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WLCheck
        ' Declared Widening, so a VB6Variant converts to this control implicitly even under Option
        ' Strict On; the conversion itself is delegated to ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6WLCheck)(var)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6WLCheck) As VB6Variant
        ' The reverse conversion wraps the control in a VB6Variant through ConvertFromType.
        Return VB6Variant.ConvertFromType(obj)
    End Operator

End Class
