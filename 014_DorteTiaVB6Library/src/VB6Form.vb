Imports System.ComponentModel, System.Drawing.Drawing2D
Imports System.Text.RegularExpressions, System.Text, System.Drawing.Imaging
Imports DorteTia.VB6Library.Events

<DefaultEvent("Load"), VB6Object("VB.Form", DefaultMember:="Controls", _
    InheritedMembers:="ControlBox|Controls|Enabled|Font|Hide|Icon|KeyPreview|Name|ShowInTaskbar|Tag|Refresh", _
    IgnoreMembers:="NegotiateMenus|LockControls", TranslateProperties:="Controls=Controls6")> _
Public Class VB6Form
    Implements IVB6ControlContainer, IVB6ComponentContainer

    Protected Friend HasBeenLoaded As Boolean
    Protected HasBeenActivated As Boolean
    Protected HasBeenClosed As Boolean
    Protected HasBeenDisposed As Boolean

    Friend FormCloseStatus As FormClosingStatus

    '--- runtime properties and fields
    Private m_ObjectIsInitializing As Boolean

    Private Shared m_ShowAccelerators As Boolean
    'remembers whether accelerators need refreshing in OnPaintBackground
    Private Shared AcceleratorsNeedRefresh As Boolean

    Private Shared m_ArrangeLightweightControls As Boolean

    Private m_ResetForegroundParentForm As Boolean = ResetForegroundParentForms
    Private m_AutoDisposeModalForm As Boolean = AutoDisposeModalForms
    Private m_IsSplashScreen As Boolean

    'if False after OnActivated, then the form just regained focus
    Private m_IsFirstActivateEvent As Boolean = True

    'these two are used to discard window messages after the Alt key is pressed
    Public IgnoreUntilThisMsg As Integer
    Public AltKeyHasBeenProcessed As Boolean

    'the form that has received a deactivation message whose event is still pending
    Private Shared DeactivatedFormPending As VB6Form

    ''' <summary>
    ''' The constructor resets state first and runs Form_Initialize_VB6 before InitializeComponent.
    ''' While InitializeComponent runs, ObjectIsInitializing is True: BackColor skips Cls, a
    ''' maximized WindowState is deferred, ScaleLeft and ScaleTop survive scale-mode changes, and
    ''' events are disabled.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'we always need to call this method
        ResetVariables()

        If Not VB6Utils.IsDesignMode Then
            Form_Initialize_VB6()
            'the default value of this property in VB6 forms
            MyBase.BackgroundImageLayout = ImageLayout.None
        End If

        m_ObjectIsInitializing = True
        InitializeComponent()
        m_ObjectIsInitializing = False
    End Sub

    Protected Overridable Sub InitializeComponents()
        'user code here
    End Sub

    Protected Overridable Sub Form_Initialize_VB6()
        'user code here
    End Sub

    'called by Dispose
    Protected Overridable Sub Form_Terminate_VB6()
        'user code here
    End Sub

    Protected Sub ResetVariables()
        m_AutoRedraw = False
        ' m_Components6 is created by its field initializer, which runs before the constructor
        ' body, so it is never Nothing here.
        m_Components6.Clear()
        m_BorderStyle = VBRUN.FormBorderStyleConstants.vbSizable
        m_ControlBox = True
        m_CurrentX = 0
        m_CurrentY = 0
        m_DrawStyle = VBRUN.DrawStyleConstants.vbSolid
        m_DrawWidth = 1
        m_DrawMode = VBRUN.DrawModeConstants.vbCopyPen
        m_FillColor = Color.Black
        m_FillStyle = VBRUN.FillStyleConstants.vbFSTransparent
        m_ForeColor = SystemColors.ControlText
        m_hDC = 0
        m_hDCGraphics = Nothing
        m_HelpContextID = 0
        m_LightweightControls = Nothing
        m_MdiChild = False
        m_MouseIcon = Nothing
        m_MousePointer = VBRUN.MousePointerConstants.vbDefault
        m_Moveable = True
        m_ObjectIsInitializing = False
        m_OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropNone
        m_ScaleMode = VBRUN.ScaleModeConstants.vbTwips
        m_ScaleLeft = 0
        m_ScaleTop = 0
        m_StartUpPosition = VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
        m_TransparentControls = Nothing
        m_WhatsThisHelp = False
        m_WindowState = FormWindowState.Normal
        ' Everything a reload needs is reset here. Show calls this method before
        ' InitializeComponents when a closed form is shown again, and Dispose calls it after
        ' cleanup.
        m_IsFirstActivateEvent = True
        m_DDEHelper = Nothing
        FormIsUnloading = False
        FormIsUnloaded = False
        IgnoreUntilThisMsg = 0
        AltKeyHasBeenProcessed = False
        IgnoreActivate = False
        IgnoreDeactivate = False
        FirstPaintEvent = True
        AutoRedrawContext = Nothing
        AutoRedrawGraphics = Nothing
        AutoRedrawRect = Rectangle.Empty
        PrintFont = Nothing

        'properties that track whether we have been closed/loaded/activated
        HasBeenClosed = False
        HasBeenLoaded = False
        HasBeenActivated = False
    End Sub

    ''' <summary>
    ''' Mono's Application.UseWaitCursor = True sets every open form's Cursor to WaitCursor, and
    ''' False never sets it back. As on .NET, that set leaves the form's own Cursor as it was.
    ''' </summary>
    Public Overrides Property Cursor As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(value As Cursor)
            If value Is Cursors.WaitCursor AndAlso Application.UseWaitCursor Then Return
            MyBase.Cursor = value
        End Set
    End Property

    'True while the form is being initialized
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property ObjectIsInitializing() As Boolean
        Get
            Return m_ObjectIsInitializing
        End Get
        Set(ByVal value As Boolean)
            m_ObjectIsInitializing = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As Form
        Get
            Return Me
        End Get
    End Property

    '---Form-level behavior properties
    'Enables automatic display of accelerators (underlined shortcut letters) on controls.
    Public Shared Property ShowAccelerators() As Boolean
        Get
            Return m_ShowAccelerators
        End Get
        Set(ByVal value As Boolean)
            m_ShowAccelerators = value
            AcceleratorsNeedRefresh = True
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        'this is a costly check, so we do it only when accelerators might change status
        If AcceleratorsNeedRefresh AndAlso (ShowAccelerators Xor APIWrappers.AcceleratorsAreVisible(Me.Handle)) Then
            AcceleratorsNeedRefresh = False
            APIWrappers.ShowAccelerators(Me.Handle, ShowAccelerators)
            AcceleratorsNeedRefresh = False
        End If
    End Sub

    ''' <summary>
    ''' When True, ensures that lightweight controls always remain on top of other controls. Default value is False.
    ''' </summary>
    Public Shared Property ArrangeLightweightControls() As Boolean
        Get
            Return m_ArrangeLightweightControls
        End Get
        Set(ByVal Value As Boolean)
            m_ArrangeLightweightControls = Value
        End Set
    End Property

    Private Shared m_ResetForegroundParentForms As Boolean = False
    Private Shared m_AutoDisposeModalForms As Boolean = True

    ''' <summary>
    ''' When False, modal child forms don't reset the foreground window when closed.
    ''' </summary>
    ''' <remarks>Default value is False.</remarks>
    Public Shared Property ResetForegroundParentForms() As Boolean
        Get
            Return m_ResetForegroundParentForms
        End Get
        Set(ByVal value As Boolean)
            m_ResetForegroundParentForms = value
        End Set
    End Property

    ''' <summary>
    ''' When True, modal child forms are automatically disposed when they close. 
    ''' </summary>
    ''' <remarks>Default value is True.</remarks>
    Public Shared Property AutoDisposeModalForms() As Boolean
        Get
            Return m_AutoDisposeModalForms
        End Get
        Set(ByVal value As Boolean)
            m_AutoDisposeModalForms = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ResetForegroundParentForm() As Boolean
        Get
            Return m_ResetForegroundParentForm
        End Get
        Set(ByVal value As Boolean)
            m_ResetForegroundParentForm = value
        End Set
    End Property

    ''' <summary>
    ''' If True, the form is automatically disposed when closed. Only works with modal forms.
    ''' </summary>
    ''' <remarks>
    ''' Default value of this property is based on the VB6Form.AutoDisposeModalForms value.
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AutoDisposeModalForm() As Boolean
        Get
            Return m_AutoDisposeModalForm
        End Get
        Set(ByVal Value As Boolean)
            m_AutoDisposeModalForm = Value
        End Set
    End Property

    ''' <summary>
    ''' True if this form is used as a splash screen.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property IsSplashScreen() As Boolean
        Get
            Return m_IsSplashScreen
        End Get
        Set(ByVal Value As Boolean)
            m_IsSplashScreen = Value
        End Set
    End Property

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Const CS_EX_COMPOSITED As Int32 = &H2000000

            Dim cp As CreateParams = MyBase.CreateParams
            ' WS_EX_COMPOSITED is never applied in design mode.
            If VB6Config.UseExCompositeStyle AndAlso Not VB6Utils.IsDesignMode Then
                'composited painting avoids flickering when the form is refreshed after its child controls
                cp.ExStyle = cp.ExStyle Or CS_EX_COMPOSITED
            End If
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' True until the first Activate event has been processed.
    ''' </summary>
    Protected ReadOnly Property IsFirstActivateEvent() As Boolean
        Get
            Return m_IsFirstActivateEvent
        End Get
    End Property

    ''' <returns>True if the form has been closed, disposed or unloaded.</returns>
    Protected ReadOnly Property FormIsUnavailable() As Boolean
        Get
            Return HasBeenClosed OrElse HasBeenDisposed OrElse FormIsUnloaded OrElse Me.IsDisposed
        End Get
    End Property

    ''' <remarks>
    ''' After the Alt key is pressed, messages are discarded until the expected message arrives;
    ''' activation messages are tracked to raise the VB6 Activate, Deactivate, GotFocus and LostFocus events,
    ''' and non-moveable forms ignore move requests.
    ''' </remarks>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If VB6Utils.IsDesignMode Then
            MyBase.WndProc(m)
            Return
        End If

        ' Runs at most once per load cycle: AltKeyHasBeenProcessed stays True until
        ' ResetVariables. While IgnoreUntilThisMsg is nonzero, every message is dropped, including
        ' the target message itself.
        If Not VB6Config.IgnoreAltKeyInMdiParent AndAlso Not AltKeyHasBeenProcessed AndAlso _
            m.Msg = &H128 AndAlso ModifierKeys = Keys.Alt Then
            'WM_UPDATEUISTATE with the Alt key pressed: ignore messages until WM_ERASEBKGND
            IgnoreUntilThisMsg = &H14
            AltKeyHasBeenProcessed = True
        ElseIf IgnoreUntilThisMsg <> 0 Then
            If m.Msg = IgnoreUntilThisMsg Then IgnoreUntilThisMsg = 0
            Return
        End If

        Select Case m.Msg
            Case &H6    'WM_ACTIVATE
                If FormIsUnavailable Then Return
                ' LParam holds the handle of the other window in the activation change.
                ' Deactivation is deferred only when that handle is zero.
                If m.LParam = IntPtr.Zero Then
                    If m.WParam = IntPtr.Zero Then
                        'form is deactivated; the Deactivate event is raised when the next form is activated
                        IgnoreDeactivate = True
                        DeactivatedFormPending = Me
                    ElseIf Not DeactivatedFormPending Is Nothing Then
                        ' The pending form being reactivated means there was no real switch to
                        ' another form, so neither Deactivate nor Activate is raised.
                        If DeactivatedFormPending Is Me Then
                            'the form has been deactivated and reactivated: ignore the Activate event
                            IgnoreActivate = True
                        Else
                            'send the pending deactivate event to the form that was deactivated
                            If Not DeactivatedFormPending.FormIsUnavailable Then
                                If Not VB6Utils.HasFocusableChildControls(DeactivatedFormPending) Then
                                    VB6Utils.DispatchEvent(DeactivatedFormPending, "LostFocus")
                                End If
                                VB6Utils.DispatchEvent(DeactivatedFormPending, "Deactivate")
                            End If
                            ' The pending deactivation is delivered at most once.
                            DeactivatedFormPending = Nothing
                        End If
                    End If
                End If
            Case &H10   'WM_CLOSE
                ' Only a close that is not already marked as coming from code is marked as a UI
                ' close.
                If FormCloseStatus = FormClosingStatus.NonClosing Then FormCloseStatus = FormClosingStatus.ClosingByUI
                IgnoreDeactivate = True
            Case &H112  'WM_SYSCOMMAND
                'a non-moveable form ignores the SC_MOVE command
                If Moveable = False AndAlso m.WParam.ToInt32 = &HF010 Then Exit Sub
            Case &HA1   'WM_NCLBUTTONDOWN
                'a non-moveable form can't be dragged by its caption (HTCAPTION)
                If Moveable = False AndAlso m.WParam.ToInt32 = &H2 Then Exit Sub
        End Select
        MyBase.WndProc(m)
    End Sub

    '-----------------------------------------------------------------------------------
    ' Container interface, used by VB6Controls that act also as containers (Frame)
    '-----------------------------------------------------------------------------------

    Private m_Components6 As New List(Of Component)

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Components6() As List(Of Component) Implements IVB6ComponentContainer.Components6
        Get
            Return m_Components6
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ComponentsNET() As IContainer Implements IVB6ComponentContainer.ComponentsNET
        Get
            Return Me.components
        End Get
    End Property

    Private ReadOnly Property TooltipControl() As ToolTip Implements IVB6ComponentContainer.TooltipControl
        Get
            Return Me.ToolTip1
        End Get
    End Property

    Public Function EventsAreDisabled() As Boolean Implements IVB6ComponentContainer.EventsAreDisabled
        ' Events are suppressed in the designer, during InitializeComponent, while
        ' Application.Exit closes forms, and once the form has been unloaded.
        Return VB6Utils.IsDesignMode OrElse Me.ObjectIsInitializing OrElse _
            VB6Form.ApplicationIsExiting OrElse Me.FormIsUnloaded
    End Function

    '-----------------------------------------------------------------------------------
    ' Code to support containment of Lightweight and Transparent controls
    '-----------------------------------------------------------------------------------

    Private m_TransparentControls As List(Of IVB6TransparentControl)

    Protected Friend Property TransparentControls() As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            ' The cache field is passed in. Clearing it makes the next read rebuild the list from
            ' Controls.
            Return VB6Utils.GetTransparentControls(m_TransparentControls, Me.Controls)
        End Get
        Set(ByVal Value As List(Of IVB6TransparentControl))
            m_TransparentControls = Value
        End Set
    End Property

    'resets the cached list of transparent controls when an image or a label is added or removed
    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        ' Only VB6Image and VB6Label changes drop the cached transparent-control list.
        If (TypeOf e.Control Is VB6Image) OrElse (TypeOf e.Control Is VB6Label) Then
            m_TransparentControls = Nothing
        End If
    End Sub

    Private m_LightweightControls As List(Of VB6LightweightControl)

    Friend Property LightweightControls() As List(Of VB6LightweightControl) Implements IVB6ComponentContainer.LightweightControls
        Get
            ' The list is built on first use. Assigning Nothing forces a rebuild on the next read.
            If m_LightweightControls Is Nothing Then
                m_LightweightControls = VB6Utils.GetLightweightControls(Me)
            End If
            Return m_LightweightControls
        End Get
        Set(ByVal Value As List(Of VB6LightweightControl))
            m_LightweightControls = Value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property Controls6() As VB6ControlCollection Implements IVB6ComponentContainer.Controls6
        Get
            ' A new wrapper is created on every read, so Count builds one per call.
            Return New VB6ControlCollection(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Count() As Short
        Get
            Return CShort(Controls6.Count)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property ActiveControl() As Object
        Get
            Return MyBase.ActiveControl
        End Get
    End Property

    <Category("Appearannce"), DefaultValue(GetType(Drawing.Icon), Nothing), _
    VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    Public Overloads Property Icon() As Drawing.Icon
        Get
            Return MyBase.Icon
        End Get
        Set(ByVal value As Drawing.Icon)
            MyBase.Icon = value
        End Set
    End Property

    Overloads Sub PopupMenu(ByVal menu As VB6Menu, _
        Optional ByVal flags As VBRUN.MenuControlConstants = VBRUN.MenuControlConstants.vbPopupMenuLeftAlign, _
        Optional ByVal x As Single = Single.MinValue, Optional ByVal y As Single = Single.MinValue, _
        Optional ByVal boldCommand As Object = Nothing)
        'when x or y coordinates are omitted, the popup menu is displayed at the mouse location
        Dim popupLocation As Point = Me.PointToClient(MousePosition)
        ' Both coordinates are required. If only one is given, the menu opens at the mouse
        ' position.
        If x <> Single.MinValue AndAlso y <> Single.MinValue Then
            popupLocation = Me.ScaleCoordsToPixels(x, y, False, False)
        End If

        VB6Utils.ShowPopupMenu(Me, menu, flags, popupLocation, boldCommand)
    End Sub

    '-----------------------------------------------------------------------------------
    ' Placement and size
    '-----------------------------------------------------------------------------------

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Left() As Single
        Get
            ' Left, Top, Width and Height are always in twips, whatever ScaleMode is in effect.
            ' Setters round to whole pixels with CInt; for example, 1500 twips at 15 twips per
            ' pixel becomes 100.
            Return ScaleX(MyBase.Left, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal Value As Single)
            MyBase.Left = CInt(ScaleX(Value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Top() As Single
        Get
            Return ScaleY(MyBase.Top, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal Value As Single)
            MyBase.Top = CInt(ScaleY(Value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Width() As Single
        Get
            Return ScaleX(MyBase.Width, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal Value As Single)
            MyBase.Width = CInt(ScaleX(Value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Height() As Single
        Get
            Return ScaleY(MyBase.Height, VBRUN.ScaleModeConstants.vbPixels, VBRUN.ScaleModeConstants.vbTwips)
        End Get
        Set(ByVal Value As Single)
            MyBase.Height = CInt(ScaleY(Value, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels))
        End Set
    End Property

    Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
        Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, so each missing value keeps the current twips
        ' value.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        Me.SetBounds(CInt(ScaleX(left, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)), _
            CInt(ScaleY(top, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)), _
            CInt(ScaleX(width, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)), _
            CInt(ScaleY(height, VBRUN.ScaleModeConstants.vbTwips, VBRUN.ScaleModeConstants.vbPixels)))
    End Sub

    Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    '-----------------------------------------------------------------------------------
    ' Must take into account ControlBox and Caption properties
    ' in deciding which border to display
    '-----------------------------------------------------------------------------------

    Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            UpdateFormBorder(BorderStyle)
        End Set
    End Property

    Private m_ControlBox As Boolean
    Private m_BorderStyle As VBRUN.FormBorderStyleConstants = VBRUN.FormBorderStyleConstants.vbSizable

    <Category("Appearance"), Browsable(True), DefaultValue(True)> _
    <Localizable(True), RefreshProperties(RefreshProperties.All)> _
    Property ControlBox() As Boolean
        Get
            Return m_ControlBox
        End Get
        Set(ByVal Value As Boolean)
            m_ControlBox = Value
            UpdateFormBorder(BorderStyle)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property FormBorderStyle() As FormBorderStyle
        Get
            Return MyBase.FormBorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.FormBorderStyle)
            'we accept this assignment without complaining,
            'but do NOT update the matching BorderStyle property
            MyBase.FormBorderStyle = value
        End Set
    End Property

    Overloads Property BorderStyle() As VBRUN.FormBorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As VBRUN.FormBorderStyleConstants)
            ' UpdateFormBorder runs before the value is stored. If it rejects the value,
            ' BorderStyle keeps its previous value.
            UpdateFormBorder(Value)
            m_BorderStyle = Value
        End Set
    End Property

    Private Sub UpdateFormBorder(ByVal vb6Style As VBRUN.FormBorderStyleConstants)
        Dim hasMainMenu As Boolean = (Me.MainMenuStrip IsNot Nothing)
        'in design mode, the only thing that counts is the BorderStyle property
        If Not VB6Utils.IsDesignMode Then
            ' In design mode the chosen style is applied unchanged. At run time, a borderless form
            ' with a menu gets a single fixed border when it has a caption or a control box. A
            ' fixed form with neither caption nor control box loses its border.
            If vb6Style = VBRUN.FormBorderStyleConstants.vbBSNone AndAlso hasMainMenu AndAlso (ControlBox OrElse Caption.Length > 0) Then
                'a borderless form with a menu displays its caption and control box
                vb6Style = VBRUN.FormBorderStyleConstants.vbFixedSingle
            ElseIf (Not ControlBox AndAlso Caption.Length = 0) AndAlso _
                (vb6Style = VBRUN.FormBorderStyleConstants.vbFixedToolWindow Or vb6Style = VBRUN.FormBorderStyleConstants.vbFixedSingle) Then
                'without control box and caption, fixed forms have no border
                vb6Style = VBRUN.FormBorderStyleConstants.vbBSNone
            End If
        End If

        Dim formBS As System.Windows.Forms.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Select Case vb6Style
            Case VBRUN.FormBorderStyleConstants.vbBSNone
                formBS = System.Windows.Forms.FormBorderStyle.None
            Case VBRUN.FormBorderStyleConstants.vbFixedSingle
                formBS = System.Windows.Forms.FormBorderStyle.FixedSingle
            Case VBRUN.FormBorderStyleConstants.vbSizable
                formBS = System.Windows.Forms.FormBorderStyle.Sizable
            Case VBRUN.FormBorderStyleConstants.vbFixedDouble
                ' FixedDouble always hides the minimize and maximize buttons. The MaxButton and
                ' MinButton setters skip the native buttons in this style, so their stored values
                ' survive a later style change.
                formBS = System.Windows.Forms.FormBorderStyle.FixedDialog
                'vbFixedDouble implies MaximizeBox = MinimizeBox = False
                Me.MinimizeBox = False
                MyBase.MaximizeBox = False
            Case VBRUN.FormBorderStyleConstants.vbFixedToolWindow
                formBS = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Case VBRUN.FormBorderStyleConstants.vbSizableToolWindow
                formBS = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            Case Else
                VB6Errors.InvalidPropertyValue(Nothing)
        End Select

        ' Native properties are set only when the border or the control box differs, so calls with
        ' no effect change nothing in the window.
        If MyBase.FormBorderStyle <> formBS OrElse MyBase.ControlBox <> ControlBox Then
            MyBase.FormBorderStyle = formBS
            'the control box is assigned only if the form has a border
            If formBS <> System.Windows.Forms.FormBorderStyle.None Then MyBase.ControlBox = ControlBox
            ' Any style other than FixedDouble restores the buttons from the stored MinButton and
            ' MaxButton values, undoing an earlier FixedDouble.
            If vb6Style <> VBRUN.FormBorderStyleConstants.vbFixedDouble Then
                'must ensure that maximize, minimize buttons are preserved
                If MinimizeBox <> MinButton Then MinimizeBox = MinButton
                If MyBase.MaximizeBox <> MaxButton Then MyBase.MaximizeBox = MaxButton
            End If
        End If
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6BinaryProperty(VB6BinaryFormat.ByteArray0), Browsable(False)> _
    Overloads Property Picture() As Image
        Get
            Return Me.BackgroundImage
        End Get
        Set(ByVal Value As Image)
            ' ClearGraphics may refresh the form synchronously, and OnPaint sets this flag when it
            ' raises Paint. The form is invalidated explicitly only if no paint happened.
            PaintEventFired = False
            Me.BackgroundImage = Value
            ClearGraphics(False)
            'if the Paint event wasn't raised, we must invalidate the form
            If Not PaintEventFired Then
                InvalidateMe()
            End If
        End Set
    End Property

    Private Sub RenderPicture()
        If Picture Is Nothing Then Return

        ' When the VB6 layout is None, metafiles are stretched to the form and other pictures are
        ' drawn at their own size. This class's BackgroundImageLayout is stored apart from the
        ' base property and is pushed to it only when they differ.
        If BackgroundImageLayout = ImageLayout.None Then
            'metafiles are stretched, other images are not scaled
            Dim newLayout As ImageLayout = Functions.IIF(TypeOf Picture Is System.Drawing.Imaging.Metafile, ImageLayout.Stretch, ImageLayout.None)
            If newLayout <> MyBase.BackgroundImageLayout Then
                MyBase.BackgroundImageLayout = newLayout
            End If
        ElseIf MyBase.BackgroundImageLayout <> BackgroundImageLayout Then
            MyBase.BackgroundImageLayout = BackgroundImageLayout
        End If

        Dim borderSize As Size = VB6Utils.GetBorderSize(Me)

        Dim gr As Graphics = AllocateGraphics(Nothing)
        If AutoRedraw Then
            ' With AutoRedraw, the picture is drawn into the persistent layer at the window size
            ' minus the borders, then lightweight controls are drawn over it.
            gr.DrawImage(Picture, 0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
            VB6Utils.RefreshLightweightControls(Me, gr)
        Else
            'draw the AutoRedrawGraphics layer (only if not empty)
            RenderAutoRedrawGraphics(gr)
        End If
        ReleaseGraphics(gr)
        'ensure the area is repainted
        InvalidateMe()
    End Sub

    Private Sub DrawPicture(ByVal gr As Graphics)
        If Picture Is Nothing Then Return

        Select Case BackgroundImageLayout
            Case ImageLayout.None
                gr.DrawImage(Picture, 0, 0, Picture.Width, Picture.Height)
            Case ImageLayout.Tile
                Dim ii As New ImageAttributes
                ii.SetWrapMode(WrapMode.Tile)
                gr.DrawImage(Picture, Me.DisplayRectangle, 0, 0, DisplayRectangle.Width, DisplayRectangle.Height, GraphicsUnit.Pixel, ii)
            Case ImageLayout.Center
                ' Pictures larger than the area get negative offsets and are clipped equally on
                ' both sides.
                Dim x As Integer = (DisplayRectangle.Width - Picture.Width) \ 2
                Dim y As Integer = (DisplayRectangle.Height - Picture.Height) \ 2
                gr.DrawImage(Picture, x, y, Picture.Width, Picture.Height)
            Case ImageLayout.Stretch
                gr.DrawImage(Picture, 0, 0, DisplayRectangle.Width, DisplayRectangle.Height)
            Case ImageLayout.Zoom
                ' Zoom fits the whole picture and keeps its proportions. Example: a 200x100
                ' picture in a 300x300 area gives w = 600, which is too wide, so w = 300 and h =
                ' 150, centred at (0, 75).
                Dim w As Integer = (Picture.Width * DisplayRectangle.Height) \ Picture.Height
                Dim h As Integer = DisplayRectangle.Height
                If w > DisplayRectangle.Width Then
                    w = DisplayRectangle.Width
                    h = (Picture.Height * DisplayRectangle.Width) \ Picture.Width
                End If
                Dim x As Integer = (DisplayRectangle.Width - w) \ 2
                Dim y As Integer = (DisplayRectangle.Height - h) \ 2
                gr.DrawImage(Picture, x, y, w, h)
        End Select
    End Sub

    Private Function RenderAutoRedrawGraphics(ByVal gr As Graphics) As Boolean
        If AutoRedrawGraphics Is Nothing Then Return False

        'the hDC must be released while the cached surface is rendered
        If m_hDC <> 0 Then m_hDCGraphics.ReleaseHdc()
        AutoRedrawGraphics.Render(gr)
        If m_hDC <> 0 Then m_hDC = m_hDCGraphics.GetHdc().ToInt32()

        Return True
    End Function

    Private m_BackgroundImageLayout As ImageLayout = ImageLayout.None
    <DefaultValue(GetType(ImageLayout), "0")> _
    Overloads Property BackgroundImageLayout() As ImageLayout
        Get
            Return m_BackgroundImageLayout
        End Get
        Set(ByVal value As ImageLayout)
            m_BackgroundImageLayout = value
            RenderPicture()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Image() As Image
        Get
            If VB6Utils.IsDesignMode Then Return Nothing

            'first ensure that the current graphic surface is rendered
            Dim prevValue As Boolean = Me.AutoRedraw
            ' AutoRedraw is switched on so that the current surface has a persistent layer to
            ' copy. The previous value is restored before the bitmap is returned.
            Me.AutoRedraw = True
            Dim gr As Graphics = AllocateGraphics(Nothing)
            Dim bit As New Bitmap(AutoRedrawRect.Width, AutoRedrawRect.Height, gr)
            Using tmpGr As Graphics = Graphics.FromImage(bit)
                'copy what is visible in the form
                APIWrappers.CopyGraphics(gr, tmpGr, AutoRedrawRect)
            End Using
            Me.AutoRedraw = prevValue

            Return bit
        End Get
    End Property

    '-----------------------------------------------------------
    'Form style and maximize, minimize buttons' state
    '-----------------------------------------------------------

    Private m_MaxButton As Boolean = True
    <DefaultValue(True)> _
    Property MaxButton() As Boolean
        Get
            Return m_MaxButton
        End Get
        Set(ByVal Value As Boolean)
            ' In the FixedDouble style, only the stored value changes. UpdateFormBorder applies it
            ' to the native button after a style change.
            m_MaxButton = Value
            'don't change the underlying button's state if the border style is FixedDouble
            If BorderStyle <> VBRUN.FormBorderStyleConstants.vbFixedDouble Then
                MyBase.MaximizeBox = Value
            End If
        End Set
    End Property

    Private m_MinButton As Boolean = True
    <DefaultValue(True)> _
    Property MinButton() As Boolean
        Get
            Return m_MinButton
        End Get
        Set(ByVal Value As Boolean)
            m_MinButton = Value
            'don't change the underlying button's state if the border style is FixedDouble
            If BorderStyle <> VBRUN.FormBorderStyleConstants.vbFixedDouble Then
                MinimizeBox = Value
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property MaximizeBox() As Boolean
        Get
            Return MyBase.MaximizeBox
        End Get
        Set(ByVal value As Boolean)
            MyBase.MaximizeBox = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property MinimzeBox() As Boolean
        Get
            Return Me.MinimizeBox
        End Get
        Set(ByVal Value As Boolean)
            Me.MinimizeBox = Value
        End Set
    End Property

    '----------------------------------------------
    'Form positioning properties
    '----------------------------------------------

    Private m_MdiChild As Boolean
    <Category("Behavior"), DefaultValue(False)> _
    Property MDIChild() As Boolean
        Get
            ' At run time, the real MDI state is reported. The stored value is used only by the
            ' designer.
            If VB6Utils.IsDesignMode Then Return m_MdiChild
            Return IsMdiChild
        End Get
        Set(ByVal Value As Boolean)
            m_MdiChild = Value
            If VB6Utils.IsDesignMode Then Return

            If Value Then
                ' Setting True always attaches the form to the single VB6MdiForm.Instance.
                MdiParent = VB6MdiForm.Instance
            Else
                MdiParent = Nothing
            End If
        End Set
    End Property

    Private m_Moveable As Boolean = True
    <Category("Behavior"), DefaultValue(True)> _
    Property Moveable() As Boolean
        Get
            Return m_Moveable
        End Get
        Set(ByVal Value As Boolean)
            m_Moveable = Value
        End Set
    End Property

    Private m_StartUpPosition As VBRUN.StartUpPositionConstants = VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property StartUpPosition() As VBRUN.StartUpPositionConstants
        Get
            Return m_StartUpPosition
        End Get
        Set(ByVal Value As VBRUN.StartUpPositionConstants)
            Dim startPos As FormStartPosition = FormStartPosition.Manual
            Select Case Value
                Case VBRUN.StartUpPositionConstants.vbStartUpManual
                    startPos = FormStartPosition.Manual
                Case VBRUN.StartUpPositionConstants.vbStartUpOwner
                    ' vbStartUpOwner maps to CenterParent. Show and OnLoad center the form
                    ' themselves because Show ignores that setting.
                    startPos = FormStartPosition.CenterParent
                Case VBRUN.StartUpPositionConstants.vbStartUpScreen
                    startPos = FormStartPosition.CenterScreen
                Case VBRUN.StartUpPositionConstants.vbStartUpWindowsDefault
                    startPos = FormStartPosition.WindowsDefaultLocation
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            m_StartUpPosition = Value
            'modify the native property as well
            StartPosition = startPos
        End Set
    End Property

    Private m_WindowState As FormWindowState = FormWindowState.Normal
    'flag set when the form is being initialized and its state is set to maximized: the
    'WindowState is assigned when the form becomes visible
    Private isWindowStatePending As Boolean = False
    <DefaultValue(GetType(FormWindowState), "0")> _
    Overloads Property WindowState() As System.Windows.Forms.FormWindowState
        Get
            'the stored value is returned when the form isn't visible yet
            If VB6Utils.IsDesignMode OrElse Not Me.Visible Then Return m_WindowState
            Return MyBase.WindowState
        End Get
        Set(ByVal value As System.Windows.Forms.FormWindowState)
            m_WindowState = value
            'avoid setting the native property in design mode
            If VB6Utils.IsDesignMode Then Return
            ' Maximizing during InitializeComponent is deferred. OnVisibleChanged applies the
            ' stored state when the form first changes visibility. Other states are applied at
            ' once.
            If ObjectIsInitializing AndAlso value = System.Windows.Forms.FormWindowState.Maximized Then
                isWindowStatePending = True
            Else
                MyBase.WindowState = value
            End If
        End Set
    End Property

    '---------------------------------------------------
    'Form scaling methods and properties
    '--------------------------------------------------

    Private RatioX As Single = SupportMethods.TwipsPerPixelX()
    Private RatioY As Single = SupportMethods.TwipsPerPixelY()
    Private m_ScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips

    <Category("Scale"), DefaultValue(GetType(VBRUN.ScaleModeConstants), "1")> _
    Public Property ScaleMode() As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return m_ScaleMode
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
            SetUserScaleMode(value)
        End Set
    End Property

    Private m_ScaleLeft As Single = 0
    <Category("Scale"), DefaultValue(0.0F)> _
    Public Property ScaleLeft() As Single
        Get
            Return m_ScaleLeft
        End Get
        Set(ByVal value As Single)
            ' SetUserScaleMode must run before the value is stored. Switching from another mode
            ' clears m_ScaleLeft, which would otherwise overwrite the new value.
            If value = ScaleLeft Then Return
            'force the mode to User
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            m_ScaleLeft = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleLeft() As Boolean
        Return (Me.ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso Me.ScaleLeft <> 0)
    End Function

    Private m_ScaleTop As Single = 0
    <Category("Scale"), DefaultValue(0.0F)> _
    Public Property ScaleTop() As Single
        Get
            Return m_ScaleTop
        End Get
        Set(ByVal value As Single)
            ' Same order as ScaleLeft: the mode switch may zero m_ScaleTop, so the value is stored
            ' afterwards.
            If value = ScaleTop Then Return
            'force the mode to User
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            m_ScaleTop = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleTop() As Boolean
        Return (Me.ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso Me.ScaleTop <> 0)
    End Function

    <Category("Scale")> _
    Public Property ScaleWidth() As Single
        Get
            Return Me.ClientRectangle.Width * RatioX
        End Get
        Set(ByVal value As Single)
            If value = ScaleWidth Then Return
            'force the mode to user
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            ' Units per pixel. Example: ScaleWidth = 100 on a client area 400 pixels wide gives
            ' RatioX = 0.25, so pixel 200 maps to 50. A negative width flips the axis.
            RatioX = value / Me.ClientRectangle.Width
            SaveScaleWidth = value
        End Set
    End Property

    Private SaveScaleWidth As Single
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleWidth() As Boolean
        Return (Me.ScaleMode = VBRUN.ScaleModeConstants.vbUser)
    End Function

    <Category("Scale")> _
    Public Property ScaleHeight() As Single
        Get
            ' The main menu height is removed, so ScaleHeight covers only the drawable area below
            ' the menu.
            Return (Me.ClientRectangle.Height - VB6Utils.GetMainMenuHeight(Me)) * RatioY
        End Get
        Set(ByVal value As Single)
            If value = ScaleHeight Then Return
            'force the mode to user
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
            RatioY = value / (Me.ClientRectangle.Height - VB6Utils.GetMainMenuHeight(Me))
            SaveScaleHeight = value
        End Set
    End Property

    Private SaveScaleHeight As Single
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleHeight() As Boolean
        Return (Me.ScaleMode = VBRUN.ScaleModeConstants.vbUser)
    End Function

    'set the RatioX and RatioY to the new value; raises an error when newScaleMode is vbHimetric
    Private Sub SetUserScaleMode(Optional ByVal newScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbUser)
        ' Himetric is rejected as a form scale mode, although ScaleX and ScaleY accept it as a
        ' source unit.
        If newScaleMode = VBRUN.ScaleModeConstants.vbHimetric Then
            VB6Errors.InvalidPropertyValue(Nothing)
        End If
        Dim oldScaleMode As Integer = CInt(Me.ScaleMode)
        ' The mode is stored before the design-mode check, so the designer keeps the value even
        ' though no ratios are recomputed there.
        m_ScaleMode = newScaleMode

        'update the internal RatioX/RatioY, ScaleLeft, ScaleTop variables, but not in design mode
        If VB6Utils.IsDesignMode Then Return
        If oldScaleMode = newScaleMode Then Return

        ' Outside initialization, a mode change moves the origin back to 0,0. During
        ' InitializeComponent, the serialized ScaleLeft and ScaleTop must survive whatever order
        ' their assignments arrive in.
        If Not ObjectIsInitializing Then
            m_ScaleLeft = 0
            m_ScaleTop = 0
        End If

        ' Switching to vbUser keeps the current ratios. Coordinates keep their meaning until
        ' ScaleWidth or ScaleHeight sets new ones.
        If newScaleMode <> VBRUN.ScaleModeConstants.vbUser Then
            RatioX = VB6Utils.UnitToPixelRatio(CInt(newScaleMode), True)
            RatioY = VB6Utils.UnitToPixelRatio(CInt(newScaleMode), False)
        End If
    End Sub

    Private Sub ContainerInvalidate() Implements IVB6ControlContainer.Invalidate
        InvalidateMe()
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Scale(ByVal ParamArray args As Single())
        ' With no arguments, Scale goes back to twips; otherwise exactly four corner values are
        ' required.
        If args.Length = 0 Then
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbTwips)
        ElseIf args.Length = 4 Then
            ScaleLeft = args(0)
            ScaleTop = args(1)
            ' Widths come from corner differences. Example: Scale(0, 100, 100, 0) gives
            ' ScaleHeight = -100, so y grows upwards. ScaleLeft is assigned first so that its mode
            ' switch happens before the other values are set.
            ScaleWidth = args(2) - args(0)
            ScaleHeight = args(3) - args(1)
        Else
            Throw New ArgumentException("Invalid number of arguments")
        End If
    End Sub

    'returns 'width' converted from the fromScale to the toScale mode
    Public Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, _
        Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return ScaleXY(width, fromScale, toScale, True)
    End Function

    Public Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, _
        Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return ScaleXY(height, fromScale, toScale, False)
    End Function

    'common code for ScaleX and ScaleY
    Private Function ScaleXY(ByVal value As Single, ByVal fromScale As Integer, _
        ByVal toScale As Integer, ByVal xAxis As Boolean) As Single
        If Me.DesignMode Then Return value
        ' When both scales are omitted, the value is taken as himetric and converted to the
        ' current ScaleMode.
        If fromScale < 0 AndAlso toScale < 0 Then
            'if both scales are omitted, the value is assumed to be in himetric units
            fromScale = CInt(VBRUN.ScaleModeConstants.vbHimetric)
            toScale = CInt(Me.ScaleMode)
        ElseIf fromScale < 0 Then
            fromScale = CInt(Me.ScaleMode)
        ElseIf toScale < 0 Then
            toScale = CInt(Me.ScaleMode)
        ElseIf fromScale < 0 OrElse toScale < 0 Then
            Err.Raise(448)
        End If

        ' Divides by the source ratio to get pixels, then multiplies by the target ratio. Example:
        ' with ratios of 15 and 1, a value of 1500 becomes 100 pixels and then 100.
        Return value / VB6Utils.UnitToPixelRatio(fromScale, xAxis, Me) * VB6Utils.UnitToPixelRatio(toScale, xAxis, Me)
    End Function

    'x conversion methods subtract/add the ScaleLeft value (0 by default)
    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer
        ' Positions are offset by ScaleLeft; sizes are not. Example: RatioX = 15 and ScaleLeft =
        ' 300 turn x = 1800 into 100 pixels.
        If Not isSize Then x -= ScaleLeft
        Return CInt(x / RatioX)
    End Function

    Private Function ContainerToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return Me.ToPixelsX(x, isSize)
    End Function

    'y conversion methods subtract/add the ScaleTop value (0 by default)
    Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer
        If Not isSize Then y -= ScaleTop
        Dim retValue As Integer = CInt(y / RatioY)
        ' Positions are shifted down by the main menu height because the menu strip occupies the
        ' top of the client area. Sizes and callers passing ignoreMenu are not shifted.
        If Not isSize AndAlso Not ignoreMenu Then retValue += VB6Utils.GetMainMenuHeight(Me)
        Return retValue
    End Function

    Private Function ContainerToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return Me.ToPixelsY(y, isSize, ignoreMenu)
    End Function

    Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single
        Dim retValue As Single = x * RatioX
        If Not isSize Then retValue += ScaleLeft
        Return retValue
    End Function

    Private Function ContainerFromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return Me.FromPixelsX(x, isSize)
    End Function

    Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single
        ' The inverse of ToPixelsY: the menu height is removed before scaling, and ScaleTop is
        ' added afterwards.
        If Not isSize AndAlso Not ignoreMenu Then y -= VB6Utils.GetMainMenuHeight(Me)
        Dim retValue As Single = y * RatioY
        If Not isSize Then retValue += ScaleTop
        Return retValue
    End Function

    Private Function ContainerFromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return Me.FromPixelsY(y, isSize, ignoreMenu)
    End Function

    Friend Overloads Function ScaleCoordsToPixels(ByVal x As Single, ByVal y As Single, Optional ByVal isSize As Boolean = False, _
        Optional ByVal ignoreMenu As Boolean = False) As Point
        Dim xPix As Integer = ToPixelsX(x, isSize)
        Dim yPix As Integer = ToPixelsY(y, isSize, ignoreMenu)
        Return New Point(xPix, yPix)
    End Function

    Friend Overloads Function PixelsToScaleCoords(ByVal x As Integer, ByVal y As Integer, Optional ByVal isSize As Boolean = False, _
        Optional ByVal ignoreMenu As Boolean = False) As PointF
        Dim xCoord As Single = FromPixelsX(x, isSize)
        Dim yCoord As Single = FromPixelsY(y, isSize, ignoreMenu)
        Return New PointF(xCoord, yCoord)
    End Function

    <Category("Behavior"), DefaultValue(False)> _
    Overloads Property DoubleBuffered() As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
        Set(ByVal Value As Boolean)
            MyBase.DoubleBuffered = Value
        End Set
    End Property

    Private DoubleBufferContext As BufferedGraphicsContext
    Private DoubleBufferGraphics As BufferedGraphics
    Private DoubleBufferRect As Rectangle
    Private UseDoubleBufferGraphics As Boolean

    Private m_AutoRedraw As Boolean

    Protected AutoRedrawContext As BufferedGraphicsContext
    Protected AutoRedrawGraphics As BufferedGraphics
    Protected AutoRedrawRect As Rectangle

    Friend ChildrenMustIgnoreEraseBackground As Boolean

    <Category("Behavior"), DefaultValue(False)> _
    Property AutoRedraw() As Boolean
        Get
            Return m_AutoRedraw
        End Get
        Set(ByVal Value As Boolean)
            m_AutoRedraw = Value
        End Set
    End Property

    'clears the form's surface; child controls are notified so they don't cache their background
    Private Sub ClearGraphics(ByVal preserveSavedGraphics As Boolean)
        ' Child controls read this flag while the parent surface is cleared. It is reset only at
        ' the end, so the whole redraw counts as one operation.
        ChildrenMustIgnoreEraseBackground = True
        ' Redraw is switched off while the surface is cleared and repainted, then switched on
        ' again before RefreshMe. SetRedrawFlag does nothing on a hidden form.
        SetRedrawFlag(False)
        Dim gr As Graphics
        If UseDoubleBufferGraphics Then
            gr = GetDoubleBufferGraphics()
        Else
            gr = Me.CreateGraphics()
        End If
        VB6Utils.ClearGraphics(gr, Me.BackColor, DisplayRectangle)

        If AutoRedrawGraphics IsNot Nothing Then
            ' Cls passes Not AutoRedraw here. With AutoRedraw off, the persistent layer is drawn
            ' back over the cleared surface. With AutoRedraw on, the layer is wiped to BackColor
            ' and the picture is rendered into it again.
            If preserveSavedGraphics Then
                'just draw the bitmap without clearing the page
                RenderAutoRedrawGraphics(gr)
            Else
                'reinitialize the AutoRedrawGraphics object
                AutoRedrawGraphics.Graphics.Clear(Me.BackColor)
                RenderPicture()
            End If
        Else
            'else reset the current background picture
            RenderPicture()
        End If
        VB6Utils.RefreshLightweightControls(Me, gr)
        ' A double-buffer graphics object belongs to its buffer and is disposed after the Paint
        ' event, so it is not disposed here. The picture is drawn into the buffer instead, because
        ' background painting never reaches it.
        If Not UseDoubleBufferGraphics Then
            gr.Dispose()
        Else
            DrawPicture(gr)
        End If
        SetRedrawFlag(True)
        RefreshMe()

        ChildrenMustIgnoreEraseBackground = False
    End Sub

    'sends a WM_SETREDRAW message to the form
    Private Sub SetRedrawFlag(ByVal enabled As Boolean)
        If Not Visible Then Exit Sub

        Dim m As Message = Message.Create(Me.Handle, APIWrappers.WM_SETREDRAW, Functions.IIF(enabled, New IntPtr(1), IntPtr.Zero), IntPtr.Zero)
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Every AllocateGraphics must be paired with this call. Under AutoRedraw or double buffering,
    ''' the graphics object belongs to a buffer and must not be disposed; the form is invalidated so
    ''' that the buffer reaches the screen.
    ''' </summary>
    Protected Sub ReleaseGraphics(ByVal gr As Graphics)
        'ask for render and let framework decide when to repaint
        If AutoRedraw OrElse (UseDoubleBufferGraphics) Then
            InvalidateMe()
        Else
            gr.Dispose()
        End If
    End Sub

    Private Sub ContainerReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        Me.ReleaseGraphics(gr)
    End Sub

    '-----------------------------------------------------------
    'The drawing engine
    '-----------------------------------------------------------

    Private m_CurrentX As Single
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentX() As Single
        Get
            Return m_CurrentX
        End Get
        Set(ByVal Value As Single)
            m_CurrentX = Value
        End Set
    End Property

    Private m_CurrentY As Single
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentY() As Single
        Get
            Return m_CurrentY
        End Get
        Set(ByVal Value As Single)
            m_CurrentY = Value
        End Set
    End Property

    Private m_DrawStyle As VBRUN.DrawStyleConstants = VBRUN.DrawStyleConstants.vbSolid
    <Localizable(True), Category("Behavior")> _
    <DefaultValue(GetType(VBRUN.DrawStyleConstants), "0")> _
    Public Property DrawStyle() As VBRUN.DrawStyleConstants
        Get
            Return m_DrawStyle
        End Get
        Set(ByVal value As VBRUN.DrawStyleConstants)
            m_DrawStyle = value
        End Set
    End Property

    Private m_DrawWidth As Short = 1
    <Localizable(True), DefaultValue(CShort(1)), Category("Behavior")> _
    Public Property DrawWidth() As Short
        Get
            Return m_DrawWidth
        End Get
        Set(ByVal value As Short)
            If value < 1 Then VB6Errors.InvalidPropertyValue(Nothing)
            m_DrawWidth = value
        End Set
    End Property

    Private m_FillColor As System.Drawing.Color = Color.Black
    <DefaultValue(GetType(System.Drawing.Color), "Black")> _
    <Localizable(True), Category("Behavior")> _
    Public Property FillColor() As Drawing.Color
        Get
            Return m_FillColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_FillColor = value
        End Set
    End Property

    Private m_FillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
    <DefaultValue(GetType(VBRUN.FillStyleConstants), "1"), Category("Behavior")> _
    Public Property FillStyle() As VBRUN.FillStyleConstants
        Get
            Return m_FillStyle
        End Get
        Set(ByVal value As VBRUN.FillStyleConstants)
            m_FillStyle = value
        End Set
    End Property

    'used when printing on a form by the Print method; defaults to the form's Font
    Private m_PrintFont As Font
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property PrintFont() As Font
        Get
            If m_PrintFont Is Nothing Then Return Me.Font
            Return m_PrintFont
        End Get
        Set(ByVal Value As Font)
            If m_PrintFont IsNot Value Then
                VB6SpecialMethods.SetNothing6(m_PrintFont)
                ' The form's own Font is stored as Nothing, so the getter keeps following later
                ' changes to Font.
                m_PrintFont = Functions.IIF(Value IsNot Me.Font, Value, Nothing)
            End If
        End Set
    End Property

    Overloads Sub Cls()
        ' BackColor also calls Cls, so any change of BackColor clears drawings made with
        ' AutoRedraw off.
        ClearGraphics(Not AutoRedraw)
        'reset the CurrentX and CurrentY properties
        CurrentX = ScaleLeft
        CurrentY = ScaleTop
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Overloads Sub Circle(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, _
        ByVal y As Single, ByVal radius As Single, Optional ByVal color As Object = Nothing, _
        Optional ByVal arcStart As Double = 0, Optional ByVal arcEnd As Double = 6.283185307179586, Optional ByVal aspect As Single = 1)
        If color Is Nothing Then color = Me.ForeColor
        'adjust with CurrentX/Y coords
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x += CurrentX : y += CurrentY
        End If
        Dim radx As Single = radius, rady As Single = radius
        ' The aspect ratio shrinks one radius. Example: radius 100 with aspect 0.5 gives a 100 by
        ' 50 half-axis box; aspect 2 gives 50 by 100.
        If aspect < 1 Then
            'width is bigger than height
            rady *= aspect
        ElseIf aspect > 1 Then
            radx /= aspect
        End If

        Dim boxLeft As Single = x - radx, boxTop As Single = y - rady, boxRight As Single = x + radx, boxBottom As Single = y + rady
        'place the box in absolute coordinates
        Dim start As Point = ScaleCoordsToPixels(x, y, False, False)
        Dim leftTop As Point = ScaleCoordsToPixels(boxLeft, boxTop, False, False)
        Dim rightBottom As Point = ScaleCoordsToPixels(boxRight, boxBottom, False, False)
        Dim rect As New Rectangle(Math.Min(leftTop.X, rightBottom.X), Math.Min(leftTop.Y, rightBottom.Y), _
            Math.Max(Math.Abs(rightBottom.X - leftTop.X), 1), Math.Max(Math.Abs(rightBottom.Y - leftTop.Y), 1))
        'make it square again if needed (the error is always ± 1)
        If aspect = 1 AndAlso rect.Width <> rect.Height Then
            rect = New Rectangle(rect.X, rect.Y + (rect.Height - rect.Width) \ 2, rect.Width, rect.Width)
        End If

        Dim gr As Graphics = AllocateGraphics(Nothing)
        ' Only the default full range draws a closed ellipse; any other range draws an arc or a
        ' pie.
        If arcStart = 0 AndAlso arcEnd = 6.283185307179586 Then
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillEllipse(br, rect)
                End Using
            End If

            'then draw the frame
            Using p As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, _
                FillColor, FillStyle, Drawing2D.LineCap.Flat)
                gr.DrawEllipse(p, rect)
            End Using
        Else
            'negative angles mean that a line is drawn from the center to the arc's end point
            Dim arc3 As Boolean = arcStart < 0
            Dim arc4 As Boolean = arcEnd < 0
            'convert negative angles to the corresponding positive angles
            arcStart = 6.283185307179586 - Math.Abs(arcStart)
            arcEnd = 6.283185307179586 - Math.Abs(arcEnd)
            Dim arcDelta As Double = arcStart - arcEnd
            ' The sweep is kept positive by wrapping once around the circle.
            If arcDelta < 0 Then arcDelta += 6.283185307179586

            'the pie is filled only when both angles are negative
            If arc3 Then
                If arc4 AndAlso FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                    Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                        gr.FillPie(br, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(arcDelta))
                    End Using
                End If
            End If

            'convert radians to degrees and draw the outline and all lines
            Using p As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, _
                FillColor, FillStyle, Drawing2D.LineCap.Flat)
                gr.DrawArc(p, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(arcDelta))
                If arc3 Then
                    gr.DrawLine(p, start, EvalLineEndPoint(x, y, radius, aspect, arcStart))
                End If
                If arc4 Then
                    gr.DrawLine(p, start, EvalLineEndPoint(x, y, radius, aspect, arcEnd))
                End If
            End Using
        End If
        ReleaseGraphics(gr)
        'a circle also moves the coordinates
        CurrentX = x
        ' Circle moves CurrentX and CurrentY to the centre, after any Step offset.
        CurrentY = y
    End Sub

    'compute the end point for a given angle and radius (used with arcs)
    Private Function EvalLineEndPoint(ByVal x As Single, ByVal y As Single, ByVal length As Single, _
        ByVal aspect As Single, ByVal radians As Double) As Point
        Dim endX As Single = CSng(length * Math.Cos(radians))
        Dim endY As Single = CSng(length * Math.Sin(radians))

        ' A negative ScaleWidth or ScaleHeight flips its axis, so the radius line is mirrored to
        ' match the arc.
        If ScaleWidth < 0 Then endX = -endX
        If ScaleHeight < 0 Then endY = -endY

        If aspect < 1 Then
            endY *= aspect
        ElseIf aspect > 1 Then
            endX /= aspect
        End If

        Return ScaleCoordsToPixels(x + endX, y + endY, False, False)
    End Function

    <VB6Annotation(GraphicMethod:=True)> _
    Overloads Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x2 As Single, ByVal y2 As Single, _
                       Optional ByVal color As Integer = &H80000000)
        'the line starts at the current coordinates
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' The start point is already CurrentX,CurrentY, so Step is turned into Step2. The end
            ' point then becomes relative to the start and the offset is not added twice.
            options = (options And Not VBRUN.GraphicsOptions.Step) Or VBRUN.GraphicsOptions.Step2
        End If
        Dim colorArg As Object = Nothing
        If color <> &H80000000 Then colorArg = color
        Line(options, CurrentX, CurrentY, x2, y2, colorArg)
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Overloads Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x1 As Single, ByVal y1 As Single, _
                       ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Object = Nothing)
        If color Is Nothing Then color = Me.ForeColor
        'adjust coordinates for relative positioning
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x1 += CurrentX : y1 += CurrentY
        End If
        If ((options And VBRUN.GraphicsOptions.Step2) <> 0) Then x2 += x1 : y2 += y1
        'NOTE: the coords must be expressed in pixels relative to the form surface
        Dim start As Point = ScaleCoordsToPixels(x1, y1, False, False)
        Dim last As Point = ScaleCoordsToPixels(x2, y2, False, False)

        ' Any DrawMode other than vbCopyPen is drawn with GDI raster operations. A solid FillStyle
        ' turns a box into a filled box.
        If DrawMode <> VBRUN.DrawModeConstants.vbCopyPen Then
            'when filling with a solid style, paint the rectangle solid
            If FillStyle = VBRUN.FillStyleConstants.vbFSSolid Then options = options Or VBRUN.GraphicsOptions.BoxFilled
            Dim c As Color = VB6Support.FromOleColor6(color)
            CurrentX = x2 : CurrentY = y2
            'drawing modes other than vbCopyPen are implemented with GDI raster operations
            If AutoRedraw Then
                Dim gr As Graphics = AllocateGraphics(Nothing)
                APIWrappers.DrawLine(gr, start, last, c, CInt(DrawMode), CInt(DrawStyle), options, CInt(DrawWidth))
                ReleaseGraphics(gr)
                Exit Sub
            End If
            APIWrappers.DrawLine(Me.Handle, start, last, c, CInt(DrawMode), CInt(DrawStyle), options, CInt(DrawWidth))
            Exit Sub
        End If

        'use GDI+ otherwise
        Dim gr2 As Graphics = AllocateGraphics(Nothing)
        If (options And VBRUN.GraphicsOptions.Box) <> 0 Then
            Dim rect As New Rectangle(Math.Min(start.X, last.X), Math.Min(start.Y, last.Y), _
                Math.Abs(last.X - start.X), Math.Abs(last.Y - start.Y))
            'first fill the rectangle with the current FillColor
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr2.FillRectangle(br, rect)
                End Using
            End If

            'then draw the frame
            Using p As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, _
                FillColor, FillStyle, Drawing2D.LineCap.Flat)
                gr2.DrawRectangle(p, rect)
            End Using
        ElseIf (options And VBRUN.GraphicsOptions.BoxFilled) <> 0 Then
            Dim rect As New Rectangle(Math.Min(start.X, last.X), Math.Min(start.Y, last.Y), _
                Math.Abs(last.X - start.X), Math.Abs(last.Y - start.Y))
            Using br As Brush = VB6Utils.CreateBrush(color, VBRUN.FillStyleConstants.vbFSSolid)
                gr2.FillRectangle(br, rect)
            End Using
        Else
            Using p As Pen = VB6Utils.CreatePen(color, DrawWidth, _
                DrawStyle, m_DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Round)
                gr2.DrawLine(p, start, last)
            End Using
        End If
        ReleaseGraphics(gr2)
        'the current coordinates are always moved
        CurrentX = x2
        CurrentY = y2
    End Sub

    'the PSet statement is just a special Line case
    <VB6Annotation(GraphicMethod:=True)> _
    Overloads Sub PSet(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, _
                       Optional ByVal color As Integer = &H80000000)
        ' A point is drawn as a horizontal line DrawWidth pixels long, converted to scale units.
        ' Step2 makes that length relative to x, so CurrentX ends one DrawWidth to the right.
        Dim oneOffsetX As Single = FromPixelsX(DrawWidth, True)
        Me.Line(options Or VBRUN.GraphicsOptions.Step2, x, y, oneOffsetX, 0, CObj(color))
    End Sub

    Overloads Function Point(ByVal x As Single, ByVal y As Single) As Integer
        Dim start As Point = ScaleCoordsToPixels(x, y, False, False)
        Dim gr2 As Graphics = AllocateGraphics(Nothing)
        ' Same release-and-reacquire pattern as in RenderAutoRedrawGraphics. The form's held
        ' device context must be free before a second one is taken for GetPixel.
        If m_hDC <> 0 Then m_hDCGraphics.ReleaseHdc()
        Dim retValue As Integer = APIWrappers.GetPixelColor(gr2.GetHdc(), start.X, start.Y)
        gr2.ReleaseHdc()
        If m_hDC <> 0 Then m_hDC = m_hDCGraphics.GetHdc().ToInt32()
        ReleaseGraphics(gr2)
        Return retValue
    End Function

    ''' <summary>
    ''' The Print statement, plus an implicit VbCrLf. Use the Print method to avoid CrLf.
    ''' </summary>
    Sub PrintLine(ByVal ParamArray arguments() As Object)
        Print(arguments)
        Print(New Object() {vbCrLf})
    End Sub

    ''' <remarks>
    ''' When an argument is of type TabInfo, the output is advanced to the
    ''' beginning of the Tab column. Because tab position is evaluated
    ''' on proportional fonts, you need to use either fixed fonts or
    ''' spaces to render correctly tabbed text.
    ''' When a TabInfo with positive Column is passed, an implicit newline occurs
    ''' if the column position is less than the current CurrentX.
    ''' </remarks>
    <VB6Annotation(GraphicMethod:=True)> _
    Sub Print(ByVal ParamArray arguments() As Object)
        ' Nothing or an empty argument list prints nothing and leaves CurrentX and CurrentY
        ' unchanged.
        If arguments Is Nothing Then Return
        If arguments.Length = 0 Then Return

        Dim gr As Graphics = AllocateGraphics(Nothing)
        Dim format As New StringFormat(StringFormatFlags.FitBlackBox)
        format.LineAlignment = StringAlignment.Near

        'the text to print
        Dim sb As New StringBuilder
        Using br As New SolidBrush(ForeColor)
            For Each item As Object In arguments
                If TypeOf item Is TabInfo Then
                    ' Text gathered so far is printed before a tab is applied, so it lands at the
                    ' column it started in.
                    PrintString(sb, gr, br, format)
                    Dim tabSpec As TabInfo = CType(item, TabInfo)
                    If tabSpec.Column < 0 Then
                        'advance to the next print zone
                        Dim s As String = New String(" "c, 15)
                        ' The print zone width is the width of 15 spaces times 1.5. Example: with
                        ' a zone of 900 and CurrentX = 1000, CurrentX becomes 1000 + 900 - 100 =
                        ' 1800.
                        Dim tabWidth As Single = TextWidth(s) * 1.5!
                        CurrentX += tabWidth - CurrentX Mod tabWidth
                    Else
                        ' Column n starts at the width of n-1 spaces times 1.5, so column 1 and
                        ' column 0 both start at 0.
                        Dim s As String = New String(" "c, Math.Max(tabSpec.Column - 1, 0))
                        Dim tabWidth As Single = TextWidth(s) * 1.5!
                        'move to a new line if the column is on the left of the current position
                        If tabWidth < CurrentX Then
                            CurrentY += TextHeight("Gg")
                        End If
                        'advance to next column
                        CurrentX = tabWidth
                    End If
                Else
                    Dim s As String = VB6Utils.GetDisplayString(item)
                    sb.Append(s)
                End If
            Next
            'print the last bit in any case
            PrintString(sb, gr, br, format)
        End Using
        ReleaseGraphics(gr)
        format.Dispose()
    End Sub

    Private Sub PrintString(ByVal sb As StringBuilder, ByVal gr As Graphics, ByVal brush As Brush, ByVal strFormat As StringFormat)
        If sb.Length = 0 Then Exit Sub

        'split the text in newlines, tabs and plain text
        Dim matches As MatchCollection = Regex.Matches(sb.ToString(), "\r\n|\r|\n|\t|[^\r\n\t]+", RegexOptions.Compiled)
        sb.Length = 0
        Dim f As Font = Functions.IIF(Me.PrintFont IsNot Nothing, Me.PrintFont, Me.Font)

        For i As Integer = 0 To matches.Count - 1
            Dim item As String = matches(i).Value
            Select Case item
                Case vbCr, vbLf, vbCrLf
                    ' A newline moves CurrentX to 0, not to ScaleLeft.
                    CurrentX = 0
                    CurrentY += TextHeight("Gg")
                Case vbTab
                    'tabs are expanded to 8 characters
                    Dim s As String = New String(" "c, 8)
                    Dim tabWidth As Single = TextWidth(s) * 1.5!
                    CurrentX += tabWidth - CurrentX Mod tabWidth
                Case Else
                    Dim pt As Point = ScaleCoordsToPixels(CurrentX, CurrentY, False, False)
                    gr.DrawString(item, f, brush, pt.X, pt.Y, strFormat)
                    'advance CurrentX unless the text is followed by a newline
                    If i = matches.Count - 1 OrElse _
                        matches(i + 1).Value.IndexOfAny(crlfArr) < 0 Then
                        CurrentX += TextWidth(item)
                    End If
            End Select
        Next
    End Sub

    Private Shared crlfArr() As Char = New Char() {CType(vbCr, Char), CType(vbLf, Char)}

    'x1 and y1 define the top left corner where the image is painted on the form, width1 and height1 define
    'the size of the painted image. The remaining parameters define
    'the part of the image drawn on the form: x2 and y2 define the image's offset,
    'width2 and height2 define the portion of the image (negative means the whole image)
    Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, _
        Optional ByVal width1 As Single = Single.MinValue, Optional ByVal height1 As Single = Single.MinValue, _
        Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0, _
        Optional ByVal width2 As Single = -1, Optional ByVal height2 As Single = -1, _
        Optional ByVal opcode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbNop)

        Dim gr As Graphics = Me.AllocateGraphics(Nothing)

        Dim ignoreBorder As Boolean = Not (TypeOf Me Is VB6Form)

        'convert in pixels
        Dim loc1 As Point = ScaleCoordsToPixels(x1, y1, False, ignoreBorder)
        Dim loc2 As Point = ScaleCoordsToPixels(x2, y2, True, False)
        Dim size1 As Point, size2 As Point
        If width2 < 0 Then
            ' A negative source size means the rest of the image after the offset. Example: a
            ' 200-pixel-wide picture with a 50-pixel offset gives a 150-pixel source width.
            size2.X = picture.Width - loc2.X
        Else
            size2.X = ToPixelsX(width2, True)
        End If
        If height2 < 0 Then
            size2.Y = picture.Height - loc2.Y
        Else
            size2.Y = ToPixelsY(height2, True, False)
        End If

        ' An omitted destination size copies the source size, so the picture is drawn unscaled.
        If width1 = Single.MinValue Then
            size1.X = size2.X
        Else
            size1.X = ToPixelsX(width1, True)
        End If
        If height1 = Single.MinValue Then
            size1.Y = size2.Y
        Else
            size1.Y = ToPixelsY(height1, True, False)
        End If

        gr.DrawImage(picture, New RectangleF(loc1.X, loc1.Y, size1.X, size1.Y), _
            New RectangleF(loc2.X, loc2.Y, size2.X, size2.Y), GraphicsUnit.Pixel)

        ReleaseGraphics(gr)
    End Sub

    Public Function TextWidth(ByVal text As String) As Single
        Dim gr As Graphics = AllocateGraphics(Nothing)
        Dim f As Font = Functions.IIF(Me.PrintFont IsNot Nothing, Me.PrintFont, Me.Font)
        Dim w As Integer = VB6Utils.TextWidth(text, gr, f)
        ReleaseGraphics(gr)
        ' Text sizes are converted as sizes, so ScaleLeft and ScaleTop are not applied.
        Return FromPixelsX(w, True)
    End Function

    Public Function TextHeight(ByVal text As String) As Single
        Dim gr As Graphics = AllocateGraphics(Nothing)
        Dim f As Font = Functions.IIF(Me.PrintFont IsNot Nothing, Me.PrintFont, Me.Font)
        Dim h As Integer = VB6Utils.TextHeight(text, gr, f)
        ReleaseGraphics(gr)
        Return FromPixelsY(h, True, False)
    End Function

    '-----------------------------------------------------------------------------------
    '  Printing a form
    '-----------------------------------------------------------------------------------

    Public Sub PrintForm()
        Dim prn As Object = VB6Utils.GetClientPrinter()
        ' The PowerPack printer is used when the configuration asks for it or when the client
        ' printer object is the PowerPack wrapper.
        If VB6Config.UseVBPowerPack OrElse _
            (prn IsNot Nothing AndAlso prn.GetType().Name = "VB6PrinterPP") Then
            'use the PowerPack PrintForm component
            PrintFormPP()
            Exit Sub
        End If

        'ensure the entire form is included, not only the client area
        Dim bmpWidth As Integer = MyBase.Width
        Dim bmpHeight As Integer = MyBase.Height
        Using bmp As New Bitmap(bmpWidth, bmpHeight)
            Me.DrawToBitmap(bmp, New Rectangle(0, 0, bmpWidth, bmpHeight))

            'extract the client area
            bmpWidth = Me.ClientSize.Width
            bmpHeight = Me.ClientSize.Height
            Dim retBmp As New Bitmap(bmpWidth, bmpHeight)
            Dim loc As New Point(0, 0)
            loc = Me.PointToScreen(loc)
            ' The offset of the client area inside the window bitmap. Example: Left = 100 and a
            ' client origin at screen x 108 give 8.
            Dim leftOffset As Integer = loc.X - MyBase.Left
            Dim topOffset As Integer = loc.Y - MyBase.Top
            Using gr As Graphics = Graphics.FromImage(retBmp)
                gr.DrawImage(bmp, 0, 0, New Rectangle(leftOffset, topOffset, bmpWidth, bmpHeight), GraphicsUnit.Pixel)
            End Using
            VB6Utils.ProcessPrintForm(retBmp)
            retBmp.Dispose()
        End Using
    End Sub

    Public Sub PrintForm2()
        Using img As Bitmap = APIWrappers.GetFormImage(Me)
            VB6Utils.ProcessPrintForm(img)
        End Using
    End Sub

    Private Sub PrintFormPP()
        'print through the PowerPack PrintForm class
        Dim prn As Object = VB6Utils.GetClientPrinter()
        Dim vb6orientation As Integer = CInt(Functions.GetProperty(prn, "Orientation", VBRUN.PrinterObjectConstants.vbPRCMMonochrome))
        Dim powerPrinter As New Microsoft.VisualBasic.PowerPacks.Printing.PrintForm(Me)
        Dim margins As System.Drawing.Printing.Margins = powerPrinter.PrinterSettings.DefaultPageSettings.Margins
        ' The defaults are copied before the margins are zeroed, so the printer's default margins
        ' can be put back after printing.
        Dim marginsCopy As System.Drawing.Printing.Margins = CType(margins.Clone, System.Drawing.Printing.Margins)
        marginsCopy.Top = 0
        marginsCopy.Left = 0
        marginsCopy.Bottom = 0
        marginsCopy.Right = 0
        powerPrinter.PrinterSettings.DefaultPageSettings.Landscape = (vb6orientation = VBRUN.PrinterObjectConstants.vbPRORLandscape)
        powerPrinter.PrinterSettings.DefaultPageSettings.Margins = marginsCopy
        powerPrinter.Print()
        powerPrinter.PrinterSettings.DefaultPageSettings.Margins = margins
    End Sub

    '-----------------------------------------------------------
    'Form colors and font properties
    '-----------------------------------------------------------

    Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor = Value
            ' Assignments made during InitializeComponent or in the designer only store the
            ' colour.
            If Not VB6Utils.IsDesignMode AndAlso Not ObjectIsInitializing Then
                'any attempt to change a form's BackColor results in a Cls
                Cls()
            End If
        End Set
    End Property

    Private m_ForeColor As System.Drawing.Color = MyBase.ForeColor
    Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            'just store the property (it affects the Print and Circle methods)
            m_ForeColor = Value
        End Set
    End Property

    'delegates to the base Form.Visible property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Without a message loop, making the form visible goes through Show, which starts the
            ' loop and blocks until the form closes.
            If Value AndAlso Not MessageLoopRuns() Then
                Show(0, Nothing)
            Else
                MyBase.Visible = Value
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            'the property value is case sensitive!
            If Value <> FontName Then
                MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            ' A new Font is created only when the size changes; the name and style are kept.
            If Value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("FontTransparent property isn't supported and always returns True. Assigning False to this property throws an exception."), VB6Annotation(WarningID:=VB6WarningID.FontTransparent)> _
    Public Property FontTransparent() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            If Not Value Then
                VB6Errors.UnsupportedMember(Me, "FontTransparent property isn't supported and always returns True. Assigning False to this property throws an exception.")
            End If
        End Set
    End Property

    <Browsable(False), Obsolete("The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception."), VB6Annotation(WarningID:=VB6WarningID.Palette), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Palette() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Image)
            If Value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.PaletteMode), Obsolete("The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception."), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PaletteMode() As VBRUN.PaletteModeConstants
        Get
            Return VBRUN.PaletteModeConstants.vbPaletteModeHalftone
        End Get
        Set(ByVal Value As VBRUN.PaletteModeConstants)
            If Value <> VBRUN.PaletteModeConstants.vbPaletteModeHalftone Then
                VB6Errors.UnsupportedMember(Me, "The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    '-----------------------------------------------------------
    'Other methods and properties
    '-----------------------------------------------------------

    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    <Browsable(False), DefaultValue(GetType(VBRUN.MousePointerConstants), "0")> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal Value As VBRUN.MousePointerConstants)
            ' The cursor is updated before the value is stored, using the current MouseIcon. The
            ' MouseIcon setter does the same with the current pointer.
            VB6Utils.SetMouseCursor(CInt(Value), m_MouseIcon, MyBase.Cursor)
            m_MousePointer = Value
        End Set
    End Property

    Private m_MouseIcon As Drawing.Icon
    <Browsable(False), VB6BinaryProperty(VB6BinaryFormat.ByteArray0), DefaultValue(GetType(Drawing.Icon), Nothing)> _
    Public Property MouseIcon() As Drawing.Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal Value As Drawing.Icon)
            VB6Utils.SetMouseCursor(CInt(m_MousePointer), Value, MyBase.Cursor)
            m_MouseIcon = Value
        End Set
    End Property

    'standard single-click event
    Public Shadows Event Click As VB6EventHandler
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6Utils.DispatchEvent(Me, "Click")
    End Sub

    'standard double-click event
    Public Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6Utils.DispatchEvent(Me, "DblClick")
    End Sub

    'mouse events translate pixel coordinates to scale coordinates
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

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The Appearance property isn't supported. Assigning a zero value throws an exception."), VB6Annotation(WarningID:=VB6WarningID.Appearance)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            If Value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assigning a zero value throws an exception.")
            End If
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    <Category("Appearance"), Browsable(True), DefaultValue(False), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Overloads Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetRightToLeft(Me, Value)
        End Set
    End Property

    'just a synonym of Activate
    Sub SetFocus()
        MyBase.Activate()
    End Sub

    Protected IgnoreNextPaintEvent As Boolean
    Private IgnoreInvalidate As Boolean
    Private FirstPaintEvent As Boolean
    Private PaintEventFired As Boolean

    Public Shadows Event Paint As VB6EventHandler
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' The base OnPaint still runs for a skipped paint; only the redraw of the VB6 layers and
        ' the Paint event are skipped.
        If IgnoreNextPaintEvent Then
            'this is used to prevent infinite loops
            IgnoreNextPaintEvent = False
            Return
        End If

        FirstPaintEvent = False

        'if using a hidden graphic layer, render it on the front surface
        If AutoRedrawGraphics IsNot Nothing Then
            RenderAutoRedrawGraphics(e.Graphics)
        ElseIf Picture IsNot Nothing AndAlso MyBase.BackgroundImageLayout = ImageLayout.None Then
            ' Only the None layout is drawn by hand, offset below the main menu. The other layouts
            ' are painted by the base background painting.
            e.Graphics.DrawImage(Picture, 0, VB6Utils.GetMainMenuHeight(Me), Picture.Width, Picture.Height)
        End If

        'dispatch the event only if AutoRedraw = False
        If Not AutoRedraw Then
            ' Drawing commands in the Paint handler would otherwise invalidate or refresh the form
            ' and start a new paint. IgnoreInvalidate suppresses this until the handler returns.
            Try
                'ensure that recursion is prevented when other repaints are generated
                IgnoreInvalidate = True
                'update the state of this flag whenever a Paint event is fired
                UseDoubleBufferGraphics = Me.DoubleBuffered
                VB6Utils.DispatchEvent(Me, "Paint")
                'this flag tells the Picture property that the Paint event has been raised
                PaintEventFired = True
            Finally
                'render the double buffer surface, if it has been used
                If DoubleBufferGraphics IsNot Nothing Then
                    ' The buffer is rendered and disposed even when the handler throws, so partial
                    ' drawing still reaches the screen and no buffer is kept for the next paint.
                    DoubleBufferGraphics.Render(e.Graphics)
                    If DoubleBufferGraphics.Graphics IsNot Nothing Then
                        DoubleBufferGraphics.Graphics.Dispose()
                    End If
                    Functions.DisposeClear(DoubleBufferGraphics)
                End If
                UseDoubleBufferGraphics = False
                IgnoreInvalidate = False
            End Try
        End If

        'lightweight controls are always repainted even if AutoRedraw = true
        VB6Utils.RefreshLightweightControls(Me, e.Graphics)
    End Sub

    'avoid recursive refreshes while the Paint event is being processed
    Private Sub RefreshMe()
        ' Skipped while the Paint event runs, to avoid recursive repaints.
        If Not IgnoreInvalidate Then
            MyBase.Refresh()
        End If
    End Sub

    Private Sub InvalidateMe()
        If Not IgnoreInvalidate Then Me.Invalidate()
    End Sub

    'called when the form is resized
    Public Shadows Event Resize As VB6EventHandler
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        'nothing can happen once the form is closing
        If FormIsUnavailable Then Return

        ' During InitializeComponent, ClientSize changes after the user scale has been set, which
        ' would alter ScaleWidth. Example: 100 units on 400 pixels becomes 125 on 500 pixels. The
        ' saved values are applied again so the user scale stays fixed.
        If ObjectIsInitializing AndAlso Me.ScaleMode = VBRUN.ScaleModeConstants.vbUser Then
            'this is necessary to keep ScaleWidth unaltered after the ScaleMode statement
            Me.ScaleWidth = SaveScaleWidth
            Me.ScaleHeight = SaveScaleHeight
        End If

        'the Resize event is fired only when the form is visible
        If Me.Visible Then
            VB6Utils.DispatchEvent(Me, "Resize")
        End If

        'this is essential for correct repainting of the background
        RenderPicture()
    End Sub

    Private FormIsClosing As Boolean

    'VB6 compatible Close method
    Public Shadows Sub Close()
        ' Guards against re-entry. The base Close raises FormClosing, whose handlers may call
        ' Close again.
        If FormIsClosing Then Return

        Try
            FormIsClosing = True

            'tells OnFormClosing that the form is being closed by code
            FormCloseStatus = FormClosingStatus.ClosingByCode
            ' A form that has been loaded but has no window gets no FormClosing from the base
            ' Close. The unload sequence is therefore run here so that QueryUnload and Unload can
            ' still cancel it.
            If Not Me.Created AndAlso HasBeenLoaded Then
                Dim ce As New FormClosingEventArgs(CloseReason.None, False)
                ExecuteOnFormClosing(ce)
                If ce.Cancel Then Exit Sub
            End If

            MyBase.Close()

            ' OnFormClosing sets FormIsUnloaded only when nothing cancelled, so a cancelled close
            ' keeps the form in the loaded list.
            If FormIsUnloaded Then
                VB6Forms.RemoveLoadedForm(Me)
            End If
        Finally
            FormIsClosing = False
        End Try
    End Sub

    Sub ValidateControls()
        If Not Me.Validate() Then VB6Errors.InvalidPropertyValue(Nothing)
    End Sub

    '--- focus events

    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event LostFocus As VB6EventHandler

    '--- form activated and deactivated

    Private IgnoreActivate As Boolean
    Private IgnoreDeactivate As Boolean
    Private IgnoreActivateAndDeactivate As Boolean

    Public Shadows Event Activate As VB6EventHandler
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)

        If VB6Utils.IsDesignMode OrElse ObjectIsInitializing OrElse VB6Support.IsMsgBoxActive Then Return

        ' Set while an Activate or Deactivate handler runs. A handler that shows another form or a
        ' message box therefore cannot raise nested activation events on this form.
        If Me.IgnoreActivateAndDeactivate Then
            Exit Sub
        End If

        HasBeenActivated = True
        'this is needed for forms shown with ShowDialog
        PerformLoad()

        ' Set by WndProc when the form was deactivated and then reactivated before any other form
        ' became active. That pair produces no events at all.
        If IgnoreActivate Then
            'this Activate event is ignored once
            IgnoreActivate = False
        Else
            DispatchActivateDeactivate("Activate")

            m_IsFirstActivateEvent = False
            'the form receives GotFocus only if no child control can get the focus
            If Not VB6Utils.HasFocusableChildControls(Me) Then
                VB6Utils.DispatchEvent(Me, "GotFocus")
            End If
        End If
    End Sub

    Public Shadows Event Deactivate As VB6EventHandler
    Protected Overrides Sub OnDeactivate(ByVal e As System.EventArgs)
        MyBase.OnDeactivate(e)

        If VB6Utils.IsDesignMode OrElse VB6Support.IsMsgBoxActive OrElse _
            Me.IgnoreActivateAndDeactivate Then
            Exit Sub
        End If

        ' Set by WndProc on WM_ACTIVATE and WM_CLOSE. The matching Deactivate is raised only when
        ' another form is activated, or never for a closing form.
        If IgnoreDeactivate Then
            'the Deactivate event is raised when another form is activated
            IgnoreDeactivate = False
        Else
            'the form receives LostFocus only if no child control can get the focus
            If Not VB6Utils.HasFocusableChildControls(Me) Then
                VB6Utils.DispatchEvent(Me, "LostFocus")
            End If
            DispatchActivateDeactivate("Deactivate")
        End If
    End Sub

    Private Sub DispatchActivateDeactivate(ByVal eventname As String)
        Try
            'this prevents deactivate/activate being fired while the event handler runs
            IgnoreActivateAndDeactivate = True
            VB6Utils.DispatchEvent(Me, eventname)
        Finally
            'reset it in every circumstance
            IgnoreActivateAndDeactivate = False
        End Try
    End Sub

    Sub Show(Optional ByVal modal As Integer = 0, Optional ByVal owner As System.Windows.Forms.Control = Nothing)
        'the owner can be Nothing, a form or a control hosted on a form
        Dim frm As Form = TryCast(owner, Form)
        If owner IsNot Nothing AndAlso frm Is Nothing Then
            'this ensures that the owner is always a Form
            frm = owner.FindForm()
            ' The owner must be a form or a control hosted on one; anything else is rejected.
            If frm Is Nothing Then VB6Errors.InvalidProcedureCall("Form owner must be either a form or a UserControl")
        End If

        If Visible Then
            ' Showing an already visible form only adds the owner relationship, and only for
            ' modeless shows.
            If modal = 0 AndAlso frm IsNot Nothing Then frm.AddOwnedForm(Me)
            Exit Sub
        End If

        'reload closed forms
        If HasBeenClosed Then
            'dispose the old controls before resetting the variables and reinitializing the form
            For Each ctrl As Object In Controls6
                ' A closed form is rebuilt when shown again. Old controls are disposed before
                ' ResetVariables and InitializeComponents recreate the form's state.
                If TypeOf ctrl Is IDisposable Then DirectCast(ctrl, IDisposable).Dispose()
            Next
            Controls.Clear()
            ResetVariables()
            InitializeComponents()
        Else
            FormIsUnloaded = False : FormIsHiding = False
        End If

        ' An MDI child cannot be shown before its parent. The parent is shown first, and the child
        ' is recorded as pending.
        If IsMdiChild AndAlso Not VB6MdiForm.Instance.Visible Then
            'show the MDI parent first; this child form is shown when the parent has been loaded
            VB6MdiForm.PendingMdiChildForm = Me
            VB6MdiForm.Instance.Show(0, Nothing)
            Exit Sub
        End If

        'the owner MUST be set before showing the form
        If frm IsNot Nothing Then frm.AddOwnedForm(Me)

        ' Centering is done here as well as in OnLoad, because WinForms applies CenterParent only
        ' to ShowDialog.
        If StartPosition = FormStartPosition.CenterScreen Then
            CenterToScreen()
        ElseIf StartPosition = FormStartPosition.CenterParent AndAlso Me.Owner IsNot Nothing Then
            CenterToParent()
        End If

        ' When no message loop is running, Application.Run makes this form the main form and
        ' blocks until it closes. Splash screens and MDI children never start the loop.
        If Not MessageLoopRuns() AndAlso Not IsMdiChild AndAlso Not IsSplashScreen Then
            'no message loop is running yet: this form becomes the main form
            Application.Run(Me)
        ElseIf modal = 0 OrElse Me.Modal Then
            MyBase.Show()
        Else
            Me.ShowDialog()
        End If
    End Sub

    Private ShowingModal As Boolean

    Public Shadows Function ShowDialog() As DialogResult
        Return ShowDialog(Nothing)
    End Function

    ''' <summary>Shows the form modal; it is disposed once its modal loop has ended: Mono's loop, when its
    ''' form is disposed inside it, waits for a quit message posted to the destroyed window, which never comes.</summary>
    Public Shadows Function ShowDialog(owner As IWin32Window) As DialogResult
        ShowingModal = True
        Try
            ShowDialog = MyBase.ShowDialog(owner)
        Finally
            ShowingModal = False
        End Try
        If HasBeenClosed AndAlso AutoDisposeModalForm AndAlso Not IsDisposed Then MyBase.Dispose()
    End Function

    ''' <summary>
    ''' A message loop runs on this thread. Mono's Application.MessageLoop stays False inside
    ''' Application.Run, so another open form of this thread counts too (the first Show runs the loop).
    ''' </summary>
    Private Function MessageLoopRuns() As Boolean
        Return Application.MessageLoop OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f IsNot Me AndAlso Not f.InvokeRequired)
    End Function

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        'always remove from owner in the OnFormClosed event
        If Me.Owner IsNot Nothing Then
            Me.Owner.RemoveOwnedForm(Me)
        End If
        MyBase.OnFormClosed(e)
        ' HasBeenClosed is set after the base handlers run. FormClosed handlers still see an open
        ' form, and the next Show rebuilds it.
        HasBeenClosed = True
    End Sub

    '--- form load

    Public Shadows Event Load As VB6EventHandler
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        PerformLoad()
        'nothing can happen if the form has been closed during PerformLoad
        If FormIsUnavailable Then Return

        If Me.StartPosition = FormStartPosition.CenterScreen Then
            CenterToScreen()
        ElseIf StartPosition = FormStartPosition.CenterParent AndAlso Me.Owner IsNot Nothing Then
            CenterToParent()
        End If
    End Sub

    'allow forms to be loaded even when not shown
    Friend Sub PerformLoad()
        'do nothing in design mode...
        If VB6Utils.IsDesignMode Then Return
        ' Load runs at most once per load cycle. The flag is set before anything else, so a Load
        ' handler that calls Show does not run this code again. ResetVariables clears the flag
        ' when a closed form is shown again.
        If HasBeenLoaded Then Return

        HasBeenLoaded = True
        'if loaded with the Alt key pressed, the Alt key has no effect
        If IsMdiChild AndAlso VB6Config.IgnoreAltKeyInMdiChildren AndAlso ((ModifierKeys And Keys.Alt) <> 0) Then
            AltKeyHasBeenProcessed = True
        End If

        'shrink an MDI child form that doesn't fit in the client area of the MDI parent
        If IsMdiChild AndAlso WindowState = FormWindowState.Normal Then
            Dim rect As Rectangle = VB6MdiForm.Instance.ClientRectangle
            Dim pt As Point = Me.Location
            ' Example: an MDI client area of 800x600 and a child at (100,50) sized 900x400. Right
            ' is 1000, which is more than 796, so the new size is min(900,800)-100-4 = 696 by
            ' min(400,600)-50-4 = 346.
            If Me.Bounds.Right > rect.Width - 4 OrElse Me.Bounds.Bottom > rect.Height - 4 Then
                ' Assigning Size may fail for some sizes; any failure leaves the size unchanged.
                Try
                    Me.Size = New Size(Math.Min(Me.Size.Width, rect.Width) - pt.X - 4, _
                        Math.Min(Me.Size.Height, rect.Height) - pt.Y - 4)
                Catch
                    'fail silently
                End Try
            End If
        End If

        'update the visibility of the main menu
        Dim mainMenu As VB6MainMenu = TryCast(Me.MainMenuStrip, VB6MainMenu)
        If Not VB6Utils.IsDesignMode AndAlso mainMenu IsNot Nothing Then mainMenu.UpdateVisible()

        For Each ctrl As Object In Controls6
            'this code forces the update of the Picture property
            Dim img As VB6Image = TryCast(ctrl, VB6Image)
            If img IsNot Nothing Then
                ' Assigning the Picture back to itself makes each image control apply its picture
                ' again once the form exists.
                img.Picture = img.Picture
            End If
        Next

        'should be called before the handler of the Form Load event
        If ArrangeLightweightControls Then
            VB6Utils.ArrangeLightweightControls(Me)
        End If
        ' The form is registered before Load is raised, so the Load handler already finds it in
        ' the loaded-forms collection.
        VB6Forms.AddLoadedForm(Me)
        VB6Utils.DispatchEvent(Me, "Load")
        ' The border is evaluated again after Load because the handler may have changed the
        ' caption, the control box or the main menu, and the chosen style depends on all three.
        UpdateFormBorder(BorderStyle)
        'initialize data bound controls
        VB6Utils.InitializeBoundControls(Me)

        If IsMdiChild AndAlso VB6MdiForm.Instance.AutoShowChildren Then
            Show(0, Nothing)
        End If

        ' LinkMode is reassigned only when a link is configured, so forms without links never
        ' create a DDEHelper here.
        If LinkMode <> VBRUN.LinkModeConstants.vbLinkNone Then
            'reassigning the property ensures that the link is established
            LinkMode = LinkMode
        End If
    End Sub

    '--- form show event

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        'necessary to adjust ScaleWidth and ScaleHeight
        VB6Utils.DispatchEvent(Me, "Resize")
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If VB6Utils.IsDesignMode Then Return

        ' Applies a maximized state that was deferred during initialization, once and through the
        ' property.
        If isWindowStatePending Then
            isWindowStatePending = False
            WindowState = m_WindowState
        End If

        'keep the collection of loaded forms in sync with the form's visibility
        If VB6Methods.Forms6 IsNot Nothing AndAlso VB6Methods.Forms6.EnforceOldBehavior Then
            If Visible Then
                VB6Forms.RemoveLoadedForm(Me)
            ElseIf Not Visible AndAlso MDIChild AndAlso Not HasBeenDisposed Then
                VB6Forms.AddLoadedForm(Me)
            End If
        End If

    End Sub

    'disposes the form if it has been closed or unloaded and is modal or an MDI child
    Private Sub DisposeIfModal()
        If HasBeenClosed OrElse FormIsUnloaded Then
            If Me.Modal OrElse Me.IsMdiChild Then
                SetOwnerAsForegroundIfModal()
                Me.Dispose()
            End If
        End If
    End Sub

    '--- form close and unload

    Friend FormIsHiding As Boolean
    Friend FormIsUnloading As Boolean
    Friend FormIsUnloaded As Boolean
    Friend Shared ApplicationIsExiting As Boolean
    Friend OnFormClosingExecuted As Boolean

    Public Event QueryUnload As VB6QueryUnloadEventHandler
    Public Event Unload As VB6ByrefShortEventHandler

    ''' <summary>
    ''' Runs the legacy unload sequence once per close. Events go in this order: QueryUnload on this
    ''' form; for an MDI parent, QueryUnload on every child; then Unload and Close on every child;
    ''' then Unload on this form. A nonzero cancel value from any handler stops the sequence and
    ''' cancels the close. Children closed before a later child cancels stay closed.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        OnFormClosingExecuted = True

        'the form is being hidden, not closed
        If FormIsHiding Then
            FormIsHiding = False
            e.Cancel = True
            Exit Sub
        End If

        '-----Handle here Alt+F4
        If e.CloseReason = CloseReason.UserClosing AndAlso ModifierKeys = System.Windows.Forms.Keys.Alt AndAlso APIWrappers.GetF4KeyState() Then
            If Not ControlBox OrElse MyBase.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None Then
                e.Cancel = True
                MyBase.OnFormClosing(e)
                Exit Sub
            End If
        End If

        'MDI child forms are unloaded by their MDI parent
        If IsMdiChild AndAlso (e.CloseReason = CloseReason.MdiFormClosing OrElse _
            (VB6MdiForm.Instance IsNot Nothing AndAlso VB6MdiForm.Instance.FormIsUnloading)) Then Exit Sub
        ' Guards against re-entry, for example when a QueryUnload or Unload handler calls Close.
        ' The flag is cleared in the Finally block on every exit path.
        If FormIsUnloading Then Exit Sub
        FormIsUnloading = True

        Dim unloadMode As VBRUN.QueryUnloadConstants
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbFormControlMenu
            Case CloseReason.TaskManagerClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbAppTaskManager
            Case CloseReason.MdiFormClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbFormMDIForm
            Case CloseReason.WindowsShutDown
                unloadMode = VBRUN.QueryUnloadConstants.vbAppWindows
            Case CloseReason.FormOwnerClosing
                unloadMode = VBRUN.QueryUnloadConstants.vbFormOwner
            Case CloseReason.ApplicationExitCall
                'forms closed by Application.Exit don't fire QueryUnload and Unload events
                unloadMode = VBRUN.QueryUnloadConstants.vbFormControlMenu
                ApplicationIsExiting = True
            Case CloseReason.None
                unloadMode = VBRUN.QueryUnloadConstants.vbFormCode
        End Select
        'the form has been closed by code
        If FormCloseStatus = FormClosingStatus.ClosingByCode Then
            unloadMode = VBRUN.QueryUnloadConstants.vbFormCode
        End If
        FormCloseStatus = FormClosingStatus.NonClosing

        'this Cancel flag intended for QueryUnload and Unload must not be confused with
        'the e.Cancel flag intended for Close operations.
        Dim cancelUnload As Short = 0
        Try
            MyBase.OnFormClosing(e)

            ' While Application.Exit is closing forms, QueryUnload and Unload are skipped.
            ' EventsAreDisabled also returns True until the Finally block clears the shared flag.
            If ApplicationIsExiting Then
                Exit Sub
            End If

            '---launch the two events
            Dim args() As Object = New Object() {cancelUnload, CShort(unloadMode)}
            ' args(0) carries the Cancel value and args(1) the unload mode, converted to Short to
            ' match the handler signature.
            VB6Utils.DispatchEvent(Me, "QueryUnload", args)
            cancelUnload = CShort(args(0))
            If cancelUnload <> 0 Then Exit Sub

            If TypeOf Me Is VB6MdiForm Then
                'send the QueryUnload event to all child forms first
                For Each frm As Form In MdiChildren
                    Dim frm6 As VB6Form = TryCast(frm, VB6Form)
                    If frm6 IsNot Nothing Then
                        args = New Object() {cancelUnload, CShort(unloadMode)}
                        VB6Utils.DispatchEvent(frm6, "QueryUnload", args)
                        cancelUnload = CShort(args(0))
                        If cancelUnload <> 0 Then Exit Sub
                    End If
                Next

                'then unload and close all child forms
                For Each frm As Form In MdiChildren
                    Dim frm6 As VB6Form = TryCast(frm, VB6Form)
                    If frm6 IsNot Nothing Then
                        args = New Object() {cancelUnload}
                        VB6Utils.DispatchEvent(frm6, "Unload", args)
                        cancelUnload = CShort(args(0))
                        If cancelUnload <> 0 Then Exit Sub
                        frm6.Close()
                    End If
                Next
            End If
            args = New Object() {cancelUnload}
            VB6Utils.DispatchEvent(Me, "Unload", args)
            cancelUnload = CShort(args(0))
        Finally
            ' A base FormClosing handler may have set e.Cancel on its own. The form counts as
            ' unloaded only if neither that nor an unload handler cancelled.
            If cancelUnload <> 0 Then
                e.Cancel = True
            Else
                FormIsUnloaded = Not e.Cancel
            End If
            FormIsUnloading = False
            ApplicationIsExiting = False
        End Try

    End Sub

    'runs the closing logic for a form that hasn't been created yet (see Close)
    Friend Sub ExecuteOnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.OnFormClosing(e)
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        ' Modal and MDI child forms move the foreground to their owner and dispose themselves on
        ' close when AutoDisposeModalForm is True (a form shown modal, once ShowDialog ends).
        If Not IsDisposed AndAlso (Modal OrElse IsMdiChild) Then
            SetOwnerAsForegroundIfModal()
            If AutoDisposeModalForm AndAlso Not ShowingModal Then MyBase.Dispose()
        End If
        VB6HiddenStartupForm.NotifyFormClosed(Me)
    End Sub

    '---this is the handle of the window that showed this form (only for modal forms)
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property OwnerWindowHandle() As Integer
        Get
            Return m_ownerWindowHandle
        End Get
        Set(ByVal Value As Integer)
            m_ownerWindowHandle = Value
        End Set
    End Property
    Private m_ownerWindowHandle As Integer = 0

    Public Overloads Sub Hide()
        'prevent the OnFormClosing code from being executed
        FormIsHiding = True

        ' The foreground is handed back to the owner before the window disappears.
        SetOwnerAsForegroundIfModal()
        MyBase.Hide()
    End Sub

    Private Sub SetOwnerAsForegroundIfModal()
        If Me.Modal AndAlso Me.ResetForegroundParentForm Then
            ' An explicit OwnerWindowHandle takes priority over the native owner window. Nothing
            ' happens when neither is available.
            If Me.OwnerWindowHandle <> 0 Then
                VB6SpecialMethods.SetAsForegroundWindow(Me.OwnerWindowHandle)
            Else
                'retrieve the owner window for this window handle
                Dim ownerHwnd As Integer = APIWrappers.GetOwnerWindowHandle(hWnd)
                If ownerHwnd <> 0 Then VB6SpecialMethods.SetAsForegroundWindow(ownerHwnd)
            End If
        End If
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = VB6Support.FixNullString0(Value)
        End Set
    End Property

    'this property has no meaning in WinForms: it always returns False, and assigning True raises an error
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("The ClipControls property isn't supported. Assigning a True value to this property throws an exception."), VB6Annotation(WarningID:=VB6WarningID.ClipControls)> _
    Property ClipControls() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")
            End If
        End Set
    End Property

    Private m_DrawMode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbCopyPen
    <VB6Annotation(WarningID:=VB6WarningID.DrawMode), DefaultValue(GetType(VBRUN.DrawModeConstants), "13")> _
    Public Property DrawMode() As VBRUN.DrawModeConstants
        Get
            Return m_DrawMode
        End Get
        Set(ByVal Value As VBRUN.DrawModeConstants)
            m_DrawMode = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.HasDC), Obsolete("The HasDC property isn't supported and always returns False.")> _
    Public ReadOnly Property HasDC() As Boolean
        Get
            Return False
        End Get
    End Property

    Private m_hDCGraphics As Graphics
    Private m_hDC As Integer
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.hDC)> _
    Public ReadOnly Property hDC() As Integer
        Get
            ' The device context is created on first read and kept, together with its Graphics,
            ' until ReleaseHdc. Repeated reads return the same handle.
            If m_hDC = 0 Then
                m_hDCGraphics = AllocateGraphics(Nothing)
                m_hDC = m_hDCGraphics.GetHdc().ToInt32()
            End If
            Return m_hDC
        End Get
    End Property

    'release the Hdc
    Sub ReleaseHdc()
        If m_hDC <> 0 Then
            Try
                m_hDCGraphics.ReleaseHdc(New IntPtr(m_hDC))
                ' The Graphics is returned through ReleaseGraphics, which either disposes it or
                ' invalidates the form depending on AutoRedraw and double buffering.
                ReleaseGraphics(m_hDCGraphics)
            Catch ex As Exception
                'ReleaseHdc might throw an exception
                Trace.WriteLine(String.Format("Error in {0}.ReleaseHdc method: {1}", Name, ex.Message))
            End Try
            ' The handle is cleared even when releasing fails, so the next read of hDC allocates a
            ' fresh device context.
            m_hDC = 0
        End If
    End Sub

    '------- HelpContextId, WhatsThis properties

    <DefaultValue(0), Localizable(True), Category("Help")> _
    Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal Value As Integer)
            m_HelpContextID = Value
        End Set
    End Property
    Private m_HelpContextID As Integer

    <Category("Help"), DefaultValue(False), Localizable(True)> _
    Property WhatsThisButton() As Boolean
        Get
            Return Me.HelpButton
        End Get
        Set(ByVal Value As Boolean)
            'this sets the button's visibility
            Me.HelpButton = Value
            ' Showing the button turns WhatsThisHelp on, and turning WhatsThisHelp off hides the
            ' button. Each setter checks the current state first, so they cannot call each other
            ' in a loop.
            If Value AndAlso Not Me.WhatsThisHelp Then Me.WhatsThisHelp = True
        End Set
    End Property

    Private m_WhatsThisHelp As Boolean
    <Localizable(True), DefaultValue(False), Category("Help")> _
    Property WhatsThisHelp() As Boolean
        Get
            Return m_WhatsThisHelp
        End Get
        Set(ByVal Value As Boolean)
            m_WhatsThisHelp = Value
            'the button is hidden when WhatsThisHelp is False
            If Not Value AndAlso Me.WhatsThisButton Then Me.WhatsThisButton = False
        End Set
    End Property

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Falls back to the standard HelpRequested handling when the help file cannot be shown.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, 0) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Sub WhatsThisMode()
        APIWrappers.WhatsThisMode(Me.Handle)
    End Sub

    '-------OLE drag and drop events
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Localizable(True), Category("Behavior")> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            m_OLEDropMode = Value
            ' Any drop mode other than vbOLEDropNone enables the native AllowDrop.
            Me.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no drag data, so an empty argument object is created for the vbLeave
        ' notification.
        Dim dre As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, dre, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Public Shadows Event DragDrop As VB6DragDropEventHandler
    Public Shadows Event DragOver As VB6DragOverEventHandler

    '-----------------------------------------------------------------------------------
    ' LinkMode and DDE event support
    '-----------------------------------------------------------------------------------

    Private m_DDEHelper As DDEHelper
    Friend ReadOnly Property DDEHelper() As DDEHelper
        Get
            ' The DDE helper is created on first use, so reading LinkMode or LinkTopic creates it.
            If m_DDEHelper Is Nothing Then
                m_DDEHelper = New DDEHelper(Me)
            End If
            Return m_DDEHelper
        End Get
    End Property

    <DefaultValue(CShort(0)), Category("DDE")> _
    Public Property LinkMode() As Short
        Get
            Return CShort(Me.DDEHelper.LinkMode)
        End Get
        Set(ByVal Value As Short)
            Me.DDEHelper.LinkMode = CType(Value, VBRUN.LinkModeConstants)
        End Set
    End Property

    <Category("DDE"), DefaultValue("")> _
    Public Property LinkTopic() As String
        Get
            Return Me.DDEHelper.LinkTopic
        End Get
        Set(ByVal Value As String)
            Me.DDEHelper.LinkTopic = Value
        End Set
    End Property

    '---standard events

    Public Event LinkClose As VB6EventHandler
    Public Event LinkOpen As VB6ByrefShortEventHandler
    <Obsolete("The LinkError event isn't supported. This event never fires in converted .NET projects."), VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
    Public Event LinkError As VB6ByrefShortEventHandler
    Public Event LinkExecute As VB6LinkExecuteEventHandler

    '---bound controls

    Sub UpdateDataSource()
        For Each ctrlObj As Object In Controls6
            UpdateDataSource(ctrlObj)
        Next
    End Sub

    Sub UpdateDataSource(ByVal ctrl As Object)
        Dim ctrlBound As IVB6BoundControl = TryCast(ctrl, IVB6BoundControl)
        ' Controls that are not bound, or have no data source, are skipped.
        If ctrlBound IsNot Nothing AndAlso ctrlBound.RealDataSource IsNot Nothing Then
            ctrlBound.RealDataSource.UpdateDataSource(ctrlBound)
        End If
    End Sub

    ''' <summary>
    ''' Refresh all child controls, including nested controls if includeNestedControls is True
    ''' </summary>
    Public Sub RefreshChildControls(Optional ByVal includeNestedControls As Boolean = False)
        ' Without nesting, only direct children are refreshed. Controls6 also lists nested
        ' components, and only the Control instances among them are refreshed.
        If Not includeNestedControls Then
            For Each ctrl As Control In Me.Controls
                ctrl.Refresh()
            Next
        Else
            'all components (not only Controls); refresh only the controls
            For Each ctrl As Object In Controls6
                If TypeOf ctrl Is Control Then
                    CType(ctrl, Control).Refresh()
                End If
            Next
        End If
    End Sub

    '--- MouseLeave event

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    '-----------------------------------------------------------------------------------
    ' Conversion operators
    '-----------------------------------------------------------------------------------

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Form
        Return VB6Variant.ConvertToType(Of VB6Form)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Form) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Form)(obj)
    End Operator

End Class
