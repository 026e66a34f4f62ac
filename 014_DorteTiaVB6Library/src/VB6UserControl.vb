' Reproduces the VB6 UserControl object on a Windows Forms UserControl, with VB6-style properties,
' events, coordinate scaling and immediate drawing (Cls, Line, Circle, PSet, Print, PaintPicture).
' Coordinates in the current ScaleMode go to pixels through ToPixelsX/ToPixelsY and come back
' through FromPixelsX/FromPixelsY, which use RatioX/RatioY, ScaleLeft/ScaleTop and, vertically,
' the main menu height. Drawing methods take a Graphics from AllocateGraphics and return it
' through ReleaseGraphics, which disposes it or, while AutoRedraw or a Paint-time double buffer is
' active, invalidates instead. Most VB6 events are raised through dispatchers right after
' SetEventSourceType. ObjectIsInitializing, set by the constructor and BeginInit and cleared in
' EndInit, holds back side effects until EndInit applies them.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Text.RegularExpressions

Imports DorteTia.VB6Library.Events


''' <summary>
''' Provides the same basic functionalities provided by the UserControl object in VB6.
''' </summary>
<VB6Object("VB.UserControl", InheritedMembers:="CausesValidation|Controls|Enabled|Font|Refresh|TabIndex|TabStop|Tag",
    TranslateProperties:="Controls=Controls6,Size=Size6",
    IgnoreMembers:="AccessKeys|Alignable|CanGetFocus|ControlContainer|DataBindingBehavior|DataSourceBehavior|" & _
                   "DefaultCancel|EditAtDesignTime|EventsFrozen|ForwardFocus|HitBehavior|Hyperlink|Negotiate|" & _
                   "PropertyPages|ToolboxBitmap|Windowless")>
<ToolboxItem(False)>
<DefaultEvent("Click")>
Partial Public Class VB6UserControl

    Inherits UserControl
    Implements IVB6Control,
               IVB6ControlContainer,
               IVB6ComponentContainer,
               IVB6HasChildControls,
               ISupportInitialize,
               IVB6UserControl,
               IClassicDragDrop

    Private HasBeenDisposed As Boolean

#Region "Raising Initialize events"

    ''' <summary>
    ''' Guards FireInitializeEvent so the UserControl_Initialize_VB6 hook runs at most once per
    ''' instance.
    ''' </summary>
    Private InitializeEventHasBeenFired As Boolean

    Private m_ObjectIsInitializing As Boolean
    ''' <summary>
    ''' Data-bound children registered with this container; EndInit resolves the real data source of
    ''' each entry once initialization is over.
    ''' </summary>
    Private m_BoundControls As List(Of IVB6BoundControl) = New List(Of IVB6BoundControl)

#End Region

#Region "Resize Operation"

    ''' <summary>
    ''' Factors last passed to ScaleControl by Windows Forms auto-scaling; they stay at 1 when
    ''' AutoScaleMode is None, because ScaleControl then returns before recording anything.
    ''' </summary>
    Private m_AutoScaleFactorHeight As Single = 1
    Private m_AutoScaleFactorWidth As Single = 1

#End Region

    ''' <summary>
    ''' Visibility last seen by OnVisibleChanged, starting False, so Show and Hide are raised only
    ''' when the base visibility really changes.
    ''' </summary>
    Private m_Visible As Boolean = False
    Private m_Components6 As List(Of Component) = New List(Of Component)
    ''' <summary>
    ''' Cached list returned through VB6Utils.GetTransparentControls; ControlAdded_Handler sets it
    ''' to Nothing when a VB6Image or VB6Label joins or leaves, so the next read can rebuild it.
    ''' </summary>
    Private m_TransparentControls As List(Of IVB6TransparentControl)
    ''' <summary>
    ''' Built on the first read of LightweightControls and kept until something assigns a new value.
    ''' </summary>
    Private m_LightweightControls As List(Of VB6LightweightControl)
    ''' <summary>
    ''' Declared WithEvents so AmbientProps_AmbientChanged can turn the ambient object's change
    ''' notification into this control's AmbientChanged event.
    ''' </summary>
    Private WithEvents AmbientProps As VB6AmbientProperties
    ''' <summary>
    ''' Message number that ends the period during which WndProc drops every incoming message; 0
    ''' means no message is being dropped.
    ''' </summary>
    Public IgnoreUntilThisMsg As Integer
    ''' <summary>
    ''' Set the first time WndProc sees message 296 while Alt is the only modifier held; as long as
    ''' it stays True that check is skipped entirely.
    ''' </summary>
    Public AltKeyHasBeenProcessed As Boolean
    ''' <summary>
    ''' Transient buffer that exists only while the Paint event runs on a double-buffered control;
    ''' OnPaint renders it to the screen and disposes it in its Finally block.
    ''' </summary>
    Private DoubleBufferContext As BufferedGraphicsContext
    Private DoubleBufferGraphics As BufferedGraphics
    Private DoubleBufferRect As Rectangle
    ''' <summary>
    ''' True only while a Paint handler runs with DoubleBuffered on; ClearGraphics then draws into
    ''' the double buffer and ReleaseGraphics keeps the Graphics alive instead of disposing it.
    ''' </summary>
    Private UseDoubleBufferGraphics As Boolean
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    Private m_BackColor As Color = SystemColors.ButtonFace
    Private m_BackStyle As VB6BackStyleConstants = VB6BackStyleConstants.Opaque
    Private backStyle_SaveBackColor As Color
    Private m_InvisibleAtRuntime As Boolean = False
    ''' <summary>
    ''' Names reported through PropertyChanged; each name is a single dictionary key no matter how
    ''' many times it is reported.
    ''' </summary>
    Private changedProperties As StringDictionary(Of Boolean) = New StringDictionary(Of Boolean)
    ''' <summary>
    ''' Data member names reported through DataMemberChanged, kept the same way as
    ''' changedProperties.
    ''' </summary>
    Private changedMembers As StringDictionary(Of Boolean) = New StringDictionary(Of Boolean)
    Private m_AccessKeys As String = ""
    Private m_KeyPreview As Boolean = False
    ''' <summary>
    ''' Children whose KeyPress, KeyDown and KeyUp events are wired to this control's handlers;
    ''' RegisterKeyboardEvents checks this list first so no child is subscribed twice or
    ''' unsubscribed when it never was.
    ''' </summary>
    Private registeredControls As List(Of Control) = New List(Of Control)
    ''' <summary>
    ''' Stored AcceptButton; the setter also compares the parent's current AcceptButton with it to
    ''' tell whether the parent's button came from this control.
    ''' </summary>
    Private m_AcceptButton As IButtonControl
    Private m_CancelButton As IButtonControl
    Private m_DesignTimeResize As Boolean
    ''' <summary>
    ''' Scale units per pixel on each axis; they start at twips per pixel to match the default
    ''' vbTwips ScaleMode and are recomputed by SetUserScaleMode or the ScaleWidth/ScaleHeight
    ''' setters.
    ''' </summary>
    Private RatioX As Single = SupportMethods.TwipsPerPixelX()
    Private RatioY As Single = SupportMethods.TwipsPerPixelY()
    Private m_ScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips
    Private m_ScaleLeft As Single = 0
    Private m_ScaleTop As Single = 0
    ''' <summary>
    ''' ScaleWidth and ScaleHeight last assigned; OnResize reapplies them while initializing in
    ''' vbUser mode so a user scale survives size changes made during initialization.
    ''' </summary>
    Private SaveScaleWidth As Single
    Private SaveScaleHeight As Single
    Private m_AutoRedraw As Boolean
    ''' <summary>
    ''' Persistent drawing surface: while AutoRedrawGraphics exists, OnPaint renders it,
    ''' ClearGraphics can restore from it, and OnResize grows it while copying its old content.
    ''' </summary>
    Protected AutoRedrawContext As BufferedGraphicsContext
    Protected AutoRedrawGraphics As BufferedGraphics
    Protected AutoRedrawRect As Rectangle
    Private m_BackgroundImageLayout As ImageLayout = ImageLayout.None
    ''' <summary>
    ''' Current drawing position in scale units; Line and Circle move it to the point they end on,
    ''' Print advances it as text is drawn, and Cls resets it.
    ''' </summary>
    Private m_CurrentX As Single
    Private m_CurrentY As Single
    Private m_DrawStyle As VBRUN.DrawStyleConstants = VBRUN.DrawStyleConstants.vbSolid
    Private m_DrawWidth As Short = 1
    Private m_FillColor As Color = Color.Black
    Private m_FillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
    ''' <summary>
    ''' Nothing means the control's Font is used; the PrintFont setter never stores the control's
    ''' own Font instance here.
    ''' </summary>
    Private m_PrintFont As Font
    ''' <summary>
    ''' Color used by Print and as the default color of Line and Circle; the ForeColor override
    ''' keeps it here and does not pass it to the base control.
    ''' </summary>
    Private m_ForeColor As Color = MyBase.ForeColor
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    Private m_MouseIcon As Icon
    ''' <summary>
    ''' One-shot switch: when set, the next OnPaint returns right after the base call and clears it,
    ''' so that paint neither raises Paint nor redraws the picture or buffer.
    ''' </summary>
    Public IgnoreNextPaintEvent As Boolean
    ''' <summary>
    ''' True while the Paint handler runs, so RefreshMe and InvalidateMe called by drawing methods
    ''' inside the handler don't request a repaint from within a repaint.
    ''' </summary>
    Private IgnoreInvalidate As Boolean
    ''' <summary>
    ''' Set by OnPaint after raising Paint; the Picture setter clears it beforehand and reads it
    ''' afterwards to learn whether ClearGraphics already led to a paint.
    ''' </summary>
    Private PaintEventFired As Boolean
    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer
    Private m_DrawMode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbCopyPen
    ''' <summary>
    ''' Graphics that owns the device context lent out through hDC; it stays allocated with m_hDC
    ''' until ReleaseHdc hands both back.
    ''' </summary>
    Private m_hDCGraphics As Graphics
    ''' <summary>
    ''' Handle of the lent device context, 0 when none is out; RenderAutoRedrawGraphics and Point
    ''' release and reacquire it around their own GDI+ work, so the value can change while lent.
    ''' </summary>
    Private m_hDC As Integer = 0
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    Private m_DragIcon As Bitmap = Nothing
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
    ''' <summary>
    ''' Running counter appended to the names GenerateChildrenAccessibleName builds; nothing here
    ''' resets it, so numbers keep rising within one instance.
    ''' </summary>
    Friend AccessibleNameIndex As Integer = 0
    ''' <summary>
    ''' Line-break characters; PrintString looks for them in the token after a text run to decide
    ''' whether CurrentX should advance.
    ''' </summary>
    Private Shared crlfArr As Char() = {ControlChars.Cr, ControlChars.Lf}

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As UserControl
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' AmbientProps is created before InitializeComponent so it already exists for code reached
    ''' from there, and ObjectIsInitializing is raised around it so setters such as KeyPreview,
    ''' BackColor and the scale properties skip their runtime side effects until initialization
    ''' ends.
    ''' </summary>
    Public Sub New()
        ' The base layout starts at None; RenderPicture later derives the real base layout from
        ' the VB6-side BackgroundImageLayout and the picture type.
        MyBase.BackgroundImageLayout = ImageLayout.None
        AmbientProps = New VB6AmbientProperties(Me)
        ObjectIsInitializing = True
        InitializeComponent()
        ObjectIsInitializing = False
    End Sub

    ''' <summary>
    ''' Runs the base load handling first, then builds accessible names, then fires the one-time
    ''' Initialize hook, and only after that hands the control to VB6Utils.InitializeBoundControls.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        GenerateAccessibleName()
        FireInitializeEvent()
        VB6Utils.InitializeBoundControls(Me)
    End Sub

    ''' <summary>
    ''' The flag is set after the hook returns, so if UserControl_Initialize_VB6 throws, the flag
    ''' stays False and a later call runs the hook again.
    ''' </summary>
    Protected Friend Sub FireInitializeEvent()
        If Not InitializeEventHasBeenFired Then
            UserControl_Initialize_VB6()
            InitializeEventHasBeenFired = True
        End If
    End Sub

    Protected Overridable Sub InitializeComponents()
    End Sub

    ''' <summary>
    ''' Empty hooks for derived controls; in this class FireInitializeEvent calls
    ''' UserControl_Initialize_VB6 and FireInitPropertiesEvent calls UserControl_InitProperties.
    ''' </summary>
    Protected Overridable Sub UserControl_Initialize_VB6()
    End Sub

    Protected Overridable Sub UserControl_Terminate_VB6()
    End Sub

    Protected Overridable Sub UserControl_ReadProperties(ByRef PropBag As VB6PropertyBag)
    End Sub

    Protected Overridable Sub UserControl_WriteProperties(ByRef PropBag As VB6PropertyBag)
    End Sub

    Protected Overridable Sub UserControl_InitProperties()
    End Sub

    Private Sub ResetVariables()
        m_Components6.Clear()
        m_ScaleMode = VBRUN.ScaleModeConstants.vbTwips
        m_ScaleLeft = 0
        m_ScaleTop = 0
        m_CurrentX = 0
        m_CurrentY = 0
        m_DrawStyle = VBRUN.DrawStyleConstants.vbSolid
        m_DrawWidth = 1
        m_FillColor = Color.Black
        m_FillStyle = VBRUN.FillStyleConstants.vbFSTransparent
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ContainedComponents As IContainer
        Get
            Return components
        End Get
    End Property

    ''' <summary>
    ''' Called through ISupportInitialize.BeginInit; marks the control as initializing until the
    ''' matching EndInit clears the flag and applies the deferred work.
    ''' </summary>
    Protected Overridable Sub BeginInit()
        ObjectIsInitializing = True
    End Sub

    Private Sub ISupportInitialize_BeginInit() Implements ISupportInitialize.BeginInit
        Me.BeginInit()
    End Sub

    Protected Overridable Sub EndInit()
        ' Cleared first so every setter called further down behaves as it does at runtime.
        ObjectIsInitializing = False
        ' With auto-scaling off, ScaleControl returns without raising Resize, so Resize is raised
        ' once here instead, design time included.
        If Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None Then
            RaiseEvent Resize()
        End If
        ' The remaining steps are runtime-only and are skipped in the designer.
        If VB6Utils.IsDesignMode Then
            Exit Sub
        End If
        ' Hides through the base property because the shadowed Visible raises an
        ' unsupported-member error whenever InvisibleAtRuntime is True.
        If InvisibleAtRuntime Then
            MyBase.Visible = False
        End If
        ' From this point Ambient reports user mode.
        AmbientProps.m_UserMode = True
        ' Reassigning each VB6Image's Picture to itself runs that setter again now that
        ' initialization has ended.
        For Each ctrl As Object In Controls6
            Dim img As VB6Image = TryCast(ctrl, VB6Image)
            If img IsNot Nothing Then
                img.Picture = img.Picture
            End If
        Next
        ' Each registered bound control gets its real data source resolved now, with this control
        ' passed to VB6Utils.SetRealDataSource together with the control's own DataMember.
        For Each boundCtrl As IVB6BoundControl In BoundControls
            boundCtrl.RealDataSource = VB6Utils.SetRealDataSource(boundCtrl, Nothing, Me, boundCtrl.DataMember)
        Next
        ' Self-assignment reruns the setter, which now pushes the button up to a parent VB6Form or
        ' VB6UserControl; the same holds for CancelButton below.
        If AcceptButton IsNot Nothing Then
            AcceptButton = AcceptButton
        End If
        If CancelButton IsNot Nothing Then
            CancelButton = CancelButton
        End If
        ' A KeyPreview set during initialization skipped child registration, so all children in
        ' Controls6 are wired here.
        If KeyPreview Then
            RegisterAllKeyboardControls(True)
        End If
    End Sub

    Private Sub ISupportInitialize_EndInit() Implements ISupportInitialize.EndInit
        Me.EndInit()
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ObjectIsInitializing As Boolean Implements IVB6UserControl.ObjectIsInitializing
        Get
            Return m_ObjectIsInitializing
        End Get
        Set(value As Boolean)
            m_ObjectIsInitializing = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BoundControls As List(Of IVB6BoundControl) Implements IVB6UserControl.BoundControls
        Get
            Return m_BoundControls
        End Get
    End Property

#Region "Resize Operation"

    Protected Property AutoScaleFactorHeight As Single
        Get
            Return m_AutoScaleFactorHeight
        End Get
        Private Set(value As Single)
            m_AutoScaleFactorHeight = value
        End Set
    End Property

    Protected Property AutoScaleFactorWidth As Single
        Get
            Return m_AutoScaleFactorWidth
        End Get
        Private Set(value As Single)
            m_AutoScaleFactorWidth = value
        End Set
    End Property

    ''' <summary>
    ''' With AutoScaleMode None no scaling happens and Resize is not raised here. Otherwise the
    ''' factors are stored before the base scales this control and its children, and Resize is
    ''' raised afterwards so handlers run after the new sizes are applied.
    ''' </summary>
    Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)

        If AutoScaleMode = System.Windows.Forms.AutoScaleMode.None Then

            Exit Sub

        End If

        AutoScaleFactorHeight = factor.Height
        AutoScaleFactorWidth = factor.Width

        MyBase.ScaleControl(factor, specified)

        RaiseEvent Resize()

    End Sub

