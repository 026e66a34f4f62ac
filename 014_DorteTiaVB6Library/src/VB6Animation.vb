Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library.Events

''' <summary>
''' Implements file display based on a Microsoft AVI clip.
''' </summary>
<VB6Object("MSComCtl2.Animation", IgnoreMembers:="Appearance|BorderStyle|FullWidth|FullHeight|Negotiate|Orig.+")> _
<DefaultEvent("Click")> _
Public Class VB6Animation
    Implements IVB6Control, IClassicDragDrop

    ''' <summary>
    ''' The common controls library is loaded at the end of the constructor, before the handle
    ''' is normally created, because CreateParams asks for the SysAnimate32 window class that
    ''' the library provides.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Not selectable, so tab navigation passes over this control; SetFocus still calls
        ' Focus directly.
        Me.SetStyle(ControlStyles.Selectable, False)
        ' The whole control is repainted on every resize, not only the newly exposed strip.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        ' Transparency comes from the native transparent style selected by BackStyle, not from
        ' BackColor. With this style off, setting BackColor to Color.Transparent raises an
        ' exception.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, False)

        ' make sure the control library is loaded
        APIWrappers.LoadCommonControlsLib()

    End Sub

#Region " Control wrapper "

#Region " Private implementation "

    ''' <summary>
    ''' Window styles are read only when the native window is created, so the Center, BackStyle
    ''' and AutoPlay setters call RecreateHandle to apply a change. Setting the fields alone
    ''' would leave the running window unchanged.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Styles are OR'ed onto the base parameters so the bits the base class sets are
            ' kept.
            Dim cp As CreateParams = MyBase.CreateParams

            ' set the animation window class
            cp.ClassName = "SysAnimate32"

            ' add styles
            If Center Then
                cp.Style = cp.Style Or 1    ' center
            End If
            If BackStyle = MSComCtl2.BackStyleConstants.cc2BackstyleTransparent Then
                cp.Style = cp.Style Or 2    ' transparent
            End If
            If AutoPlay Then
                cp.Style = cp.Style Or 4    ' auto play
            End If
            ' The timer style is always set, whatever the other properties say, so the native
            ' control plays clips with a timer instead of a separate thread.
            cp.Style = cp.Style Or 8        ' timer

            Return cp
        End Get
    End Property

#End Region

#Region " Public control properties and methods "

    Private m_AutoPlay As Boolean = False

    <Localizable(True), Category("Appearance"), DefaultValue(False)> _
    Public Property [AutoPlay]() As Boolean
        Get
            Return m_AutoPlay
        End Get
        Set(ByVal value As Boolean)
            ' The handle is recreated only on a real change, since each recreation drops the
            ' loaded clip.
            If m_AutoPlay <> value Then
                m_AutoPlay = value
                ' Recreating the handle gives a new native window that has never been sent a
                ' clip, so any clip opened earlier must be opened again after this property
                ' changes.
                Me.RecreateHandle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Transparent is the starting value, so a new control gets the transparent style until
    ''' BackStyle is changed.
    ''' </summary>
    Private m_BackStyle As MSComCtl2.BackStyleConstants = MSComCtl2.BackStyleConstants.cc2BackstyleTransparent

    <Localizable(True), Category("Appearance"), DefaultValue(GetType(MSComCtl2.BackStyleConstants), "0")> _
    Public Property [BackStyle]() As MSComCtl2.BackStyleConstants
        Get
            Return m_BackStyle
        End Get
        Set(ByVal value As MSComCtl2.BackStyleConstants)
            If m_BackStyle <> value Then
                m_BackStyle = value
                Me.RecreateHandle()
            End If
        End Set
    End Property

    Private m_Center As Boolean = False

    <Localizable(True), Category("Appearance"), DefaultValue(False)> _
    Public Property [Center]() As Boolean
        Get
            Return m_Center
        End Get
        Set(ByVal value As Boolean)
            If m_Center <> value Then
                m_Center = value
                Me.RecreateHandle()
            End If
        End Set
    End Property

    Public Sub Open(ByVal fileName As String)
        ' A missing path is reported through VB6Errors.FileNotFound before the native load is
        ' tried. A file that exists but holds no valid clip is not checked here.
        If Not System.IO.File.Exists(fileName) Then VB6Errors.FileNotFound(Nothing)
        ' Reading Handle creates the native window if it doesn't exist yet, using the current
        ' style properties. HandleRef keeps this control from being collected until the native
        ' call returns.
        APIWrappers.LoadAnimation(New HandleRef(Me, Handle), fileName)
    End Sub

    ''' <summary>
    ''' The arguments are Short to match the old control's signature and go to StartPlay
    ''' unchanged, including the -1 defaults.
    ''' </summary>
    Public Sub Play(Optional ByVal repeatCount As Short = -1, Optional ByVal startFrame As Short = 0, Optional ByVal endFrame As Short = -1)
        APIWrappers.StartPlay(New HandleRef(Me, Handle), repeatCount, startFrame, endFrame)
    End Sub

    ''' <summary>
    ''' Invalidate runs after unloading so the last frame shown is repainted away instead of
    ''' staying on screen.
    ''' </summary>
    Public Sub Close()
        APIWrappers.UnloadAnimation(New HandleRef(Me, Handle))
        ' force a redraw
        Invalidate()
    End Sub

    Public Sub [Stop]()
        APIWrappers.StopPlay(New HandleRef(Me, Handle))
    End Sub

#End Region

#Region " Standard properties and events "

    ' events
    Public Shadows Event Click As VB6EventHandler
    ''' <summary>
    ''' Each override calls the base first, so WinForms handlers run before the VB6 event. The
    ''' name string given to the dispatcher must match the Shadows event declared just above it.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Shadows Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Localizable(True), Category("Misc"), DefaultValue("")> _
    Public Property [ToolTipText]() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Shadows Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        ' The base Validating handlers run before the VB6 Validate event, and both receive the
        ' same CancelEventArgs.
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Public Shadows Sub SetFocus()
        Focus()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Public Shadows Property [Name]() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property [Index]() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property [Container]() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows ReadOnly Property [Parent]() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Left, Top, Width and Height take and return values in the old control's units and
    ''' convert them to pixels. True is passed for sizes and False for positions. They are
    ''' hidden from the designer, so only the base class's pixel bounds are serialized.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property [Left]() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, Value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property [Top]() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, Value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property [Width]() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, Value, True)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property [Height]() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, Value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, so it can't be passed as a real coordinate.
    ''' Omitted values are read back in the old control's units and converted along with the
    ''' given ones. For example, Move(120) changes only Left and keeps the current top, width
    ''' and height.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' One SetBounds call applies all four values together, so there is a single resize
        ' instead of one per property.
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows ReadOnly Property [hWnd]() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), VB6Annotation(WarningID:=VB6WarningID.[Object])> _
    Public Shadows ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' HelpContextID and WhatsThisHelpID are only stored here. ShowWhatsThis and
    ''' OnHelpRequested pass both to the VB6 help helpers, together with the application's help
    ''' file.
    ''' </summary>
    Private m_HelpContextID As Integer

    ''' <summary>
    ''' Sets or returns a value identifying the topic in this control's Help file to
    ''' be displayed when the contents form of Help is invoked with the
    ''' <see cref="HelpRequested"/> event of the form containing this control.
    ''' </summary>
    <Category("Help"), Localizable(True), DefaultValue(&H0)> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    ''' Gets or sets the identifying number associated with the What's
    ''' This pop-up menu topic in this control's Help file.
    ''' </summary>
    ''' <remarks>
    ''' Set the WhatsThisHelpId property to display help about the particular object
    ''' within a form. The WhatsThisHelpID property is different from the
    ''' HelpContextID property in that WhatsThisHelpID is used to display Help
    ''' for a single control, while the HelpContextID property is used to display
    ''' the form-level Help. In general, each control that has Help text should
    ''' use both HelpContextID and WhatsThisHelpID to reference a topic in the
    ''' Help file. When users click the What's This? button (on the title bar of
    ''' the form) and then click the control, or press F1 with the focus on a
    ''' control, the Help file opens to the topic identified by WhatsThisHelpID.
    ''' For example, if the WhatsThisHelpID property of a TextBox control is
    ''' set to 125, clicking the ? Help button on the form's Title bar or pressing
    ''' F1 or SHIFT+F1, and then clicking on the TextBox, opens the Help file
    ''' and displays Topic 125.
    ''' </remarks>
    <DefaultValue(0), Category("Help"), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    ''' <summary>
    ''' Displays this control's What's This pop-up topic.
    ''' </summary>
    ''' <remarks>
    ''' The What's This Help style is a unique feature of 32-bit Windows 95 and Windows NT.
    ''' It differs from standard Help - which displays a full topic in the Help Viewer -
    ''' by using pop-up Help windows that contain a small amount of information. These Help
    ''' tips are context-sensitive. Multiple pop-ups can be linked so the user can click on
    ''' jump topics within the pop-up Help window. In addition, pop-up Help windows are driven
    ''' off a form and are identified with specific controls. When the user clicks the
    ''' What's This? Help button and then clicks a control (or presses F1 with a control
    ''' active), the associated Help topic appears in a floating window. The user closes the
    ''' pop-up Help window by clicking the mouse button anywhere outside of the pop-up.
    ''' Control-specific Help pop-ups are driven by the WhatsThisHelpID properties in the
    ''' VB controls.
    ''' </remarks>
    Public Shadows Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' VB6 help is tried first. The base handler, and with it any HelpRequested
        ' subscribers, runs only when no VB6 help was shown.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region " Drag and drop support "

    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    Public Shadows Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior"), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' AllowDrop follows the mode, so OLE drag events reach this control for every mode
            ' except vbOLEDropNone.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' WinForms passes no data or position when the pointer leaves. A DragEventArgs with no
    ''' data, zero key state and zero coordinates is built so vbLeave goes through the same
    ''' path. Handlers should not read data or position for vbLeave.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' create a fake DragEventArgs object
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' relay the event to VB6 code
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' relay the event to VB6 code
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private m_DragIcon As System.Drawing.Bitmap = Nothing

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(System.Drawing.Icon), Nothing)> _
    Public Property [DragIcon]() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            m_DragIcon = value
        End Set
    End Property

    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Shadows Property [DragMode]() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' SetDragMode is handed the current mode, the new mode and Control_MouseMoveDD,
            ' the MouseMove handler that checks for automatic dragging.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    Public Shadows Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region

#End Region

#Region " VB6 conversions operators "

    ''' <summary>
    ''' Widening conversions let a VB6Variant be assigned to and from this control type without
    ''' an explicit cast.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Animation
        Return VB6Variant.ConvertToType(Of VB6Animation)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Animation) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Animation)(obj)
    End Operator

#End Region

End Class
