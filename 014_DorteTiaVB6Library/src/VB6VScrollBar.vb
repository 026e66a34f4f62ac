Imports System.ComponentModel
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.Events

<DefaultEvent("Change"), ToolboxItem(True), VB6Object("VB.VScrollBar", DefaultMember:="Value", DefaultPropertyValues:="LargeChange=1,Max=32767,TabStop=True,SmallChange=1")>
Public Class VB6VScrollBar
    Inherits VScrollBar
    Implements IVB6Control, IClassicDragDrop

    ''' <summary>
    ''' The base LargeChange is forced to 1 to match IgnoreLargeChange starting True, while
    ''' m_LargeChange keeps the VB6 value separately.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MyBase.LargeChange = 1
    End Sub

    ''' <summary>
    ''' Returns the instance itself, typed as the base VScrollBar.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Overloads ReadOnly Property NetObject As VScrollBar
        Get
            Return Me
        End Get
    End Property

    ' replace the name property
    Overloads Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Int16 Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property


    ' replace Min/Max VScroll Bar properties (cannot override because we need Browsable(false))
    Dim MinMaxInverted As Boolean = False

    ''' <summary>
    ''' Min reads the base Minimum normally but the base Maximum when inverted; e.g. VB6 Min=10,
    ''' Max=0 is stored as Minimum=0, Maximum=10 with MinMaxInverted True, so Min returns 10. The
    ''' setter pairs the new value with the current Max.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Min As Int16
        Get
            Return IIF(Not MinMaxInverted, Minimum, Maximum)
        End Get
        Set(ByVal value As Int16)
            SetMinMax(value, Me.Max)
        End Set
    End Property

    ''' <summary>
    ''' Mirror of Min: normally the base Maximum, the base Minimum when inverted, and the setter
    ''' keeps the current Min.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Max As Int16
        Get
            Return IIF(Not MinMaxInverted, Maximum, Minimum)
        End Get
        Set(ByVal value As Int16)
            SetMinMax(Me.Min, value)
        End Set
    End Property

    ' NOTE: This is to workaround the bug in the .NET ScrollBar properties which don't allow the Max to be altered when the Value is at its maximum
    Private IgnoreChangeEvent As Boolean

    ''' <summary>
    ''' Rewrites both bounds together: the VB6 Value is saved first, the pair is put in ascending
    ''' order for the base control, and the saved value is then clamped or written back. Example:
    ''' Min=0, Max=100, Value=50, then Max=20 leaves base 0..20 and Value 20.
    ''' </summary>
    Private Sub SetMinMax(ByVal min As Int16, ByVal max As Int16)
        ' store the Value so we can restore it later
        Dim value As Int16 = Me.Value
        MinMaxInverted = max < min
        If MinMaxInverted Then
            Dim tmp As Int16 = min
            min = max
            max = tmp
        End If
        ' Set before the bounds change, because assigning the base Minimum or Maximum can move the
        ' base value and raise ValueChanged, which must not become a VB6 Change.
        IgnoreChangeEvent = True
        MyBase.Minimum = min : MyBase.Maximum = max
        ' The comparisons use the swapped, ascending bounds; the suppression is lifted before a
        ' clamped value is written.
        If value < min Then
            ' we must restore the Value property ourselves
            IgnoreChangeEvent = False
            Me.Value = min
        ElseIf value > max Then
            ' we must restore the Value property ourselves
            IgnoreChangeEvent = False
            Me.Value = max
        Else
            ' value should be still OK
            Me.Value = value
            ' Cleared only after the write-back, so restoring an in-range value raises no Change.
            IgnoreChangeEvent = False
        End If
    End Sub

    ' VB6 Value property
    <Category("Behavior"), DefaultValue(CShort(0)), Localizable(True)>
    Overloads Property Value() As Int16
        Get
            ' invert the value if the max < min
            Return IIF(Not MinMaxInverted, MyBase.Value, Minimum + (Maximum - MyBase.Value))
        End Get
        Set(ByVal value As Int16)
            ' With base Minimum=0 and Maximum=10 inverted, VB6 Value 8 is stored as 0 + (10 - 8) =
            ' 2, which the getter maps back to 8.
            If MinMaxInverted Then
                ' invert the value if the max < min
                value = Minimum + (Maximum - value)
            End If
            ' The base setter enforces the Minimum..Maximum range on the stored value.
            MyBase.Value = value
        End Set
    End Property

    ' replace .NET LargeChange property
    Dim m_LargeChange As Int16 = 1
    ''' <summary>
    ''' While True the base LargeChange stays 1; the Windows Forms scroll bar lets the user reach
    ''' only Maximum - LargeChange + 1, so with Max=100 and LargeChange=10 the thumb would stop at
    ''' 91.
    ''' </summary>
    Dim m_IgnoreLargeChange As Boolean = True
    <DefaultValue(CShort(1)), Category("Behavior")>
    Overloads Property LargeChange As Int16
        Get
            Return m_LargeChange
        End Get
        Set(value As Int16)
            m_LargeChange = value
            ' The VB6 value is always stored, but reaches the base control only when large changes
            ' are not being ignored.
            If Not m_IgnoreLargeChange Then MyBase.LargeChange = value
        End Set
    End Property

    <DefaultValue(True), Category("Behavior")>
    Overloads Property IgnoreLargeChange As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get
        Set(value As Boolean)
            ' The base value switches between 1 and the stored LargeChange only on an actual
            ' change of the flag.
            If m_IgnoreLargeChange <> value Then
                m_IgnoreLargeChange = value
                MyBase.LargeChange = IIF(value, 1, m_LargeChange)
            End If
        End Set
    End Property

    <Category("Behavior"), DefaultValue(1S)>
    Overloads Property SmallChange As Int16
        Get
            Return m_SmallChange
        End Get
        Set(ByVal value As Int16)
            ' The getter returns this stored copy, while the base control receives the same value.
            m_SmallChange = value
            MyBase.SmallChange = value
        End Set
    End Property
    Dim m_SmallChange As Int16 = 1


    ' VB6 Change event
    Public Event Change As VB6EventHandler
    ''' <summary>
    ''' Base handlers run first; Change is skipped during a user scroll, where it is left pending,
    ''' and while SetMinMax holds IgnoreChangeEvent.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(e As EventArgs)
        MyBase.OnValueChanged(e)
        If Not isScrolling AndAlso Not IgnoreChangeEvent Then
            VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub

    ' VB6 Scroll event
    Public Event Scroll As VB6EventHandler
    Private isScrolling As Boolean
    Private pendingChangeEvent As Boolean

    ''' <summary>
    ''' Base handlers run first and may adjust NewValue; a scroll that moves nothing raises neither
    ''' Scroll nor a pending Change.
    ''' </summary>
    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)
        If e.OldValue <> e.NewValue Then
            Try
                ' Makes OnValueChanged skip Change while the new value is pushed to the base
                ' before Scroll is raised.
                isScrolling = True
                MyBase.Value = e.NewValue
                VB6EventDispatcher.Raise(Me, "Scroll")
            Finally
                isScrolling = False
                pendingChangeEvent = True
            End Try
        End If
    End Sub

    'Release StopTracking event
    Private Sub Control_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        ' Runs on mouse moves over the control; once the left button is no longer held, any Change
        ' left pending by a drag is raised.
        If (Control.MouseButtons And MouseButtons.Left) = 0 Then
            FirePendingChange()
        End If
    End Sub

    Private Sub Control_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' This handler runs inside MyBase.OnKeyUp, so a pending Change is raised before OnKeyUp
        ' dispatches the VB6 KeyUp.
        FirePendingChange()
    End Sub

    'Raise VB6 Change event
    Private Sub FirePendingChange()
        If pendingChangeEvent Then
            ' Cleared before raising, so each scroll sequence yields one Change and a call from
            ' inside a Change handler finds nothing pending.
            pendingChangeEvent = False
            VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub

    ' replace Left/Top Width/Height properties
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Left As Single
        Get
            ' Left, Top, Width and Height convert between pixels and VB6 units on every access;
            ' positions pass False and sizes True as the third argument.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Overloads Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ' Move method
    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument, so the current VB6-unit value is read and
        ' converted back; all four bounds are then applied in one SetBounds call.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Overloads Sub ZOrder(Optional position As Integer = 0)
        ' Forwards to VB6Utils, with 0 as the default position.
        VB6Utils.ZOrder(Me, position)
    End Sub


    ' VB6 MousePointer property (remove default/reset VB.NET property)
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault
    <Browsable(False), DefaultValue(GetType(MousePointerConstants), "0")>
    Public Overloads Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MousePointerConstants)
            ' The cursor is chosen from the new pointer and the stored icon before the field is
            ' updated.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, Cursor)
            m_MousePointer = value
        End Set
    End Property

    ' MouseIcon property
    Private m_MouseIcon As Icon
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing), Browsable(False)>
    Public Overloads Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The stored pointer and the new icon together decide the cursor, mirroring the
            ' MousePointer setter.
            VB6Utils.SetMouseCursor(m_MousePointer, value, Cursor)
            m_MouseIcon = value
        End Set
    End Property


    ' VB6 KeyDown event
    Public Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Base KeyDown handlers run first, then the VB6 KeyDown is dispatched with the same
        ' arguments.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    ' VB6 KeyUp event
    Public Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    ' VB6 KeyPress event
    Public Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' The VB6 KeyPress is dispatched after the base handlers, with the same KeyPressEventArgs.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ' SetFocus method
    Public Sub SetFocus()
        ' VB6 SetFocus maps to Control.Focus, whose Boolean result is discarded.
        Focus()
    End Sub

    ' VB6 GotFocus event
    Public Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        ' The VB6 GotFocus follows the base handlers; LostFocus below works the same way.
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ' VB6 LostFocus event
    Public Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ' hWnd property
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads ReadOnly Property hWnd() As Integer
        Get
            ' The window handle is returned as an Integer through VB6Utils.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property


    ' VB6 Validate event
    Public Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The VB6 Validate is dispatched after the base Validating handlers, passing the same
        ' CancelEventArgs.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ' RightToLeft property
    <Browsable(True), Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(False), Localizable(True)>
    Shadows Property RightToLeft As Boolean
        Get
            ' Exposes the base RightToLeft setting as a Boolean, read and written through
            ' VB6Utils.
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ' HelpContextID property
    Private m_HelpContextID As Integer
    <Localizable(True), DefaultValue(0), Category("Help")>
    Public Property HelpContextID As Integer
        Get
            ' Only stored here; ShowWhatsThis and OnHelpRequested pass it to VB6Utils.
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    ' WhatsThisHelpID property
    Private m_WhatsThisHelpID As Integer
    <Localizable(True), DefaultValue(0), Category("Help")>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    ' ShowWhatsThis method
    Public Sub ShowWhatsThis()
        ' Uses the application help file from VB6Methods.App6 together with both help IDs.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ' ShowHelp method
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' show the help (if requested) and fall back to .NET if not
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

    ' DragIcon property
    Private m_DragIcon As Bitmap = Nothing
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing)>
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    ' DragMode property
    Private m_DragMode As DragModeConstants = DragModeConstants.vbManual
    <DefaultValue(GetType(DragModeConstants), "0")>
    Public Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As DragModeConstants)
            ' The field is not assigned here; it goes to SetDragMode together with
            ' Control_MouseMoveDD, the mouse-move handler used for automatic dragging.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ' Drag method
    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag)
        ' With no argument this begins a drag.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ' VB6 DragDrop event
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ' VB6 DragOver event
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Lets VB6Utils decide on each mouse move whether an automatic drag should start; Nothing
        ' is passed as the third argument.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ' Casting this object to/from a VB6Variant object 
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6VScrollBar
        ' Lets a VB6Variant be assigned to a VB6VScrollBar variable, with VB6Variant doing the
        ' conversion.
        Return VB6Variant.ConvertToType(Of VB6VScrollBar)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6VScrollBar) As VB6Variant
        ' The reverse conversion, wrapping the control in a VB6Variant.
        Return VB6Variant.ConvertFromType(Of VB6VScrollBar)(obj)
    End Operator

End Class