#End Region

#Region "Containership"

    ''' <summary>
    ''' Returns Nothing here; derived classes override it to supply the list exposed through
    ''' IVB6HasChildControls.GetContainedControls.
    ''' </summary>
    Protected Overridable Function GetContainedControls() As IEnumerable(Of Object)
        Return Nothing
    End Function

    Private Function GetContainedControlsInterface() As IEnumerable(Of Object) Implements IVB6HasChildControls.GetContainedControls
        Return GetContainedControls()
    End Function

#End Region

    ''' <summary>
    ''' Sets the shared VB6Utils.EventSourceType; each dispatcher raise in this class is preceded by
    ''' a call to this method. With True it walks up from the runtime type to the class whose direct
    ''' base is VB6UserControl: for Derived2 inheriting Derived1 inheriting VB6UserControl, the
    ''' result is Derived1. With False it is always VB6UserControl.
    ''' </summary>
    Private Sub SetEventSourceType(Optional useUserControlClass As Boolean = False)
        Dim sourceType As Type = GetType(VB6UserControl)
        If useUserControlClass Then
            sourceType = Me.GetType()
            Do While sourceType.BaseType IsNot GetType(VB6UserControl)
                sourceType = sourceType.BaseType
            Loop
        End If
        VB6Utils.EventSourceType = sourceType
    End Sub

    ''' <summary>
    ''' Public entry point that runs the UserControl_InitProperties hook when called.
    ''' </summary>
    Public Sub FireInitPropertiesEvent()
        UserControl_InitProperties()
    End Sub

    ' The Hide and Show events are now raised only in response to changes in the Visible property
    Protected Shadows Event Hide As VB6EventHandler
    Protected Shadows Event Show As VB6EventHandler

    ''' <summary>
    ''' Base handlers run first. Show or Hide is raised only when the base visibility differs from
    ''' m_Visible, so two notifications reporting the same state raise a single event.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If MyBase.Visible <> m_Visible Then
            If MyBase.Visible Then
                ' On show, the current parent becomes Ambient's Container; a parentless control
                ' leaves it unchanged.
                If MyBase.Parent IsNot Nothing Then
                    AmbientProps.Container = MyBase.Parent
                End If
                SetEventSourceType(False)
                VB6EventDispatcher.Raise(Me, "Show")
            Else
                SetEventSourceType(False)
                VB6EventDispatcher.Raise(Me, "Hide")
            End If
        End If
        m_Visible = MyBase.Visible
    End Sub

    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' Index comes from VB6Utils.GetControlIndex, which works from this control as an
            ' IVB6Component.
            Return VB6Utils.GetControlIndex(DirectCast(Me, IVB6Component))
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(DirectCast(Me, IVB6Control))
        End Get
        Set(value As Object)
            ' Assigning Container moves the control through VB6Utils.ChangeContainer instead of
            ' setting the base Parent directly.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(DirectCast(Me, Control))
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Components6 As List(Of Component) Implements IVB6ComponentContainer.Components6
        Get
            Return m_Components6
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property ComponentsNET As IContainer Implements IVB6ComponentContainer.ComponentsNET
        Get
            Return components
        End Get
    End Property

    Private ReadOnly Property IVB6ComponentContainer_TooltipControl As ToolTip Implements IVB6ComponentContainer.TooltipControl
        Get
            Return ToolTip1
        End Get
    End Property

    ''' <summary>
    ''' True at design time, while initializing and while the application is exiting; OnResize and
    ''' EventsFrozen use it to decide whether events should be raised.
    ''' </summary>
    Public Function EventsAreDisabled() As Boolean Implements IVB6ComponentContainer.EventsAreDisabled
        Return VB6Utils.IsDesignMode OrElse ObjectIsInitializing OrElse VB6Methods.ApplicationIsExiting
    End Function

    Protected Friend Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(m_TransparentControls, Me.Controls)
        End Get
        Set(value As List(Of IVB6TransparentControl))
            m_TransparentControls = value
        End Set
    End Property

    ''' <summary>
    ''' Handles both ControlAdded and ControlRemoved; only VB6Image and VB6Label children invalidate
    ''' the cached transparent-control list.
    ''' </summary>
    Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            m_TransparentControls = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Built on the first read through VB6Utils.GetLightweightControls; assigning Nothing makes the
    ''' next read rebuild it.
    ''' </summary>
    Friend Property LightweightControls As List(Of VB6LightweightControl) Implements IVB6ComponentContainer.LightweightControls
        Get
            If m_LightweightControls Is Nothing Then
                m_LightweightControls = VB6Utils.GetLightweightControls(Me)
            End If
            Return m_LightweightControls
        End Get
        Set(value As List(Of VB6LightweightControl))
            m_LightweightControls = value
        End Set
    End Property

    Protected Event AmbientChanged As VB6ByrefStringEventHandler

    Protected ReadOnly Property Ambient As VB6AmbientProperties
        Get
            Return AmbientProps
        End Get
    End Property

    ''' <summary>
    ''' Turns AmbientProps' notification into this control's VB6 AmbientChanged event; the property
    ''' name is passed ByRef to the dispatcher.
    ''' </summary>
    Private Sub AmbientProps_AmbientChanged(ByRef propertyName As String) Handles AmbientProps.AmbientChanged
        SetEventSourceType(False)
        VB6ByrefStringEventDispatcher.Raise(Me, "AmbientChanged", propertyName)
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_Extender)>
    Public ReadOnly Property Extender As Object
        Get
            Return Me
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Protected ReadOnly Property ContainerHWnd As Integer
        Get
            ' Container is cast to Control, and its window handle is returned as an Integer.
            Return CType(Container, Control).Handle.ToInt32()
        End Get
    End Property

    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_ContainedControls)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The ContainedControls property isn't supported. This replacement property always returns the controls in the Controls6 collection.")>
    Protected ReadOnly Property ContainedControls As VB6ContainedControls
        Get
            ' A new wrapper is created on each read.
            Return New VB6ContainedControls(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DataMembers property isn't supported. This replacement property always returns Nothing.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_DataMembers)>
    Protected ReadOnly Property DataMembers As Object
        Get
            Return Nothing
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Protected ReadOnly Property ParentControls As VB6ParentControls
        Get
            Return New VB6ParentControls(Me)
        End Get
    End Property

    ''' <summary>
    ''' Converts width and height from the current ScaleMode to scale mode 3 with ScaleX/ScaleY,
    ''' then sets the client size; CInt rounds, so 30.6 becomes 31 and 30.5 becomes 30.
    ''' </summary>
    Protected Sub Size6(width As Single, height As Single)
        width = ScaleX(width, ScaleMode, 3)
        height = ScaleY(height, ScaleMode, 3)
        MyBase.SetClientSizeCore(CInt(width), CInt(height))
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Message 296 with Alt as the only modifier is still passed to the base, but it starts a
        ' period in which every later message is dropped up to and including the next message 20.
        ' This happens only while AltKeyHasBeenProcessed is False.
        If Not AltKeyHasBeenProcessed AndAlso m.Msg = 296 AndAlso Control.ModifierKeys = Keys.Alt Then
            IgnoreUntilThisMsg = 20
            AltKeyHasBeenProcessed = True
        ElseIf IgnoreUntilThisMsg <> 0 Then
            If m.Msg = IgnoreUntilThisMsg Then
                IgnoreUntilThisMsg = 0
            End If
            Exit Sub
        ElseIf m.Msg = 20 Then
            Dim parentForm As VB6Form = TryCast(Parent, VB6Form)
            If parentForm IsNot Nothing AndAlso parentForm.ChildrenMustIgnoreEraseBackground Then
                Exit Sub
            End If
        End If
        MyBase.WndProc(m)
        ' Message 33 is passed to the base before focus is adjusted.
        If m.Msg = 33 Then
            ProcessMouseActivate()
        End If
    End Sub

    ''' <summary>
    ''' If the point under the mouse holds a focusable child, nothing is done. If a focusable
    ''' tab-stop child in Controls6 already has focus, it keeps it. Otherwise the focusable tab-stop
    ''' child with the lowest TabIndex gets focus: with TabIndex 3 and 1 the second child is chosen.
    ''' </summary>
    Private Sub ProcessMouseActivate()
        Dim childCtrl, firstCtrl As Control
        Dim minTabIndex As Integer
        Dim pt As Point = Me.PointToClient(Control.MousePosition)
        childCtrl = GetChildControlAtPoint(Me, pt)
        If childCtrl IsNot Nothing AndAlso childCtrl.CanFocus Then
            Exit Sub
        End If
        firstCtrl = Nothing
        minTabIndex = Integer.MaxValue
        For Each item As Object In Controls6
            Dim ctrl As Control = TryCast(item, Control)
            If ctrl IsNot Nothing AndAlso ctrl.CanFocus AndAlso ctrl.TabStop Then
                If ctrl.Focused Then
                    Exit Sub
                End If
                If ctrl.TabIndex < minTabIndex Then
                    firstCtrl = ctrl
                    minTabIndex = ctrl.TabIndex
                End If
            End If
        Next
        If firstCtrl IsNot Nothing Then
            firstCtrl.Focus()
        End If
    End Sub

    Private Function GetChildControlAtPoint(control As Control, pt As Point) As Control
        ' Invisible and disabled children are skipped, so only a child that can react to the mouse
        ' is found.
        Dim child As Control = control.GetChildAtPoint(pt, GetChildAtPointSkip.Invisible Or GetChildAtPointSkip.Disabled)
        ' Recurses into containers, converting pt into the child's client coordinates by way of
        ' screen coordinates; if no deeper child is there, the container itself is returned.
        If child IsNot Nothing AndAlso child IsNot control AndAlso child.HasChildren Then
            Dim grandChild As Control = GetChildControlAtPoint(child, child.PointToClient(control.PointToScreen(pt)))
            If grandChild IsNot Nothing Then
                child = grandChild
            End If
        End If
        Return child
    End Function

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray2, -1, -1)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Picture As Image
        Get
            Return Me.BackgroundImage
        End Get
        Set(value As Image)
            ' Cleared so the check below can tell whether ClearGraphics led to a synchronous
            ' paint; if no paint happened, an invalidation is queued instead.
            PaintEventFired = False
            Me.BackgroundImage = value
            ClearGraphics(False)
            If Not PaintEventFired Then
                InvalidateMe()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Syncs the base BackgroundImageLayout first: with the VB6-side layout None, a Metafile is
    ''' stretched and any other image drawn unscaled; any other VB6-side layout is copied to the
    ''' base as is.
    ''' </summary>
    Private Sub RenderPicture()
        If Picture Is Nothing Then
            Exit Sub
        End If
        Dim borderSize As Size
        Dim gr As Graphics
        If BackgroundImageLayout = ImageLayout.None Then
            Dim newLayout As ImageLayout = Functions.IIF(Of ImageLayout)(TypeOf Picture Is Metafile, ImageLayout.Stretch, ImageLayout.None)
            If newLayout <> MyBase.BackgroundImageLayout Then
                MyBase.BackgroundImageLayout = newLayout
            End If
        ElseIf MyBase.BackgroundImageLayout <> BackgroundImageLayout Then
            MyBase.BackgroundImageLayout = BackgroundImageLayout
        End If
        borderSize = VB6Utils.GetBorderSize(Me)
        gr = AllocateGraphics(Nothing)
        ' With AutoRedraw the picture is drawn into the allocated Graphics at the control size
        ' minus its border and lightweight controls are repainted over it; without AutoRedraw the
        ' saved buffer, if any, is rendered.
        If AutoRedraw Then
            gr.DrawImage(Picture, 0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
            VB6Utils.RefreshLightweightControls(Me, gr)
        Else
            RenderAutoRedrawGraphics(gr)
        End If
        ReleaseGraphics(gr)
        InvalidateMe()
    End Sub

    ''' <summary>
    ''' Draws the picture by hand following the VB6-side layout inside DisplayRectangle;
    ''' ClearGraphics uses it for the Paint-time double buffer.
    ''' </summary>
    Private Sub DrawPicture(gr As Graphics)
        If Picture Is Nothing Then
            Exit Sub
        End If
        Select Case BackgroundImageLayout
            Case ImageLayout.None
                gr.DrawImage(Picture, 0, 0, Picture.Width, Picture.Height)
            Case ImageLayout.Tile
                Dim attributes As New ImageAttributes()
                ' Tile wrap mode lets a source rectangle larger than the image repeat it across
                ' the whole display area.
                attributes.SetWrapMode(WrapMode.Tile)
                gr.DrawImage(Picture, MyBase.DisplayRectangle, 0, 0, MyBase.DisplayRectangle.Width, MyBase.DisplayRectangle.Height, GraphicsUnit.Pixel, attributes)
            Case ImageLayout.Center
                ' Centering can go negative: a 100-pixel-wide picture in a 300-pixel area starts
                ' at 100, a 400-pixel one at -50, so it is cropped equally on both sides.
                Dim centerX As Integer = (MyBase.DisplayRectangle.Width - Picture.Width) \ 2
                Dim centerY As Integer = (MyBase.DisplayRectangle.Height - Picture.Height) \ 2
                gr.DrawImage(Picture, centerX, centerY, Picture.Width, Picture.Height)
            Case ImageLayout.Stretch
                gr.DrawImage(Picture, 0, 0, MyBase.DisplayRectangle.Width, MyBase.DisplayRectangle.Height)
            Case ImageLayout.Zoom
                Dim zoomHeight As Integer
                ' First fits to the height, then falls back to the width when that is too wide. A
                ' 200x100 picture in 300x300 gives width 600, which exceeds 300, so it becomes
                ' 300x150 drawn at (0, 75).
                Dim zoomWidth As Integer = (Picture.Width * MyBase.DisplayRectangle.Height) \ Picture.Height
                zoomHeight = MyBase.DisplayRectangle.Height
                If zoomWidth > MyBase.DisplayRectangle.Width Then
                    zoomWidth = MyBase.DisplayRectangle.Width
                    zoomHeight = (Picture.Height * MyBase.DisplayRectangle.Width) \ Picture.Width
                End If
                Dim zoomX As Integer = (MyBase.DisplayRectangle.Width - zoomWidth) \ 2
                Dim zoomY As Integer = (MyBase.DisplayRectangle.Height - zoomHeight) \ 2
                gr.DrawImage(Picture, zoomX, zoomY, zoomWidth, zoomHeight)
        End Select
    End Sub

    ''' <summary>
    ''' Returns False when no saved buffer exists. A lent hDC is released before rendering and
    ''' reacquired afterwards, so m_hDC can hold a new handle after this call.
    ''' </summary>
    Private Function RenderAutoRedrawGraphics(gr As Graphics) As Boolean
        If AutoRedrawGraphics IsNot Nothing Then
            If m_hDC <> 0 Then
                m_hDCGraphics.ReleaseHdc()
            End If
            AutoRedrawGraphics.Render(gr)
            If m_hDC <> 0 Then
                m_hDC = m_hDCGraphics.GetHdc().ToInt32()
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Shadowed to show it under Behavior with a False default; OnPaint copies its value into
    ''' UseDoubleBufferGraphics for each Paint event.
    ''' </summary>
    <Category("Behavior")>
    <DefaultValue(False)>
    Public Shadows Property DoubleBuffered As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
        Set(value As Boolean)
            MyBase.DoubleBuffered = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Image As Image
        Get
            ' Forces AutoRedraw on while the allocated Graphics is copied over AutoRedrawRect into
            ' a new bitmap, then restores the previous setting; each read returns a new Bitmap.
            Dim bmp As Bitmap
            Dim gr As Graphics
            Dim saveAutoRedraw As Boolean = AutoRedraw
            AutoRedraw = True
            gr = AllocateGraphics(Nothing)
            bmp = New Bitmap(AutoRedrawRect.Width, AutoRedrawRect.Height, gr)
            Using bmpGraphics As Graphics = Graphics.FromImage(bmp)
                APIWrappers.CopyGraphics(gr, bmpGraphics, AutoRedrawRect)
            End Using
            AutoRedraw = saveAutoRedraw
            Return bmp
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(value As VB6AppearanceConstants)
            ' Only Flat and ThreeD are accepted; the border is rebuilt only when the value
            ' actually changes.
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_Appearance <> value Then
                m_Appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <DefaultValue(GetType(VB6BorderStyleConstants), "1")>
    <Localizable(True)>
    <Category("Appearance")>
    Public Shadows Property BorderStyle As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are accepted, and SetBorderStyle combines the value with
            ' Appearance.
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' None always removes the border; otherwise Flat gives a single-line border and ThreeD a 3D
    ''' border.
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

    <Category("Appearance")>
    Public Shadows Property BackColor As Color
        Get
            Return m_BackColor
        End Get
        Set(value As Color)
            ' The VB6 color is kept apart from the base color, which SetBackgroundColor derives
            ' from it. At runtime after initialization the drawing is cleared with Cls, as setting
            ' BackColor erases existing graphics.
            m_BackColor = value
            SetBackgroundColor()
            If Not VB6Utils.IsDesignMode AndAlso Not ObjectIsInitializing Then
                Cls()
            End If
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeBackColor() As Boolean
        Return Not m_BackColor.Equals(SystemColors.ButtonFace)
    End Function

    <RefreshProperties(RefreshProperties.All)>
    <DefaultValue(GetType(VB6BackStyleConstants), "1")>
    <Category("Appearance")>
    <Localizable(True)>
    Public Property BackStyle As VB6BackStyleConstants
        Get
            Return m_BackStyle
        End Get
        Set(value As VB6BackStyleConstants)
            m_BackStyle = value
            SetBackgroundColor()
        End Set
    End Property

    ''' <summary>
    ''' Transparent BackStyle borrows the parent's base BackColor once; opaque, or transparent
    ''' without a parent, uses m_BackColor. A later change of the parent's color is not picked up
    ''' until this runs again.
    ''' </summary>
    Private Sub SetBackgroundColor()
        If BackStyle = VB6BackStyleConstants.Opaque OrElse MyBase.Parent Is Nothing Then
            MyBase.BackColor = m_BackColor
        Else
            MyBase.BackColor = MyBase.Parent.BackColor
        End If
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The ClipBehavior property isn't supported. It always returns 0-None, assigning a non-zero value throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_ClipBehavior)>
    <Browsable(False)>
    Public Property ClipBehavior As Short
        Get
            Return 0
        End Get
        Set(value As Short)
            If value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "The ClipBehavior property isn't supported. It always returns 0-None, assigning a non-zero value throws an exception.")
            End If
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UserControl_MaskPicture)>
    <Obsolete("The MaskPicture property isn't supported. It always returns Nothing, assigning a non-Nothing value throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property MaskPicture As Image
        Get
            Return Nothing
        End Get
        Set(value As Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The MaskPicture property isn't supported. It always returns Nothing, assigning a non-Nothing value throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The MaskColor property isn't supported. It always returns 0-Black, assigning a different color throws an exception.")>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_MaskColor)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MaskColor As Color
        Get
            Return Color.Black
        End Get
        Set(value As Color)
            If Not value.Equals(Color.Black) Then
                VB6Errors.UnsupportedMember(Me, "The MaskColor property isn't supported. It always returns 0-Black, assigning a different color throws an exception.")
            End If
        End Set
    End Property

    <Browsable(False)>
    <DefaultValue(False)>
    Public Property InvisibleAtRuntime As Boolean
        Get
            Return m_InvisibleAtRuntime
        End Get
        Set(value As Boolean)
            m_InvisibleAtRuntime = value
        End Set
    End Property

    <Category("Appearance")>
    <Localizable(True)>
    <DefaultValue(True)>
    Public Shadows Property Visible As Boolean
        Get
            CheckVisibleIsSupported()
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            CheckVisibleIsSupported()
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Reading or writing Visible raises an unsupported-member error whenever InvisibleAtRuntime is
    ''' True.
    ''' </summary>
    Private Sub CheckVisibleIsSupported()
        If InvisibleAtRuntime Then
            VB6Errors.UnsupportedMember(Me, "The Visible property isn't supported for this control")
        End If
    End Sub

    <DefaultValue(GetType(VBRUN.AlignConstants), "vbAlignNone")>
    Public Property Align As VBRUN.AlignConstants
        Get
            ' Dock values without a VB6 match, such as Fill, read back as vbAlignNone.
            Select Case MyBase.Dock
                Case DockStyle.Top
                    Return VBRUN.AlignConstants.vbAlignTop
                Case DockStyle.Bottom
                    Return VBRUN.AlignConstants.vbAlignBottom
                Case DockStyle.Left
                    Return VBRUN.AlignConstants.vbAlignLeft
                Case DockStyle.Right
                    Return VBRUN.AlignConstants.vbAlignRight
                Case Else
                    Return VBRUN.AlignConstants.vbAlignNone
            End Select
        End Get
        Set(value As VBRUN.AlignConstants)
            Select Case value
                Case VBRUN.AlignConstants.vbAlignNone
                    MyBase.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignTop
                    MyBase.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom
                    MyBase.Dock = DockStyle.Bottom
                Case VBRUN.AlignConstants.vbAlignLeft
                    MyBase.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight
                    MyBase.Dock = DockStyle.Right
                ' Any other Align value raises an invalid-value error and leaves Dock unchanged.
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    Protected Function CanPropertyChange(propertyName As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Nothing and empty names are ignored; repeated names just set the same key again.
    ''' </summary>
    Protected Sub PropertyChanged(Optional propertyName As String = Nothing)
        If Not String.IsNullOrEmpty(propertyName) Then
            changedProperties(propertyName) = True
        End If
    End Sub

    ''' <summary>
    ''' Records the member name, then, when this control also implements IVB6DataSourceClass, asks
    ''' it for that data member and discards the object it returns.
    ''' </summary>
    Protected Sub DataMemberChanged(dataMember As String)
        If Not String.IsNullOrEmpty(dataMember) Then
            changedMembers(dataMember) = True
        End If
        Dim dataSourceClass As IVB6DataSourceClass = TryCast(Me, IVB6DataSourceClass)
        If dataSourceClass IsNot Nothing Then
            Dim dataObject As Object = Nothing
            dataSourceClass.GetDataMember(dataMember, dataObject)
        End If
    End Sub

    <Obsolete("The AsyncReadComplete event isn't fully supported. This event fires immediately after invoking the AsyncRead method.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncReadComplete)>
    Protected Event AsyncReadComplete As VB6AsyncPropertyEventHandler

    <Obsolete("The AsyncRead method isn't fully supported. This replacement method reads the property in a synchronous fashion.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncRead)>
    Protected Sub AsyncRead(Target As String, AsyncType As Integer, Optional PropertyName As String = Nothing, Optional AsyncReadOptions As Object = Nothing)
        Dim asyncProp As VB6AsyncProperty
        Dim data As Object = Nothing
        Try
            If AsyncType = 0 Then
                data = System.Drawing.Image.FromFile(Target)
            Else
                data = System.IO.File.ReadAllBytes(Target)
            End If
        Catch ex As Exception
        End Try
        asyncProp = New VB6AsyncProperty(Target, CType(AsyncType, VBRUN.AsyncTypeConstants), PropertyName, data)
        SetEventSourceType(False)
        VB6AsyncPropertyEventDispatcher.Raise(Me, "AsyncReadComplete", asyncProp)
    End Sub

    <Obsolete("The CancelAsyncRead method isn't supported. This replacement method does nothing.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_CancelAsyncRead)>
    Protected Sub CancelAsyncRead(Optional propertyName As String = Nothing)
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AccessKeys)>
    <Obsolete("The AccessKeys property isn't supported. This replacement property doesn't affect the way hotkeys are handled.")>
    Protected Property AccessKeys As String
        Get
            Return m_AccessKeys
        End Get
        Set(value As String)
            m_AccessKeys = value
        End Set
    End Property

    Protected ReadOnly Property EventsFrozen As Boolean
        Get
            Return EventsAreDisabled()
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HitBehavior)>
    <Obsolete("The HitBehavior property isn't supported. This replacement property always returns 1-UseRegion, assigning a different value throws an exception.")>
    Protected Property HitBehavior As Integer
        Get
            Return 1
        End Get
        Set(value As Integer)
            If value <> 1 Then
                VB6Errors.UnsupportedMember(Me, "The HitBehavior property isn't supported. This replacement property always returns 1-UseRegion, assigning a different value throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The HyperLink property isn't supported. This replacement property always returns Nothing.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HyperLink)>
    Protected ReadOnly Property HyperLink As VB6Hyperlink
        Get
            Return Nothing
        End Get
    End Property

    <Obsolete("The PropertyPages property isn't supported. This replacement property does nothing.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_PropertyPages)>
    Default Protected Property PropertyPages(index As Integer) As String
        Get
            Return ""
        End Get
        Set(value As String)
        End Set
    End Property

    <Obsolete("The AccessKeyPress event isn't supported.")>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AccessKeyPress)>
    Protected Event AccessKeyPress As VB6KeyPressEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncReadProgress)>
    <Obsolete("The AsyncReadProgress event isn't supported.")>
    Protected Event AsyncReadProgress As VB6AsyncPropertyEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HitTest)>
    <Obsolete("The HitTest event isn't supported.")>
    Protected Event HitTest As VB6HitTestEventHandler

    <Category("Behavior")>
    <DefaultValue(False)>
    Public Property KeyPreview As Boolean
        Get
            Return m_KeyPreview
        End Get
        Set(value As Boolean)
            ' Only a real change has an effect; while initializing, wiring waits until EndInit.
            If m_KeyPreview <> value Then
                m_KeyPreview = value
                If Not ObjectIsInitializing Then
                    RegisterAllKeyboardControls(value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the direct members of Controls6 are wired; items that aren't Controls turn into Nothing
    ''' and are skipped.
    ''' </summary>
    Private Sub RegisterAllKeyboardControls(register As Boolean)
        For Each ctrl As Object In Controls6
            RegisterKeyboardEvents(TryCast(ctrl, Control), register)
        Next
    End Sub

    ''' <summary>
    ''' Adds the three key handlers only to a child not yet in registeredControls and removes them
    ''' only from one that is, so repeated calls in either direction are harmless.
    ''' </summary>
    Private Sub RegisterKeyboardEvents(ctrl As Control, register As Boolean)
        If ctrl Is Nothing Then
            Exit Sub
        ElseIf register AndAlso Not registeredControls.Contains(ctrl) Then
            AddHandler ctrl.KeyPress, AddressOf Control_KeyPress
            AddHandler ctrl.KeyDown, AddressOf Control_KeyDown
            AddHandler ctrl.KeyUp, AddressOf Control_KeyUp
            registeredControls.Add(ctrl)
        ElseIf Not register AndAlso registeredControls.Contains(ctrl) Then
            RemoveHandler ctrl.KeyPress, AddressOf Control_KeyPress
            RemoveHandler ctrl.KeyDown, AddressOf Control_KeyDown
            RemoveHandler ctrl.KeyUp, AddressOf Control_KeyUp
            registeredControls.Remove(ctrl)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the KeyPreview wiring current for children added or removed after startup.
    ''' </summary>
    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        If KeyPreview Then
            RegisterKeyboardEvents(e.Control, True)
        End If
    End Sub

    Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
        MyBase.OnControlRemoved(e)
        If KeyPreview Then
            RegisterKeyboardEvents(e.Control, False)
        End If
    End Sub

    ''' <summary>
    ''' Passes the child's event args object itself to this control's OnKeyPress, which raises the
    ''' VB6 KeyPress event; the KeyDown and KeyUp handlers below do the same.
    ''' </summary>
    Private Sub Control_KeyPress(sender As Object, e As KeyPressEventArgs)
        If KeyPreview Then
            OnKeyPress(e)
        End If
    End Sub

    Private Sub Control_KeyDown(sender As Object, e As KeyEventArgs)
        If KeyPreview Then
            OnKeyDown(e)
        End If
    End Sub

    Private Sub Control_KeyUp(sender As Object, e As KeyEventArgs)
        If KeyPreview Then
            OnKeyUp(e)
        End If
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Protected Event EnterFocus As VB6EventHandler
    Protected Event ExitFocus As VB6EventHandler

    ''' <summary>
    ''' Order on entry: AmbientChanged for DisplayAsDefault when this control is an IButtonControl,
    ''' then EnterFocus, then GotFocus; OnLeave follows the same order with ExitFocus and LostFocus.
    ''' </summary>
    Protected Overrides Sub OnEnter(e As EventArgs)
        MyBase.OnEnter(e)
        RaiseAmbientChangedOnFocusShift()
        SetEventSourceType(False)
        VB6EventDispatcher.Raise(Me, "EnterFocus")
        FireFocusEvent("GotFocus")
    End Sub

    Protected Overrides Sub OnLeave(e As EventArgs)
        MyBase.OnLeave(e)
        RaiseAmbientChangedOnFocusShift()
        SetEventSourceType(False)
        VB6EventDispatcher.Raise(Me, "ExitFocus")
        FireFocusEvent("LostFocus")
    End Sub

    Protected Function HasFocusableChildControls() As Boolean
        Return VB6Utils.HasFocusableChildControls(Me)
    End Function

    ''' <summary>
    ''' Only a control that also implements IButtonControl reports a DisplayAsDefault change when
    ''' focus moves in or out.
    ''' </summary>
    Private Sub RaiseAmbientChangedOnFocusShift()
        If TypeOf Me Is IButtonControl Then
            SetEventSourceType(False)
            Me.AmbientProps_AmbientChanged("DisplayAsDefault")
        End If
    End Sub

    ''' <summary>
    ''' When no child can take focus and Index is 0 or more, the event is raised twice: first with
    ''' the derived class SetEventSourceType(True) finds as source type, then with VB6UserControl.
    ''' In every other case it is raised once.
    ''' </summary>
    Private Sub FireFocusEvent(eventName As String)
        If Not VB6Utils.HasFocusableChildControls(Me) And Index >= 0 Then
            SetEventSourceType(True)
            VB6EventDispatcher.Raise(Me, eventName)
        End If
        SetEventSourceType(False)
        VB6EventDispatcher.Raise(Me, eventName)
    End Sub

    <DefaultValue(GetType(IButtonControl), Nothing)>
    Public Property AcceptButton As IButtonControl
        Get
            Return m_AcceptButton
        End Get
        Set(value As IButtonControl)
            ' At runtime the value is pushed to a parent VB6Form or VB6UserControl when it is not
            ' Nothing, or when the parent's current button is the old value or this control, so
            ' assigning Nothing clears the parent only if the parent's button came from here.
            ' Without such a parent only the field changes.
            If Not VB6Utils.IsDesignMode Then
                If TypeOf Parent Is VB6Form Then
                    Dim parentForm As VB6Form = DirectCast(Parent, VB6Form)
                    If value IsNot Nothing OrElse parentForm.AcceptButton Is m_AcceptButton OrElse parentForm.AcceptButton Is Me Then
                        parentForm.AcceptButton = value
                    End If
                ElseIf TypeOf Parent Is VB6UserControl Then
                    Dim parentCtrl As VB6UserControl = DirectCast(Parent, VB6UserControl)
                    If value IsNot Nothing OrElse parentCtrl.AcceptButton Is m_AcceptButton OrElse parentCtrl.AcceptButton Is Me Then
                        parentCtrl.AcceptButton = value
                    End If
                End If
            End If
            m_AcceptButton = value
        End Set
    End Property

    <DefaultValue(GetType(IButtonControl), Nothing)>
    Public Property CancelButton As IButtonControl
        Get
            Return m_CancelButton
        End Get
        Set(value As IButtonControl)
            ' Same forwarding rule as AcceptButton, applied to the parent's CancelButton.
            If Not VB6Utils.IsDesignMode Then
                If TypeOf Parent Is VB6Form Then
                    Dim parentForm As VB6Form = DirectCast(Parent, VB6Form)
                    If value IsNot Nothing OrElse parentForm.CancelButton Is m_CancelButton OrElse parentForm.CancelButton Is Me Then
                        parentForm.CancelButton = value
                    End If
                ElseIf TypeOf Parent Is VB6UserControl Then
                    Dim parentCtrl As VB6UserControl = DirectCast(Parent, VB6UserControl)
                    If value IsNot Nothing OrElse parentCtrl.CancelButton Is m_CancelButton OrElse parentCtrl.CancelButton Is Me Then
                        parentCtrl.CancelButton = value
                    End If
                End If
            End If
            m_CancelButton = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Controls6 As VB6ControlCollection Implements IVB6ComponentContainer.Controls6
        Get
            ' Builds a new wrapper on every read, so Count and each loop over Controls6 in this
            ' class work on a fresh instance.
            Return New VB6ControlCollection(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Count As Short
        Get
            Return CShort(Controls6.Count)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows ReadOnly Property ActiveControl As Object
        Get
            Return MyBase.ActiveControl
        End Get
    End Property

    Public Sub PopupMenu(menu As VB6Menu, Optional flags As VBRUN.MenuControlConstants = VBRUN.MenuControlConstants.vbPopupMenuLeftAlign, Optional x As Single = Single.MinValue, Optional y As Single = Single.MinValue, Optional boldCommand As Object = Nothing)
        Dim pt As Point = Me.PointToClient(Control.MousePosition)
        ' Both x and y must be given to replace the mouse position; Single.MinValue marks an
        ' omitted argument, and given coordinates are converted from scale units to pixels.
        If x <> Single.MinValue AndAlso y <> Single.MinValue Then
            pt = ScaleCoordsToPixels(x, y, False, False)
        End If
        VB6Utils.ShowPopupMenu(Me, menu, flags, pt, boldCommand)
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' Position and size convert between VB6 units and pixels through VB6Utils with this
            ' control as the reference, using the size flag for Width and Height.
            Return VB6Utils.FromPixelX(DirectCast(Me, IVB6Control), MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), value, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(DirectCast(Me, IVB6Control), MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(DirectCast(Me, IVB6Control), MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), value, True)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(DirectCast(Me, IVB6Control), MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), value, True, False)
        End Set
    End Property

    Public Shadows Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, which keeps the current value: Move(100)
        ' changes only Left. All four values are converted and applied in one SetBounds call.
        If top = Single.MinValue Then
            top = Me.Top
        End If
        If width = Single.MinValue Then
            width = Me.Width
        End If
        If height = Single.MinValue Then
            height = Me.Height
        End If
        Me.SetBounds(VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), left, False), VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), top, False, False), VB6Utils.ToPixelX(DirectCast(Me, IVB6Control), width, True), VB6Utils.ToPixelY(DirectCast(Me, IVB6Control), height, True, False))
    End Sub

    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(DirectCast(Me, Control), position)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property WidthTwips As Single
        Get
            ' Always twips, whatever the ScaleMode: at 15 twips per pixel, 100 pixels read as
            ' 1500; the setter divides and rounds with CInt.
            Return MyBase.Width * VB6Methods.Screen6.TwipsPerPixelX
        End Get
        Set(value As Single)
            MyBase.Width = CInt(value / VB6Methods.Screen6.TwipsPerPixelX)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property HeightTwips As Single
        Get
            Return MyBase.Height * VB6Methods.Screen6.TwipsPerPixelY
        End Get
        Set(value As Single)
            MyBase.Height = CInt(value / VB6Methods.Screen6.TwipsPerPixelY)
        End Set
    End Property

    Protected Property DesignTimeResize As Boolean
        Get
            Return m_DesignTimeResize
        End Get
        Set(value As Boolean)
            m_DesignTimeResize = value
        End Set
    End Property

    <Category("Scale")>
    <DefaultValue(GetType(VBRUN.ScaleModeConstants), "1")>
    Public Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return m_ScaleMode
        End Get
        Set(value As VBRUN.ScaleModeConstants)
            SetUserScaleMode(value)
        End Set
    End Property

    <DefaultValue(0.0F)>
    <Category("Scale")>
    Public Property ScaleLeft As Single
        Get
            Return m_ScaleLeft
        End Get
        Set(value As Single)
            ' SetUserScaleMode runs first because it zeroes m_ScaleLeft when the mode really
            ' changes at runtime outside initialization; storing the value afterwards keeps it.
            If value = ScaleLeft Then
                Exit Property
            End If
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            m_ScaleLeft = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleLeft() As Boolean
        If ScaleMode <> VBRUN.ScaleModeConstants.vbUser OrElse ScaleLeft = 0 Then
            Return False
        End If
        Return True
    End Function

    <DefaultValue(0.0F)>
    <Category("Scale")>
    Public Property ScaleTop As Single
        Get
            Return m_ScaleTop
        End Get
        Set(value As Single)
            If value = ScaleTop Then
                Exit Property
            End If
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            m_ScaleTop = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleTop() As Boolean
        If ScaleMode <> VBRUN.ScaleModeConstants.vbUser OrElse ScaleTop = 0 Then
            Return False
        End If
        Return True
    End Function

    <Category("Scale")>
    Public Property ScaleWidth As Single
        Get
            ' Client width in pixels times RatioX: 200 pixels at 15 units per pixel read as 3000.
            Return Me.ClientRectangle.Width * RatioX
        End Get
        Set(value As Single)
            ' Assigning the current value changes nothing. Otherwise the mode becomes vbUser and
            ' RatioX is derived from the client width: 1000 on a 200-pixel client gives 5 units
            ' per pixel. The value is also remembered for OnResize during initialization.
            If value = ScaleWidth Then
                Exit Property
            End If
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            RatioX = value / Me.ClientRectangle.Width
            SaveScaleWidth = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleWidth() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    <Category("Scale")>
    Public Property ScaleHeight As Single
        Get
            Return Me.ClientRectangle.Height * RatioY
        End Get
        Set(value As Single)
            If value = ScaleHeight Then
                Exit Property
            End If
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            RatioY = value / Me.ClientRectangle.Height
            SaveScaleHeight = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeScaleHeight() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    ''' <summary>
    ''' vbHimetric is rejected. The mode is stored in every other case, and at design time nothing
    ''' more happens. At runtime a real change resets ScaleLeft and ScaleTop to 0 unless
    ''' initializing; fixed modes take RatioX and RatioY from VB6Utils.UnitToPixelRatio, while
    ''' vbUser keeps the current ratios until ScaleWidth or ScaleHeight sets them.
    ''' </summary>
    Private Sub SetUserScaleMode(Optional newScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbUser)
        If newScaleMode = VBRUN.ScaleModeConstants.vbHimetric Then
            VB6Errors.InvalidPropertyValue(Nothing)
        End If
        Dim oldScaleMode As Integer = ScaleMode
        m_ScaleMode = newScaleMode
        If Not VB6Utils.IsDesignMode Then
            If oldScaleMode = newScaleMode Then
                Exit Sub
            End If
            If Not ObjectIsInitializing Then
                m_ScaleLeft = 0
                m_ScaleTop = 0
            End If
            If newScaleMode <> VBRUN.ScaleModeConstants.vbUser Then
                RatioX = VB6Utils.UnitToPixelRatio(newScaleMode, True)
                RatioY = VB6Utils.UnitToPixelRatio(newScaleMode, False)
            End If
        End If
    End Sub

    Private Sub IVB6ControlContainer_Invalidate() Implements IVB6ControlContainer.Invalidate
        InvalidateMe()
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Shadows Sub Scale(ParamArray args As Single())
        ' No arguments return to twips. Four arguments are two corners: Scale(10, 20, 110, 70)
        ' sets ScaleLeft 10, ScaleTop 20, ScaleWidth 100 and ScaleHeight 50. Each assignment
        ' switches to vbUser, and ScaleLeft/ScaleTop come first so their reset can't wipe the
        ' later values.
        If args.Length = 0 Then
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbTwips)
        ElseIf args.Length = 4 Then
            ScaleLeft = args(0)
            ScaleTop = args(1)
            ScaleWidth = args(2) - args(0)
            ScaleHeight = args(3) - args(1)
        Else
            Throw New ArgumentException("Invalid number of arguments")
        End If
    End Sub

    Public Function ScaleX(width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return ScaleXY(width, fromScale, toScale, True)
    End Function

    Public Function ScaleY(height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return ScaleXY(height, fromScale, toScale, False)
    End Function

    Private Function ScaleXY(value As Single, fromScale As Integer, toScale As Integer, xAxis As Boolean) As Single
        ' In the designer values pass through unchanged.
        If Me.DesignMode Then
            Return value
        End If
        ' With both scales omitted the value is converted from scale mode 8 to the current
        ' ScaleMode; with only one omitted, error 448 is raised.
        If fromScale < 0 AndAlso toScale < 0 Then
            fromScale = 8
            toScale = ScaleMode
        ElseIf fromScale < 0 OrElse toScale < 0 Then
            Err.Raise(448)
        ElseIf fromScale < 0 Then
            fromScale = ScaleMode
        ElseIf toScale < 0 Then
            toScale = ScaleMode
        End If
        ' Divides by the source scale's unit ratio and multiplies by the target's: with ratios 1
        ' and 15, a value of 10 becomes 150.
        Return value / VB6Utils.UnitToPixelRatio(fromScale, xAxis, DirectCast(Me, IVB6ControlContainer)) * VB6Utils.UnitToPixelRatio(toScale, xAxis, DirectCast(Me, IVB6ControlContainer))
    End Function

    ''' <summary>
    ''' Positions are shifted by ScaleLeft before dividing by RatioX, sizes are not: with ScaleLeft
    ''' 100 and RatioX 15, x = 400 gives 20 pixels, while a size of 400 gives 27 because CInt rounds
    ''' 26.67.
    ''' </summary>
    Friend Function ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer
        If Not isSize Then
            x -= ScaleLeft
        End If
        Return CInt(x / RatioX)
    End Function

    Private Function IVB6ControlContainer_ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return Me.ToPixelsX(x, isSize)
    End Function

    ''' <summary>
    ''' Besides the ScaleTop offset, positions are moved down by the main menu height unless
    ''' ignoreMenu is set; sizes never are.
    ''' </summary>
    Friend Function ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer
        If Not isSize Then
            y -= ScaleTop
        End If
        Dim pixels As Integer = CInt(y / RatioY)
        If Not isSize AndAlso Not ignoreMenu Then
            pixels += VB6Utils.GetMainMenuHeight(DirectCast(Me, IVB6Control))
        End If
        Return pixels
    End Function

    Private Function IVB6ControlContainer_ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return Me.ToPixelsY(y, isSize, ignoreMenu)
    End Function

    ''' <summary>
    ''' Inverse of ToPixelsX: 20 pixels with RatioX 15 and ScaleLeft 100 read back as 400.
    ''' </summary>
    Friend Function FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single
        Dim result As Single = x * RatioX
        If Not isSize Then
            result += ScaleLeft
        End If
        Return result
    End Function

    Private Function IVB6ControlContainer_FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return Me.FromPixelsX(x, isSize)
    End Function

    Friend Function FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single
        ' The menu height comes off before scaling, undoing what ToPixelsY added.
        If Not isSize AndAlso Not ignoreMenu Then
            y -= VB6Utils.GetMainMenuHeight(DirectCast(Me, IVB6Control))
        End If
        Dim result As Single = y * RatioY
        If Not isSize Then
            result += ScaleTop
        End If
        Return result
    End Function

    Private Function IVB6ControlContainer_FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return Me.FromPixelsY(y, isSize, ignoreMenu)
    End Function

    ''' <summary>
    ''' Used by the drawing methods to turn a scale-unit point into a client pixel point in one
    ''' call.
    ''' </summary>
    Friend Function ScaleCoordsToPixels(x As Single, y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Point
        Dim pixelX As Integer = ToPixelsX(x, isSize)
        Dim pixelY As Integer = ToPixelsY(y, isSize, ignoreMenu)
        Return New Point(pixelX, pixelY)
    End Function

    Friend Function PixelsToScaleCoords(x As Integer, y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As PointF
        Dim scaleX As Single = FromPixelsX(x, isSize)
        Dim scaleY As Single = FromPixelsY(y, isSize, ignoreMenu)
        Return New PointF(scaleX, scaleY)
    End Function

    <Category("Behavior")>
    <DefaultValue(False)>
    Public Property AutoRedraw As Boolean
        Get
            Return m_AutoRedraw
        End Get
        Set(value As Boolean)
            ' Only stores the flag; ReleaseGraphics, Cls, RenderPicture, Image and OnPaint read
            ' it.
            m_AutoRedraw = value
        End Set
    End Property

    ''' <summary>
    ''' Turns redraw off while erasing, fills DisplayRectangle with BackColor, then restores
    ''' content: with preserveSavedGraphics the saved buffer is rendered back, otherwise the buffer
    ''' is cleared to BackColor and the picture rendered again. Lightweight controls are repainted,
    ''' redraw turned back on and the control refreshed.
    ''' </summary>
    Private Sub ClearGraphics(preserveSavedGraphics As Boolean)
        SetRedrawFlag(False)
        Dim gr As Graphics
        If UseDoubleBufferGraphics Then
            gr = GetDoubleBufferGraphics()
        Else
            gr = Me.CreateGraphics()
        End If
        VB6Utils.ClearGraphics(gr, BackColor, MyBase.DisplayRectangle)
        If AutoRedrawGraphics IsNot Nothing Then
            If preserveSavedGraphics Then
                RenderAutoRedrawGraphics(gr)
            Else
                AutoRedrawGraphics.Graphics.Clear(BackColor)
                RenderPicture()
            End If
        Else
            RenderPicture()
        End If
        VB6Utils.RefreshLightweightControls(Me, gr)
        ' A Graphics from CreateGraphics is disposed here; the double-buffer Graphics stays alive
        ' for OnPaint to render, and gets the picture drawn into it since the buffer isn't on
        ' screen yet.
        If Not UseDoubleBufferGraphics Then
            gr.Dispose()
        Else
            DrawPicture(gr)
        End If
        SetRedrawFlag(True)
        RefreshMe()
    End Sub

    ''' <summary>
    ''' Sends WM_SETREDRAW straight to the base WndProc, bypassing the filtering in this class's
    ''' WndProc; while hidden nothing is sent.
    ''' </summary>
    Private Sub SetRedrawFlag(enabled As Boolean)
        If Not Visible Then
            Exit Sub
        End If
        Dim msg As Message = Message.Create(Me.Handle, APIWrappers.WM_SETREDRAW, Functions.IIF(Of IntPtr)(enabled, New IntPtr(1), IntPtr.Zero), IntPtr.Zero)
        MyBase.WndProc(msg)
    End Sub

    ''' <summary>
    ''' Counterpart of AllocateGraphics: with AutoRedraw or a Paint-time double buffer the Graphics
    ''' is kept and the control invalidated; otherwise the Graphics passed in is disposed, so
    ''' callers must not use it afterwards.
    ''' </summary>
    Protected Sub ReleaseGraphics(gr As Graphics)
        If AutoRedraw OrElse UseDoubleBufferGraphics Then
            InvalidateMe()
        Else
            gr.Dispose()
        End If
    End Sub

    Private Sub IVB6ControlContainer_ReleaseGraphics(gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        Me.ReleaseGraphics(gr)
    End Sub

    <DefaultValue(GetType(ImageLayout), "0")>
    Public Shadows Property BackgroundImageLayout As ImageLayout
        Get
            Return m_BackgroundImageLayout
        End Get
        Set(value As ImageLayout)
            ' Each assignment re-renders the picture right away, which also syncs the base layout.
            m_BackgroundImageLayout = value
            RenderPicture()
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CurrentX As Single
        Get
            Return m_CurrentX
        End Get
        Set(value As Single)
            m_CurrentX = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property CurrentY As Single
        Get
            Return m_CurrentY
        End Get
        Set(value As Single)
            m_CurrentY = value
        End Set
    End Property

    <DefaultValue(GetType(VBRUN.DrawStyleConstants), "0")>
    <Category("Behavior")>
    Public Property DrawStyle As VBRUN.DrawStyleConstants
        Get
            Return m_DrawStyle
        End Get
        Set(value As VBRUN.DrawStyleConstants)
            m_DrawStyle = value
        End Set
    End Property

    <DefaultValue(CShort(1))>
    <Category("Behavior")>
    Public Property DrawWidth As Short
        Get
            Return m_DrawWidth
        End Get
        Set(value As Short)
            ' DrawWidth below 1 raises an invalid-value error.
            If value < 1 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            m_DrawWidth = value
        End Set
    End Property

    <Category("Behavior")>
    <DefaultValue(GetType(Color), "Black")>
    Public Property FillColor As Color
        Get
            Return m_FillColor
        End Get
        Set(value As Color)
            m_FillColor = value
        End Set
    End Property

    <Category("Behavior")>
    <DefaultValue(GetType(VBRUN.FillStyleConstants), "1")>
    Public Property FillStyle As VBRUN.FillStyleConstants
        Get
            Return m_FillStyle
        End Get
        Set(value As VBRUN.FillStyleConstants)
            m_FillStyle = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property PrintFont As Font
        Get
            If m_PrintFont Is Nothing Then
                Return Me.Font
            End If
            Return m_PrintFont
        End Get
        Set(value As Font)
            If m_PrintFont IsNot value Then
                VB6SpecialMethods.SetNothing6(Of Font)(m_PrintFont)
                ' The control's own Font is stored as Nothing so the getter keeps following later
                ' Font changes.
                m_PrintFont = Functions.IIF(Of Font)(value IsNot Me.Font, value, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passing Not AutoRedraw means that with AutoRedraw the saved drawing is erased, while without
    ''' it any saved buffer is rendered back over the cleared background. The pen then returns to
    ''' ScaleLeft, ScaleTop.
    ''' </summary>
    Public Sub Cls()
        ClearGraphics(Not AutoRedraw)
        CurrentX = ScaleLeft
        CurrentY = ScaleTop
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Circle(options As VBRUN.GraphicsOptions, x As Single, y As Single, radius As Single, Optional color As Object = Nothing, Optional arcStart As Double = 0, Optional arcEnd As Double = 6.283185307179586, Optional aspect As Single = 1)
        If color Is Nothing Then
            color = ForeColor
        End If
        ' With Step the center is relative to the current pen position.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x += CurrentX
            y += CurrentY
        End If
        Dim gr As Graphics
        Dim center, topLeft, bottomRight As Point
        Dim rect As Rectangle
        Dim x1, x2 As Single
        Dim radiusX As Single = radius
        Dim y1, y2 As Single
        Dim radiusY As Single = radius
        ' Aspect squeezes one axis: radius 100 with aspect 0.5 gives a half-height ellipse
        ' (radiusY 50); with aspect 2 the width is halved (radiusX 50).
        If aspect < 1 Then
            radiusY *= aspect
        ElseIf aspect > 1 Then
            radiusX /= aspect
        End If
        x1 = x - radiusX
        y1 = y - radiusY
        x2 = x + radiusX
        y2 = y + radiusY
        center = ScaleCoordsToPixels(x, y, False, False)
        topLeft = ScaleCoordsToPixels(x1, y1, False, False)
        bottomRight = ScaleCoordsToPixels(x2, y2, False, False)
        ' Corners are sorted so negative ScaleWidth or ScaleHeight still yields a valid rectangle,
        ' and each side is at least one pixel.
        rect = New Rectangle(Math.Min(topLeft.X, bottomRight.X), Math.Min(topLeft.Y, bottomRight.Y), Math.Max(Math.Abs(bottomRight.X - topLeft.X), 1), Math.Max(Math.Abs(bottomRight.Y - topLeft.Y), 1))
        ' With aspect 1, rounding or unequal axis ratios can leave the box non-square; it becomes
        ' square at its width and is re-centred vertically, so 40x50 becomes 40x40 moved down 5.
        If aspect = 1 AndAlso rect.Width <> rect.Height Then
            rect = New Rectangle(rect.X, rect.Y + (rect.Height - rect.Width) \ 2, rect.Width, rect.Width)
        End If
        gr = AllocateGraphics(Nothing)
        ' Only the exact defaults 0 and 2π draw a full, optionally filled, ellipse; anything else
        ' draws an arc.
        If arcStart = 0 AndAlso arcEnd = 6.283185307179586 Then
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using fillBrush As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillEllipse(fillBrush, rect)
                End Using
            End If
            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawEllipse(drawPen, rect)
            End Using
        Else
            Dim sweepAngle As Double
            Dim drawEndLine As Boolean
            ' A negative angle asks for a radius line from the center at that end; its absolute
            ' value is the angle.
            Dim drawStartLine As Boolean = arcStart < 0
            drawEndLine = arcEnd < 0
            ' VB6 angles run counterclockwise, while GDI+ angles run clockwise on a y-down
            ' surface, so each angle becomes 2π minus itself. Start -π/2 and end π give 3π/2 and
            ' π, a sweep of π/2 drawn from 180 degrees for 90 degrees.
            arcStart = 6.283185307179586 - Math.Abs(arcStart)
            arcEnd = 6.283185307179586 - Math.Abs(arcEnd)
            sweepAngle = arcStart - arcEnd
            If sweepAngle < 0 Then
                sweepAngle += 6.283185307179586
            End If
            If drawStartLine Then
                ' A pie is filled only when both ends are negative, that is when both radius lines
                ' close the shape.
                If drawEndLine AndAlso FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                    Using fillBrush As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                        gr.FillPie(fillBrush, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweepAngle))
                    End Using
                End If
            End If
            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawArc(drawPen, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweepAngle))
                If drawStartLine Then
                    gr.DrawLine(drawPen, center, EvalLineEndPoint(x, y, radius, aspect, arcStart))
                End If
                If drawEndLine Then
                    gr.DrawLine(drawPen, center, EvalLineEndPoint(x, y, radius, aspect, arcEnd))
                End If
            End Using
        End If
        ReleaseGraphics(gr)
        ' The pen moves to the center, not to a point on the curve.
        CurrentX = x
        CurrentY = y
    End Sub

    ''' <summary>
    ''' End point of a radius at the given angle: the offset is mirrored on an axis whose ScaleWidth
    ''' or ScaleHeight is negative, then the same axis as in Circle is squeezed by aspect before
    ''' conversion to pixels.
    ''' </summary>
    Private Function EvalLineEndPoint(x As Single, y As Single, length As Single, aspect As Single, radians As Double) As Point
        Dim offsetX As Single = CSng(length * Math.Cos(radians))
        Dim offsetY As Single = CSng(length * Math.Sin(radians))
        If ScaleWidth < 0 Then
            offsetX = -offsetX
        End If
        If ScaleHeight < 0 Then
            offsetY = -offsetY
        End If
        If aspect < 1 Then
            offsetY *= aspect
        ElseIf aspect > 1 Then
            offsetX /= aspect
        End If
        Return ScaleCoordsToPixels(x + offsetX, y + offsetY, False, False)
    End Function

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(options As VBRUN.GraphicsOptions, x2 As Single, y2 As Single, Optional color As Integer = Integer.MinValue)
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' Masking with -2 clears the lowest bit of options, and Step2 is added so the full
            ' overload makes the end point relative to the start it receives.
            options = (options And CType(-2, VBRUN.GraphicsOptions)) Or VBRUN.GraphicsOptions.Step2
        End If
        Dim lineColor As Object = Nothing
        ' Integer.MinValue marks an omitted color, which becomes Nothing so the full overload
        ' falls back to ForeColor.
        If color <> Integer.MinValue Then
            lineColor = color
        End If
        ' The line starts at the current pen position: with CurrentX 100 and Step, x2 = 50 ends at
        ' 150 in the full overload.
        Line(options, CurrentX, CurrentY, x2, y2, lineColor)
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Line(options As VBRUN.GraphicsOptions, x1 As Single, y1 As Single, x2 As Single, y2 As Single, Optional color As Object = Nothing)
        If color Is Nothing Then
            color = ForeColor
        End If
        ' Step makes the start relative to the pen; Step2 below then makes the end relative to
        ' that start.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x1 += CurrentX
            y1 += CurrentY
        End If
        If (options And VBRUN.GraphicsOptions.Step2) <> 0 Then
            x2 += x1
            y2 += y1
        End If
        Dim gr As Graphics
        Dim pt1 As Point = ScaleCoordsToPixels(x1, y1, False, False)
        Dim pt2 As Point = ScaleCoordsToPixels(x2, y2, False, False)
        ' Modes other than copy pen are drawn through APIWrappers.DrawLine, onto the allocated
        ' Graphics under AutoRedraw or onto the window handle otherwise; a Box with solid
        ' FillStyle is turned into a filled box first.
        If DrawMode <> VBRUN.DrawModeConstants.vbCopyPen Then
            If FillStyle = VBRUN.FillStyleConstants.vbFSSolid AndAlso (options And VBRUN.GraphicsOptions.Box) <> 0 Then
                options = options Or VBRUN.GraphicsOptions.BoxFilled
            End If
            Dim lineColor As Color = VB6Support.FromOleColor6(color)
            If AutoRedraw Then
                Dim autoRedrawGr As Graphics = AllocateGraphics(Nothing)
                APIWrappers.DrawLine(autoRedrawGr, pt1, pt2, lineColor, DrawMode, DrawStyle, options, DrawWidth)
                ReleaseGraphics(autoRedrawGr)
                Exit Sub
            End If
            APIWrappers.DrawLine(Me.Handle, pt1, pt2, lineColor, DrawMode, DrawStyle, options, DrawWidth)
            Exit Sub
        End If
        gr = AllocateGraphics(Nothing)
        ' A Box is outlined with the line color and filled with FillColor only when FillStyle
        ' isn't transparent.
        If (options And VBRUN.GraphicsOptions.Box) <> 0 Then
            Dim boxRect As New Rectangle(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Abs(pt2.X - pt1.X), Math.Abs(pt2.Y - pt1.Y))
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using fillBrush As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillRectangle(fillBrush, boxRect)
                End Using
            End If
            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawRectangle(drawPen, boxRect)
            End Using
        ElseIf (options And VBRUN.GraphicsOptions.BoxFilled) <> 0 Then
            Dim filledRect As New Rectangle(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Abs(pt2.X - pt1.X), Math.Abs(pt2.Y - pt1.Y))
            Using fillBrush As Brush = VB6Utils.CreateBrush(color, VBRUN.FillStyleConstants.vbFSSolid)
                gr.FillRectangle(fillBrush, filledRect)
            End Using
        Else
            ' Plain lines use round caps so wide lines end smoothly.
            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Round)
                gr.DrawLine(drawPen, pt1, pt2)
            End Using
        End If
        ReleaseGraphics(gr)
        CurrentX = x2
        CurrentY = y2
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub PSet(options As VBRUN.GraphicsOptions, x As Single, y As Single, Optional color As Integer = Integer.MinValue)
        Dim dotWidth As Single = FromPixelsX(DrawWidth, True)
        ' A point is a horizontal line as long as DrawWidth pixels in scale units: with DrawWidth
        ' 1 and RatioX 15, PSet at (x, y) draws from (x, y) to (x + 15, y).
        Line(options Or VBRUN.GraphicsOptions.Step2, x, y, dotWidth, 0, If(color = Integer.MinValue, Nothing, CObj(color)))
    End Sub

    Public Function Point(x As Single, y As Single) As Integer
        Dim gr As Graphics
        Dim pt As Point = ScaleCoordsToPixels(x, y, False, False)
        gr = AllocateGraphics(Nothing)
        ' The lent hDC is released before reading the pixel and reacquired afterwards, so m_hDC
        ' may hold a new handle after the call.
        If m_hDC <> 0 Then
            m_hDCGraphics.ReleaseHdc()
        End If
        Dim pixelColor As Integer = APIWrappers.GetPixelColor(gr.GetHdc(), pt.X, pt.Y)
        gr.ReleaseHdc()
        If m_hDC <> 0 Then
            m_hDC = m_hDCGraphics.GetHdc().ToInt32()
        End If
        ReleaseGraphics(gr)
        Return pixelColor
    End Function

    Public Sub PrintLine(ParamArray arguments As Object())
        ' The array is passed on as the ParamArray itself; the vbCrLf printed next moves the pen
        ' to the start of the next line.
        Print(arguments)
        Me.Print(vbCrLf)
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Print(ParamArray arguments As Object())
        Dim gr As Graphics
        Dim sb As StringBuilder
        Dim strFormat As StringFormat
        ' Nothing or an empty argument list returns without drawing.
        If arguments IsNot Nothing Then
            If arguments.Length = 0 Then
                Exit Sub
            End If
            gr = AllocateGraphics(Nothing)
            strFormat = New StringFormat(StringFormatFlags.FitBlackBox)
            strFormat.LineAlignment = StringAlignment.Near
            sb = New StringBuilder()
            Using textBrush As New SolidBrush(ForeColor)
                For Each arg As Object In arguments
                    ' Text gathered so far is drawn before a tab position changes CurrentX.
                    If TypeOf arg Is TabInfo Then
                        PrintString(sb, gr, textBrush, strFormat)
                        Dim tabPos As TabInfo = CType(arg, TabInfo)
                        ' A negative column jumps to the next multiple of a tab width (15 spaces
                        ' times 1.5): with tab width 300 and CurrentX 450, X becomes 600.
                        If tabPos.Column < 0 Then
                            Dim tabString As New String(" "c, 15)
                            Dim tabWidth As Single = TextWidth(tabString) * 1.5F
                            CurrentX = CurrentX + (tabWidth - CurrentX Mod tabWidth)
                        Else
                            ' Column n starts n - 1 spaces in; when that lies left of the pen,
                            ' printing moves down one line first.
                            Dim columnString As New String(" "c, Math.Max(tabPos.Column - 1, 0))
                            Dim columnX As Single = TextWidth(columnString) * 1.5F
                            If columnX < CurrentX Then
                                CurrentY = CurrentY + TextHeight("Gg")
                            End If
                            CurrentX = columnX
                        End If
                    Else
                        ' Every other argument is turned into display text and buffered until the
                        ' next tab or the end.
                        Dim displayText As String = VB6Utils.GetDisplayString(arg)
                        sb.Append(displayText)
                    End If
                Next
                PrintString(sb, gr, textBrush, strFormat)
            End Using
            ReleaseGraphics(gr)
        End If
    End Sub

    ''' <summary>
    ''' Draws the buffered text and empties the buffer; an empty buffer draws nothing.
    ''' </summary>
    Private Sub PrintString(sb As StringBuilder, gr As Graphics, brush As Brush, strFormat As StringFormat)
        If sb.Length = 0 Then
            Exit Sub
        End If
        Dim textFont As Font
        ' Splits into line breaks, tabs and runs of other text: "ab" CR LF "cd" TAB "e" gives ab,
        ' CR LF, cd, TAB, e.
        Dim matches As MatchCollection = Regex.Matches(sb.ToString(), "\r\n|\r|\n|\t|[^\r\n\t]+", RegexOptions.Compiled)
        sb.Length = 0
        textFont = Functions.IIF(Of Font)(PrintFont IsNot Nothing, PrintFont, Me.Font)
        For i As Integer = 0 To matches.Count - 1
            Dim token As String = matches(i).Value
            Select Case token
                Case vbCr, vbLf, vbCrLf
                    ' A line break moves X to 0, not to ScaleLeft, and Y down one text line.
                    CurrentX = 0
                    CurrentY = CurrentY + TextHeight("Gg")
                Case vbTab
                    ' An embedded tab uses 8 spaces times 1.5 as its stop width, unlike the 15
                    ' used for TabInfo.
                    Dim tabString As New String(" "c, 8)
                    Dim tabWidth As Single = TextWidth(tabString) * 1.5F
                    CurrentX = CurrentX + (tabWidth - CurrentX Mod tabWidth)
                Case Else
                    Dim pt As Point = ScaleCoordsToPixels(CurrentX, CurrentY, False, False)
                    gr.DrawString(token, textFont, brush, CSng(pt.X), CSng(pt.Y), strFormat)
                    ' X advances only when the next token isn't a line break, since a break resets
                    ' X anyway.
                    If i = matches.Count - 1 OrElse matches(i + 1).Value.IndexOfAny(crlfArr) < 0 Then
                        CurrentX = CurrentX + TextWidth(token)
                    End If
            End Select
        Next
    End Sub

    Public Sub PaintPicture(picture As Image, x1 As Single, y1 As Single, Optional width1 As Single = Single.MinValue, Optional height1 As Single = Single.MinValue, Optional x2 As Single = 0, Optional y2 As Single = 0, Optional width2 As Single = -1, Optional height2 As Single = -1, Optional opcode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbNop)
        Dim gr As Graphics = AllocateGraphics(Nothing)
        ' Only a VB6Form adds its menu height to the destination point.
        Dim ignoreMenu As Boolean = Not (TypeOf CObj(Me) Is VB6Form)
        Dim destPt As Point = ScaleCoordsToPixels(x1, y1, False, ignoreMenu)
        ' The source point is converted as a size, so ScaleLeft, ScaleTop and the menu don't shift
        ' it.
        Dim srcPt As Point = ScaleCoordsToPixels(x2, y2, True, False)
        Dim destSize, srcSize As Point
        ' A negative source width or height takes the rest of the picture from the source point: a
        ' 200-pixel picture read from x = 50 gives 150.
        If width2 < 0 Then
            srcSize.X = picture.Width - srcPt.X
        Else
            srcSize.X = ToPixelsX(width2, True)
        End If
        If height2 < 0 Then
            srcSize.Y = picture.Height - srcPt.Y
        Else
            srcSize.Y = ToPixelsY(height2, True, False)
        End If
        ' An omitted destination size copies the source size, so the picture is drawn unscaled.
        If width1 = Single.MinValue Then
            destSize.X = srcSize.X
        Else
            destSize.X = ToPixelsX(width1, True)
        End If
        If height1 = Single.MinValue Then
            destSize.Y = srcSize.Y
        Else
            destSize.Y = ToPixelsY(height1, True, False)
        End If
        Dim destRect As New RectangleF(destPt.X, destPt.Y, destSize.X, destSize.Y)
        Dim srcRect As New RectangleF(srcPt.X, srcPt.Y, srcSize.X, srcSize.Y)
        gr.DrawImage(picture, destRect, srcRect, GraphicsUnit.Pixel)
        ReleaseGraphics(gr)
    End Sub

    ''' <summary>
    ''' Measures in pixels with PrintFont, falling back to Font, then converts as a size into scale
    ''' units; TextHeight does the same vertically.
    ''' </summary>
    Public Function TextWidth(text As String) As Single
        Dim textFont As Font
        Dim gr As Graphics = AllocateGraphics(Nothing)
        textFont = Functions.IIF(Of Font)(PrintFont IsNot Nothing, PrintFont, Me.Font)
        Dim pixels As Integer = VB6Utils.TextWidth(text, gr, textFont)
        ReleaseGraphics(gr)
        Return FromPixelsX(pixels, True)
    End Function

    Public Function TextHeight(text As String) As Single
        Dim textFont As Font
        Dim gr As Graphics = AllocateGraphics(Nothing)
        textFont = Functions.IIF(Of Font)(PrintFont IsNot Nothing, PrintFont, Me.Font)
        Dim pixels As Integer = VB6Utils.TextHeight(text, gr, textFont)
        ReleaseGraphics(gr)
        Return FromPixelsY(pixels, True, False)
    End Function

    Public Overrides Property ForeColor As Color
        Get
            Return m_ForeColor
        End Get
        Set(value As Color)
            m_ForeColor = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            ' Font is immutable, so a new Font is built keeping the other attributes; assigning
            ' the current value does nothing. FontSize works the same way.
            If value <> FontName Then
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.FontTransparent)>
    <Browsable(False)>
    <Obsolete("FontTransparent property isn't supported and always returns True. Assigning False to this property throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontTransparent As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
            If Not value Then
                VB6Errors.UnsupportedMember(Me, "FontTransparent property isn't supported and always returns True. Assigning False to this property throws an exception.")
            End If
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Palette)>
    <Obsolete("The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception.")>
    Public Property Palette As Image
        Get
            Return Nothing
        End Get
        Set(value As Image)
            If value IsNot Nothing Then
                VB6Errors.UnsupportedMember(Me, "The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.PaletteMode)>
    Public Property PaletteMode As VBRUN.PaletteModeConstants
        Get
            Return VBRUN.PaletteModeConstants.vbPaletteModeHalftone
        End Get
        Set(value As VBRUN.PaletteModeConstants)
            If value <> VBRUN.PaletteModeConstants.vbPaletteModeHalftone Then
                VB6Errors.UnsupportedMember(Me, "The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    <Browsable(False)>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            ' The cursor is rebuilt from the new pointer and the stored MouseIcon; the MouseIcon
            ' setter does the reverse.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <DefaultValue(GetType(Icon), Nothing)>
    <Browsable(False)>
    Public Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(value As Icon)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    Public Shadows Event Click As VB6EventHandler

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        SetEventSourceType(False)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        SetEventSourceType(False)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' The mouse overrides pass the raw MouseEventArgs to VB6Utils.DispatchMouseEvent under the VB6
    ''' event name after the base handling.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        SetEventSourceType(False)
        VB6Utils.DispatchMouseEvent(DirectCast(Me, IVB6Control), e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        SetEventSourceType(False)
        VB6Utils.DispatchMouseEvent(DirectCast(Me, IVB6Control), e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        SetEventSourceType(False)
        VB6Utils.DispatchMouseEvent(DirectCast(Me, IVB6Control), e, "MouseMove")
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        SetEventSourceType(False)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        SetEventSourceType(False)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        SetEventSourceType(False)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    <Localizable(True)>
    <DefaultValue(False)>
    <Category("Appearance")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Browsable(True)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Public Shadows Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        SetEventSourceType(False)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Public Shadows Event Paint As VB6EventHandler

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' One-shot skip; the flag clears itself.
        If IgnoreNextPaintEvent Then
            IgnoreNextPaintEvent = False
            Exit Sub
        End If
        ' A saved buffer takes priority; otherwise an unscaled picture is drawn below the main
        ' menu, and other layouts are left to the base background painting.
        If AutoRedrawGraphics IsNot Nothing Then
            RenderAutoRedrawGraphics(e.Graphics)
        ElseIf Picture IsNot Nothing AndAlso MyBase.BackgroundImageLayout = ImageLayout.None Then
            e.Graphics.DrawImage(Picture, 0, VB6Utils.GetMainMenuHeight(DirectCast(Me, IVB6Control)), Picture.Width, Picture.Height)
        End If
        ' The VB6 Paint event is raised only without AutoRedraw.
        If Not AutoRedraw Then
            Try
                ' Drawing methods in the handler don't invalidate, and they draw into the double
                ' buffer when DoubleBuffered is on.
                IgnoreInvalidate = True
                UseDoubleBufferGraphics = DoubleBuffered
                VB6Utils.DispatchEvent(Me, "Paint", New Object() {})
                PaintEventFired = True
            Finally
                ' Runs even if the handler throws: the buffer is shown, disposed and cleared, and
                ' both flags are reset.
                If DoubleBufferGraphics IsNot Nothing Then
                    DoubleBufferGraphics.Render(e.Graphics)
                    If DoubleBufferGraphics.Graphics IsNot Nothing Then
                        DoubleBufferGraphics.Graphics.Dispose()
                    End If
                    Functions.DisposeClear(Of BufferedGraphics)(DoubleBufferGraphics)
                End If
                UseDoubleBufferGraphics = False
                IgnoreInvalidate = False
            End Try
        End If
        ' Lightweight controls are painted last, over the picture and any drawing.
        VB6Utils.RefreshLightweightControls(Me, e.Graphics)
    End Sub

    Private Sub RefreshMe()
        If Not IgnoreInvalidate Then
            MyBase.Refresh()
        End If
    End Sub

    Private Sub InvalidateMe()
        If Not IgnoreInvalidate Then
            Me.Invalidate()
        End If
    End Sub

    Public Shadows Event Resize As VB6EventHandler

    ''' <summary>
    ''' The saved buffer only grows, keeping the larger size on each axis: a 300x200 buffer after a
    ''' resize to 250x400 becomes 300x400, cleared to BackColor and with the old content copied in.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        If AutoRedrawGraphics IsNot Nothing Then
            Dim newRect As New Rectangle(0, 0, Math.Max(MyBase.Width, AutoRedrawRect.Width), Math.Max(MyBase.Height, AutoRedrawRect.Height))
            If newRect.Width <> AutoRedrawRect.Width OrElse newRect.Height <> AutoRedrawRect.Height Then
                Dim newGraphics As BufferedGraphics
                Using targetGraphics As Graphics = Me.CreateGraphics()
                    newGraphics = AutoRedrawContext.Allocate(targetGraphics, newRect)
                End Using
                newGraphics.Graphics.Clear(MyBase.BackColor)
                APIWrappers.CopyGraphics(AutoRedrawGraphics.Graphics, newGraphics.Graphics, newRect)
                If AutoRedrawGraphics.Graphics IsNot Nothing Then
                    AutoRedrawGraphics.Graphics.Dispose()
                End If
                Functions.DisposeClear(Of BufferedGraphics)(AutoRedrawGraphics)
                AutoRedrawGraphics = newGraphics
                AutoRedrawRect = newRect
            End If
        End If
        MyBase.OnResize(e)
        ' While initializing in vbUser mode the saved ScaleWidth and ScaleHeight are reapplied, so
        ' the ratios follow the new size: 1000 units saved for 200 pixels gives 5 per pixel, and
        ' after a resize to 250 pixels it becomes 4.
        If ObjectIsInitializing AndAlso ScaleMode = VBRUN.ScaleModeConstants.vbUser Then
            ScaleWidth = SaveScaleWidth
            ScaleHeight = SaveScaleHeight
        End If
        ' Outside design time, initialization and exit, Resize goes through the dispatcher; in the
        ' designer it is raised directly only when DesignTimeResize is set.
        If Not EventsAreDisabled() Then
            SetEventSourceType(False)
            VB6EventDispatcher.Raise(Me, "Resize")
        ElseIf VB6Utils.IsDesignMode AndAlso DesignTimeResize Then
            RaiseEvent Resize()
        End If
    End Sub

    Public Sub ValidateControls()
        ' A failed validation is reported as an invalid-value error.
        If Not MyBase.Validate() Then
            VB6Errors.InvalidPropertyValue(Nothing)
        End If
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.[Object])>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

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

    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        If Not VB6Utils.ShowHelp(DirectCast(Me, IVB6Control), VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    <Obsolete("The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.ClipControls)>
    Public Property ClipControls As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")
            End If
        End Set
    End Property

    <DefaultValue(GetType(VBRUN.DrawModeConstants), "13")>
    <VB6Annotation(WarningID:=VB6WarningID.DrawMode)>
    Public Property DrawMode As VBRUN.DrawModeConstants
        Get
            Return m_DrawMode
        End Get
        Set(value As VBRUN.DrawModeConstants)
            m_DrawMode = value
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.HasDC)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The HasDC property isn't supported and always returns False.")>
    Public ReadOnly Property HasDC As Boolean
        Get
            Return False
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.hDC)>
    Public ReadOnly Property hDC As Integer
        Get
            ' Allocates a Graphics and takes its device context on first use; the same handle is
            ' returned until ReleaseHdc.
            If m_hDC = 0 Then
                m_hDCGraphics = AllocateGraphics(Nothing)
                m_hDC = m_hDCGraphics.GetHdc().ToInt32()
            End If
            Return m_hDC
        End Get
    End Property

    Public Sub ReleaseHdc()
        ' Errors while releasing are written to Trace and not rethrown, and m_hDC is zeroed in
        ' every case so the next hDC read allocates again.
        If m_hDC <> 0 Then
            Try
                m_hDCGraphics.ReleaseHdc(New IntPtr(m_hDC))
                ReleaseGraphics(m_hDCGraphics)
            Catch ex As Exception
                Trace.WriteLine(String.Format("Error in {0}.ReleaseHdc method: {1}", Name, ex.Message))
            End Try
            m_hDC = 0
        End If
    End Sub

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    <Localizable(True)>
    <Category("Behavior")>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any drop mode except vbOLEDropNone turns AllowDrop on.
            Me.AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(DirectCast(Me, IVB6Control), DirectCast(Nothing, IVB6DragDropSource))
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        SetEventSourceType(False)
        VB6Utils.DispatchOLEDragOverEvent(DirectCast(Me, IVB6Control), e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        SetEventSourceType(False)
        VB6Utils.DispatchOLEDragOverEvent(DirectCast(Me, IVB6Control), e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' Leaving gives no drag data, so an empty DragEventArgs is built for the vbLeave
        ' notification.
        Dim dragArgs As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        SetEventSourceType(False)
        VB6Utils.DispatchOLEDragOverEvent(DirectCast(Me, IVB6Control), dragArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        SetEventSourceType(False)
        VB6Utils.DispatchOLEDragDropEvent(DirectCast(Me, IVB6Control), e)
    End Sub

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <DefaultValue(GetType(Icon), Nothing)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' Handlers are removed from children before the mode changes and added again only if
            ' the mode is automatic afterwards, so no child ends up with two subscriptions.
            If m_DragMode = VBRUN.DragModeConstants.vbAutomatic Then
                For Each ctrl As Object In Controls6
                    If TypeOf ctrl Is Control Then
                        RemoveHandler DirectCast(ctrl, Control).MouseMove, AddressOf Control_MouseMoveDD
                    End If
                Next
            End If
            ' Drag mode handling for this control itself goes through VB6Utils.SetDragMode, which
            ' receives m_DragMode and the handler; the check below reads m_DragMode after that
            ' call.
            VB6Utils.SetDragMode(Me, value, m_DragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
            If m_DragMode = VBRUN.DragModeConstants.vbAutomatic Then
                For Each ctrl As Object In Controls6
                    If TypeOf ctrl Is Control Then
                        AddHandler DirectCast(ctrl, Control).MouseMove, AddressOf Control_MouseMoveDD
                    End If
                Next
            End If
        End Set
    End Property

    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Child coordinates are shifted by the child's Left and Top into this control's client
        ' space: a move at (5, 5) over a child at (10, 20) becomes (15, 25).
        Dim ctrl As Control = TryCast(sender, Control)
        If ctrl IsNot Nothing AndAlso ctrl IsNot Me Then
            e = New MouseEventArgs(e.Button, e.Clicks, e.X + ctrl.Left, e.Y + ctrl.Top, e.Delta)
        End If
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Public Sub UpdateDataSource()
        ' Pushes every bound child in Controls6 back to its data source; children without a
        ' resolved data source are skipped.
        For Each ctrl As Object In Controls6
            UpdateDataSource(ctrl)
        Next
    End Sub

    Public Sub UpdateDataSource(ctrl As Object)
        Dim boundCtrl As IVB6BoundControl = TryCast(ctrl, IVB6BoundControl)
        If boundCtrl IsNot Nothing AndAlso boundCtrl.RealDataSource IsNot Nothing Then
            boundCtrl.RealDataSource.UpdateDataSource(boundCtrl)
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    ''' <summary>
    ''' Finds DragDrop and DragOver events by reflection on each IVB6Control child and routes them
    ''' to this control's handlers; a child lacking either event is skipped. Removal with new
    ''' delegate instances works because delegates with the same target and method compare equal.
    ''' </summary>
    Public Sub EnableControlDragDropOver(Optional enable As Boolean = True)
        Dim dragDropInfo, dragOverInfo As System.Reflection.EventInfo
        For Each ctrl As Object In Controls6
            Dim vb6Ctrl As IVB6Control = TryCast(ctrl, IVB6Control)
            If vb6Ctrl IsNot Nothing Then
                dragDropInfo = ctrl.GetType().GetEvent("DragDrop")
                dragOverInfo = ctrl.GetType().GetEvent("DragOver")
                If dragDropInfo IsNot Nothing AndAlso dragOverInfo IsNot Nothing Then
                    If enable Then
                        dragDropInfo.AddEventHandler(ctrl, New VB6DragDropEventHandler(AddressOf Control_DragDrop))
                        dragOverInfo.AddEventHandler(ctrl, New VB6DragOverEventHandler(AddressOf Control_DragOver))
                    Else
                        dragDropInfo.RemoveEventHandler(ctrl, New VB6DragDropEventHandler(AddressOf Control_DragDrop))
                        dragOverInfo.RemoveEventHandler(ctrl, New VB6DragOverEventHandler(AddressOf Control_DragOver))
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The child's X and Y are ignored; the mouse position is read again in this control's
    ''' ScaleMode before DragDrop is raised with the original source.
    ''' </summary>
    Protected Sub Control_DragDrop(ByRef Source As Control, ByRef X As Single, ByRef Y As Single)
        Dim mouseX, mouseY As Single
        Dim button As Short = 0
        Dim shift As Short = 0
        VB6Utils.GetMouseInfo(DirectCast(Me, IVB6Control), button, shift, mouseX, mouseY, ScaleMode)
        VB6DragDropEventDispatcher.Raise(Me, "DragDrop", Source, mouseX, mouseY)
    End Sub

    Protected Sub Control_DragOver(ByRef Source As Control, ByRef X As Single, ByRef Y As Single, ByRef State As Short)
        Dim mouseX, mouseY As Single
        Dim button As Short = 0
        Dim shift As Short = 0
        VB6Utils.GetMouseInfo(DirectCast(Me, IVB6Control), button, shift, mouseX, mouseY, ScaleMode)
        VB6DragOverEventDispatcher.Raise(Me, "DragOver", Source, mouseX, mouseY, State)
    End Sub

    Public Shared Widening Operator CType(var As VB6Variant) As VB6UserControl
        ' Conversions to and from VB6Variant delegate to its generic ConvertToType and
        ' ConvertFromType.
        Return VB6Variant.ConvertToType(Of VB6UserControl)(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6UserControl) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6UserControl)(obj)
    End Operator

    ''' <summary>
    ''' Runs only when no accessible name is set and VB6Config.AccessibleAppName is not empty. The
    ''' parent part comes from the parent's AccessibleName, else its Name, for four known container
    ''' types, and is empty for any other parent.
    ''' </summary>
    Private Sub GenerateAccessibleName()
        If String.IsNullOrEmpty(Me.AccessibleName) Then
            If String.IsNullOrEmpty(VB6Config.AccessibleAppName) Then
                Exit Sub
            End If
            Dim parentName As String = ""
            If TypeOf Parent Is VB6UserControl Then
                Dim parentCtrl As VB6UserControl = DirectCast(Parent, VB6UserControl)
                If Not String.IsNullOrEmpty(parentCtrl.AccessibleName) Then
                    parentName = parentCtrl.AccessibleName
                ElseIf Not String.IsNullOrEmpty(parentCtrl.Name) Then
                    parentName = parentCtrl.Name
                End If
            ElseIf TypeOf Parent Is VB6Form Then
                Dim parentForm As VB6Form = DirectCast(Parent, VB6Form)
                If Not String.IsNullOrEmpty(parentForm.AccessibleName) Then
                    parentName = parentForm.AccessibleName
                ElseIf Not String.IsNullOrEmpty(parentForm.Name) Then
                    parentName = parentForm.Name
                End If
            ElseIf TypeOf Parent Is VB6PictureBox Then
                Dim parentPicture As VB6PictureBox = DirectCast(Parent, VB6PictureBox)
                If Not String.IsNullOrEmpty(parentPicture.AccessibleName) Then
                    parentName = parentPicture.AccessibleName
                ElseIf Not String.IsNullOrEmpty(parentPicture.Name) Then
                    parentName = parentPicture.Name
                End If
            ElseIf TypeOf Parent Is VB6FrameNoBorder Then
                Dim parentFrame As VB6FrameNoBorder = DirectCast(Parent, VB6FrameNoBorder)
                If Not String.IsNullOrEmpty(parentFrame.AccessibleName) Then
                    parentName = parentFrame.AccessibleName
                ElseIf Not String.IsNullOrEmpty(parentFrame.Name) Then
                    parentName = parentFrame.Name
                End If
            End If
            ' A form named Form1 and this control named uc1 give Form1.uc1; with no Name only the
            ' parent part is used.
            Me.AccessibleName = Functions.IIF(Of String)(String.IsNullOrEmpty(Name), parentName, String.Format("{0}.{1}", parentName, Name))
            For i As Integer = 0 To Me.Controls.Count - 1
                GenerateChildrenAccessibleName(Me.Controls(i), Me.AccessibleName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Names children depth-first as parent.TypeName_n with the shared counter: the first TextBox
    ''' under Form1.uc1 becomes Form1.uc1.TextBox_0, and its own children build on that name.
    ''' </summary>
    Private Sub GenerateChildrenAccessibleName(ctrl As Control, parentName As String)
        ctrl.AccessibleName = String.Format("{0}.{1}_{2}", parentName, TypeName(ctrl), AccessibleNameIndex)
        AccessibleNameIndex += 1
        If ctrl.HasChildren Then
            For i As Integer = 0 To ctrl.Controls.Count - 1
                GenerateChildrenAccessibleName(ctrl.Controls(i), ctrl.AccessibleName)
            Next
        End If
    End Sub

End Class
