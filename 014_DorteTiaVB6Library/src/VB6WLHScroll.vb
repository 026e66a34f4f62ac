' Wraps the WinForms horizontal scroll bar in a VB6-style surface. Min, Max and Value are Short,
' and Max may be set below Min: the base range is always stored ascending, and a flag mirrors
' Value through it. The VB6 events (Change, Scroll, key, focus, Validate) are raised by name
' through VB6EventDispatcher or VB6Utils. Change is raised on programmatic value changes and
' suppressed while SetMinMax rewrites the range. During user scrolling it is deferred and raised
' on mouse or key release. Positioning, tooltip, cursor, help and drag-drop are delegated to
' VB6Utils.
Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.MSWLess

<ToolboxItem(False)>
<DefaultEvent("Change")>
<VB6Object("MSWLEss.WLHScroll", DefaultMember:="Value", DefaultPropertyValues:="LargeChange=1,Max=32767,TabStop=True,SmallChange=1")>
Public Class VB6WLHScroll
    Inherits HScrollBar
    Implements IVB6Control
    Implements IClassicDragDrop

    ''' <summary>
    ''' True when the caller asked for Max below Min. Minimum and Maximum are still stored
    ''' ascending, so the Min, Max and Value accessors swap or mirror on read and write.
    ''' </summary>
    Private MinMaxInverted As Boolean = False
    ''' <summary>
    ''' Set only inside SetMinMax. It stops OnValueChanged from raising Change for the intermediate
    ''' values the base control produces while the range and value are rewritten.
    ''' </summary>
    Private IgnoreChangeEvent As Boolean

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
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As HScrollBar
        Get
            Return Me
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Browsable(False)>
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Min As Short
        Get
            ' With Min=10 and Max=0, the base holds Minimum 0 and Maximum 10 with the flag set, so
            ' this returns Maximum, which is 10.
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, Minimum, Maximum))
        End Get
        Set(value As Short)
            ' The current Max is passed so the pair is normalised together. Setting Min above Max
            ' flips the inversion rather than failing.
            SetMinMax(value, Max)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Max As Short
        Get
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, Maximum, Minimum))
        End Get
        Set(value As Short)
            SetMinMax(Min, value)
        End Set
    End Property

    Private Sub SetMinMax(newMin As Short, newMax As Short)
        ' Read through the shadowed Value, so it is in caller coordinates under the old inversion
        ' state.
        Dim oldValue As Short = Value
        MinMaxInverted = newMax < newMin
        If MinMaxInverted Then
            Dim temp As Short = newMin
            newMin = newMax
            newMax = temp
        End If
        ' Assigning Minimum, Maximum or Value on the base can fire ValueChanged, and none of those
        ' intermediate changes should reach VB6 code.
        IgnoreChangeEvent = True
        Minimum = newMin
        Maximum = newMax
        ' Out-of-range values are clamped and raise exactly one Change after the flag clears.
        ' Example: range 0..100 with value 30, then Min set to 200. This normalises to 100..200,
        ' inverted, and 30 < 100, so Value becomes 100 and Change fires.
        If oldValue < newMin Then
            Value = newMin
            IgnoreChangeEvent = False
            VB6EventDispatcher.Raise(Me, "Change")
        ElseIf oldValue > newMax Then
            Value = newMax
            IgnoreChangeEvent = False
            VB6EventDispatcher.Raise(Me, "Change")
        Else
            ' Re-assigned even when unchanged, because the setter re-mirrors into base coordinates
            ' under the new inversion state. This keeps the caller-visible value stable.
            Value = oldValue
            IgnoreChangeEvent = False
        End If
    End Sub

    <Category("Behavior")>
    <DefaultValue(CShort(0))>
    Public Shadows Property Value As Short
        Get
            ' Inverted with base range 0..10, a base value of 3 reads as 0 + (10 - 3) = 7. Raising
            ' Value therefore moves the base position the other way.
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, MyBase.Value, Minimum + (Maximum - MyBase.Value)))
        End Get
        Set(value As Short)
            If MinMaxInverted Then
                ' The mirror formula is its own inverse, so writing 7 stores base 3 and reading
                ' returns 7. The base assignment then reaches OnValueChanged.
                value = CShort(Minimum + (Maximum - value))
            End If
            MyBase.Value = value
        End Set
    End Property

    ''
    ' Overrides the LargeChange property which is
    ' ignored as long as IgnoreLargeChange property is true
    Private m_LargeChange As Int16 = 1
    ''' <summary>
    ''' While True, the base LargeChange stays at 1. m_LargeChange keeps what callers set and is
    ''' what the property reports.
    ''' </summary>
    Private m_IgnoreLargeChange As Boolean = True

    <DefaultValue(CShort(1))>
    <Category("Behavior")>
    Public Shadows Property LargeChange As Short
        Get
            Return m_LargeChange
        End Get
        Set(value As Short)
            m_LargeChange = value
            ' While ignored, the value is only remembered and is applied later, when
            ' IgnoreLargeChange turns False.
            If Not IgnoreLargeChange Then
                MyBase.LargeChange = value
            End If
        End Set
    End Property

    <DefaultValue(True)>
    Public Property IgnoreLargeChange As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get
        Set(value As Boolean)
            If m_IgnoreLargeChange <> value Then
                m_IgnoreLargeChange = value
                ' Example: LargeChange=10 while ignored leaves the base at 1. Setting
                ' IgnoreLargeChange to False pushes 10, and setting it back to True resets the
                ' base to 1.
                MyBase.LargeChange = Functions.IIF(Of Integer)(value, 1, m_LargeChange)
            End If
        End Set
    End Property

    ''
    ' Redefines the SmallChange property as Int16
    Private m_SmallChange As Int16 = 1

    <DefaultValue(CShort(1))>
    <Category("Behavior")>
    Public Shadows Property SmallChange As Short
        Get
            Return m_SmallChange
        End Get
        Set(value As Short)
            m_SmallChange = value
            MyBase.SmallChange = value
        End Set
    End Property

    ''
    ' Reproduces the method to handle "Change" events (which are
    ' fired whenever the value property changes) and a dedicated
    ' method to handle the scroll events
    Public Event Change As VB6EventHandler
    ''' <summary>
    ''' Shadows the base Scroll event. It is raised by name through VB6EventDispatcher, not by the
    ''' base class.
    ''' </summary>
    Public Shadows Event Scroll As VB6EventHandler

    ''' <summary>
    ''' True only while OnScroll assigns the base value, so OnValueChanged can tell user scrolling
    ''' apart from code changes.
    ''' </summary>
    Private isScrolling As Boolean
    ''' <summary>
    ''' Records that a user scroll has changed the value and a Change is still owed until mouse or
    ''' key release.
    ''' </summary>
    Private pendingChangeEvent As Boolean

    Protected Overrides Sub OnValueChanged(e As EventArgs)
        MyBase.OnValueChanged(e)
        ' Change during user scrolling is deferred to FirePendingChange, so dragging the thumb
        ' raises many Scroll events but one Change.
        If Not isScrolling Then
            ' don't fire extraneous events
            If IgnoreChangeEvent Then Return
            VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub

    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)
        ' Scroll messages that leave the value unchanged, such as pressing an arrow at the end of
        ' the range, raise neither Scroll nor a pending Change.
        If e.OldValue = e.NewValue Then
            Return
        End If
        Try
            isScrolling = True
            ' Assigned before raising Scroll so handlers read the new value. The ValueChanged this
            ' triggers is swallowed because isScrolling is set.
            MyBase.Value = e.NewValue
            VB6EventDispatcher.Raise(Me, "Scroll")
        Finally
            isScrolling = False
            ' In Finally, so the flag is reset and the Change is still queued even if a Scroll
            ' handler throws.
            pendingChangeEvent = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs on mouse release. The queued Change fires once the left button is no longer held.
    ''' </summary>
    Private Sub Control_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        ' Control.MouseButtons is the live button state. While the left button is still held, the
        ' queued Change waits.
        If (Control.MouseButtons And MouseButtons.Left) = 0 Then
            FirePendingChange()
        End If
    End Sub

    Private Sub Control_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' Keyboard scrolling raises its Change on key release. If no scroll happened, the pending
        ' flag is clear and nothing fires.
        FirePendingChange()
    End Sub

    Private Sub FirePendingChange()
        ' The flag is cleared before raising, so each deferred change fires at most once even if a
        ' handler re-enters.
        If pendingChangeEvent Then
            pendingChangeEvent = False
            VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub

    ''
    ' Hides some properties and methods
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
    Public Shadows ReadOnly Property DataBindings As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single
        Get
            ' Left, Top, Width and Height convert between the base pixel values and the
            ' container's units through VB6Utils. The boolean is True for sizes and False for
            ' positions.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument.
    ''' </summary>
    Public Shadows Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' An omitted argument takes the current value in the same units as the arguments, so all
        ' four convert uniformly.
        If top = Single.MinValue Then
            top = Me.Top
        End If
        If width = Single.MinValue Then
            width = Me.Width
        End If
        If height = Single.MinValue Then
            height = Me.Height
        End If

        ' All four bounds go into one SetBounds call instead of four separate property
        ' assignments.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False),
                     VB6Utils.ToPixelY(Me, top, False, False),
                     VB6Utils.ToPixelX(Me, width, True),
                     VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    '--- implements the VB-like MousePointer and MouseIcon properties
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.wlDefault
    ''' <summary>
    ''' MousePointer and MouseIcon each pass the other's stored value to SetMouseCursor, so the
    ''' cursor reflects both settings together.
    ''' </summary>
    Private m_MouseIcon As Icon

    <DefaultValue(GetType(MousePointerConstants), "0")>
    <Browsable(False)>
    Public Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As MousePointerConstants)
            ' The cursor is computed from the incoming value before the field is updated.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    <Browsable(False)>
    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property MouseIcon As Icon
        Get
            Return m_MouseIcon
        End Get
        Set(value As Icon)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    ' keyboard and focus events
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' The base handler runs first, then the VB6 KeyDown is dispatched by name with the same
        ' arguments.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    '--- implement the ToolTipText property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The CancelEventArgs is forwarded, so a Validate handler can cancel the focus change.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ' implements the HelpContextID and WhatsThisHelpID properties
    Private m_HelpContextID As Integer

    <DefaultValue(0)>
    <Localizable(True)>
    <Category("Help")>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer

    <Localizable(True)>
    <DefaultValue(0)>
    <Category("Help")>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Uses the application's help file with both help IDs and the window handle.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' Base help handling runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ' implements the DragIcon proprty
    Private m_DragIcon As Bitmap = Nothing

    <DefaultValue(GetType(Icon), Nothing)>
    <Category("DragDrop")>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    ' implements the DragMode property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    <Category("DragDrop")>
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' SetDragMode receives the new mode, the current field and the mouse-move handler used
            ' for automatic dragging. This setter does not assign m_DragMode itself.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ' implements the Drag method
    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ' implements the DragDrop and DragOver events
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Invoked on mouse moves that SetDragMode routes here, to decide whether an automatic drag
        ' should begin.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ' implement conversion between the VB6Variant data type and the native control types
    Public Shared Widening Operator CType(var As VB6Variant) As VB6WLHScroll
        ' Lets VB6Variant values convert implicitly to this control and back, with the conversion
        ' done by the VB6Variant helpers.
        Return VB6Variant.ConvertToType(Of VB6WLHScroll)(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6WLHScroll) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6WLHScroll)(obj)
    End Operator
End Class
