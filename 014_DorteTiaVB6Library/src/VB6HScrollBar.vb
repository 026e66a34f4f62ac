' Adapts the WinForms horizontal scroll bar to the VB6 HScrollBar object model, with Short-typed
' Min, Max, Value, LargeChange and SmallChange, twip-style coordinates, and VB6 events raised by
' name through VB6EventDispatcher. Min greater than Max is stored as a normal Minimum/Maximum pair
' plus the MinMaxInverted flag, and the Value accessors mirror the position through that flag.
' Change is raised from OnValueChanged for programmatic changes. For user scrolling it is held
' back by isScrolling and pendingChangeEvent until a key-up or a mouse move with the left button
' released. The IgnoreChangeEvent flag silences Change while SetMinMax rewrites the range.
Imports DorteTia.VB6Library.Events


<System.ComponentModel.DefaultEvent("Change")>
<VB6Object("VB.HScrollBar", DefaultPropertyValues:="LargeChange=1,Max=32767,TabStop=True,SmallChange=1", DefaultMember:="Value")>
<System.ComponentModel.ToolboxItem(True)>
Public Class VB6HScrollBar
    Inherits HScrollBar
    Implements IVB6Control
    Implements IClassicDragDrop

    ''' <summary>
    ''' Matches the default of m_IgnoreLargeChange (True), under which the base LargeChange is kept
    ''' at 1 whatever LargeChange stores.
    ''' </summary>
    Public Sub New()
        MyBase.LargeChange = 1
    End Sub


#Region "IVB6Control"

    ''' <summary>
    ''' Hands out the same instance typed as the base HScrollBar, for code that needs the plain
    ''' WinForms members hidden by the Shadows and Overloads below.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As HScrollBar
        Get
            Return Me
        End Get
    End Property


    ''' <summary>
    ''' Shadows the base Name only to satisfy IVB6Component; reads and writes go straight to the
    ''' base property.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property


    ''' <summary>
    ''' Read-only and computed on every read by VB6Utils.GetControlIndex; nothing is stored in this
    ''' control.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    ''' <summary>
    ''' Both directions delegate to VB6Utils, so assigning Container moves the control rather than
    ''' setting a field.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property


    ''' <summary>
    ''' Shadows Control.Parent with an Object-typed result taken from VB6Utils.GetControlParent.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region


#Region "Minimum/Maximum Inversion"

    ' VB6 allows Minimum > Maximum, and inverts the progress
    Private MinMaxInverted As Boolean = False
    ''' <summary>
    ''' Set by SetMinMax while it rewrites Minimum, Maximum and Value, so that OnValueChanged skips
    ''' the Change event for those internal assignments.
    ''' </summary>
    Private IgnoreChangeEvent As Boolean

    ''' <summary>
    ''' Returns the logical VB6 Min: the base Minimum normally, or the base Maximum when the range
    ''' is inverted. For example, after Min = 10 and Max = 0 the base holds Minimum 0 and Maximum
    ''' 10, and Min reads 10.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Min As Short
        Get
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, Minimum, Maximum))
        End Get
        Set(value As Short)
            SetMinMax(value, Max)
        End Set
    End Property

    ''' <summary>
    ''' Mirror of Min. Each setter passes the other bound's current logical value to SetMinMax, so
    ''' assigning Min then Max works in either order.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Max As Short
        Get
            Return CShort(Functions.IIF(Of Integer)(Not MinMaxInverted, Maximum, Minimum))
        End Get
        Set(value As Short)
            SetMinMax(Min, value)
        End Set
    End Property

    ''' <summary>
    ''' Takes logical bounds, which may be reversed, and stores them in ascending order in the base,
    ''' recording the reversal in MinMaxInverted.
    ''' </summary>
    Private Sub SetMinMax(min As Short, max As Short)
        ' Captures the logical value under the old inversion state, so the position can be
        ' reapplied through the new mapping afterwards.
        Dim val As Short = Value

        ' Equal bounds count as not inverted.
        MinMaxInverted = (max < min)

        If MinMaxInverted Then
            Dim temp As Short = min
            min = max
            max = temp
        End If

        ' Suppresses Change for any ValueChanged that the Minimum and Maximum assignments may
        ' trigger.
        IgnoreChangeEvent = True
        Minimum = min
        Maximum = max

        ' After the swap, min and max are the lower and upper bounds. Clamping resets
        ' IgnoreChangeEvent first, so a forced position change does raise Change.
        If val < min Then
            IgnoreChangeEvent = False
            Value = min
        ElseIf val > max Then
            IgnoreChangeEvent = False
            Value = max
        Else
            ' Reassigned even when in range because the inversion may have flipped. Example: Value
            ' 2 under bounds 0..10 becomes base position 8 after inverting, and Change stays
            ' suppressed here.
            Value = val
            IgnoreChangeEvent = False
        End If
    End Sub


    ''' <summary>
    ''' Under inversion the base position is mirrored: logical = Minimum + Maximum - base. With
    ''' bounds 0..10, base 3 reads as 7, and setting 7 stores 3 again.
    ''' </summary>
    <System.ComponentModel.DefaultValue(CShort(0))>
    <System.ComponentModel.Localizable(True)>
    <System.ComponentModel.Category("Behavior")>
    Public Overloads Property Value As Short
        Get
            If Not MinMaxInverted Then
                Return CShort(MyBase.Value)
            Else
                ' The sum is computed as Integer and narrowed by CShort, which throws if the
                ' result falls outside the Short range.
                Return CShort(Minimum + (Maximum - MyBase.Value))
            End If
        End Get
        Set(value As Short)
            ' No range check here; an out-of-range result is left to the base Value setter, which
            ' rejects values outside Minimum..Maximum.
            If MinMaxInverted Then value = CShort(Minimum + (Maximum - value))
            MyBase.Value = value
        End Set
    End Property

#End Region


#Region "LargeChange, IgnoreLargeChange"

    ''' <summary>
    ''' The VB6-visible LargeChange, kept apart from the base value because the base may be pinned
    ''' to 1.
    ''' </summary>
    Private m_LargeChange As Short = 1
    ''' <summary>
    ''' While True, the base LargeChange stays 1, so a page click moves one unit and m_LargeChange
    ''' is only remembered.
    ''' </summary>
    Private m_IgnoreLargeChange As Boolean = True


    <System.ComponentModel.DefaultValue(CShort(1))>
    <System.ComponentModel.Category("Behavior")>
    Public Overloads Property LargeChange As Short
        Get
            Return m_LargeChange
        End Get
        Set(value As Short)
            m_LargeChange = value

            ' The stored value reaches the base only when IgnoreLargeChange is off. Otherwise it
            ' waits until IgnoreLargeChange is set to False.
            If Not IgnoreLargeChange Then
                MyBase.LargeChange = value
            End If
        End Set
    End Property


    <System.ComponentModel.DefaultValue(True)>
    Public Property IgnoreLargeChange As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get

        Set(value As Boolean)
            ' Returning early on an unchanged value avoids rewriting the base LargeChange.
            If m_IgnoreLargeChange = value Then Return
            m_IgnoreLargeChange = value
            ' Turning the flag on pins the base to 1, and turning it off restores the remembered
            ' LargeChange. For example, with LargeChange 10, setting False makes the base page
            ' step 10.
            MyBase.LargeChange = Functions.IIF(Of Integer)(value, 1, m_LargeChange)
        End Set
    End Property

#End Region


#Region "SmallChange"

    ''' <summary>
    ''' The getter returns this stored copy rather than reading the base SmallChange back, so it
    ''' reports exactly what was assigned.
    ''' </summary>
    Private m_SmallChange As Short = 1

    <System.ComponentModel.DefaultValue(CShort(1))>
    <System.ComponentModel.Category("Behavior")>
    Public Overloads Property SmallChange As Short
        Get
            Return m_SmallChange
        End Get
        Set(value As Short)
            m_SmallChange = value
            MyBase.SmallChange = value
        End Set
    End Property

#End Region


#Region "Change Event"

    ''' <summary>
    ''' Raised by name through VB6EventDispatcher rather than with RaiseEvent, both from
    ''' OnValueChanged and from FirePendingChange.
    ''' </summary>
    Public Event Change As VB6EventHandler

    ''' <summary>
    ''' Base handlers always run. Only the VB6 Change event is filtered, by the isScrolling and
    ''' IgnoreChangeEvent flags.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(e As EventArgs)
        MyBase.OnValueChanged(e)

        ' Value changes made inside OnScroll are reported later through pendingChangeEvent, not
        ' here.
        If isScrolling Then Return
        If IgnoreChangeEvent Then Return

        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

#End Region


#Region "Scroll Event"

    Public Event Scroll As VB6EventHandler

    Private isScrolling As Boolean

    ''' <summary>
    ''' Raises the VB6 Scroll event for every user scroll step that actually moves the thumb, and
    ''' defers Change until the interaction ends.
    ''' </summary>
    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)

        ' Steps that do not move the thumb, such as ThumbPosition at the current position, raise
        ' neither Scroll nor a pending Change.
        If e.OldValue = e.NewValue Then Return

        Try
            isScrolling = True
            ' Applied before raising Scroll so Scroll handlers reading Value see the new position.
            ' The resulting OnValueChanged returns early because isScrolling is set.
            MyBase.Value = e.NewValue
            VB6EventDispatcher.Raise(Me, "Scroll")
        Finally
            isScrolling = False
            ' Set in Finally, so a Change is still owed even if a Scroll handler throws.
            pendingChangeEvent = True
        End Try
    End Sub

#End Region


#Region "Mouse Procedures"

#Region "VB6 MouseUp Procedure"

    ''' <summary>
    ''' True after at least one user scroll step whose Change has not yet been raised. Several steps
    ''' collapse into a single Change.
    ''' </summary>
    Private pendingChangeEvent As Boolean

    ''' <summary>
    ''' Wired to MouseMove. It runs on every mouse move over the control and acts only once the left
    ''' button is up, so a deferred Change fires on the first move after a drag or click ends.
    ''' </summary>
    Private Sub Control_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        ' MouseButtons here is the shared Control.MouseButtons state, not e.Button, so it reflects
        ' the live button state.
        If (MouseButtons And MouseButtons.Left) <> 0 Then Return
        FirePendingChange()
    End Sub

    ''' <summary>
    ''' Handles the base KeyUp, which OnKeyUp raises before the VB6 KeyUp is dispatched, so the
    ''' Change from a keyboard scroll precedes the VB6 KeyUp.
    ''' </summary>
    Private Sub Control_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        FirePendingChange()
    End Sub

    ''' <summary>
    ''' Clears the flag before raising, so a Change handler that scrolls again cannot cause a
    ''' duplicate Change for the same interaction.
    ''' </summary>
    Private Sub FirePendingChange()
        If Not pendingChangeEvent Then Return

        pendingChangeEvent = False
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

#End Region

#End Region


#Region "Coordinate System Transformation"

#Region "Left, Top, Width, Height"

    ''' <summary>
    ''' Left, Top, Width and Height convert between pixels and VB6 units through VB6Utils. The True
    ''' flag is passed for sizes and False for positions.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Single.MinValue marks an omitted argument, so passing that value explicitly also keeps the
    ''' current dimension.
    ''' </summary>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' Fallbacks are read through the converting properties, so they are in VB6 units and are
        ' converted back below.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        SetBounds(
            VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False),
            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False)
        )
    End Sub

    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region


#Region "Mouse Pointers"

    ''' <summary>
    ''' Stored alongside m_MouseIcon because each setter passes both to VB6Utils.SetMouseCursor to
    ''' build the cursor.
    ''' </summary>
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault

    <System.ComponentModel.DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    <System.ComponentModel.Browsable(False)>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get

        Set(value As VBRUN.MousePointerConstants)
            ' Called with the new pointer and the current icon before the field is stored. If the
            ' call throws, m_MousePointer keeps its old value.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, Me.Cursor)
            m_MousePointer = value
        End Set
    End Property


    Private m_MouseIcon As Drawing.Icon

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <System.ComponentModel.DefaultValue(GetType(Drawing.Icon), Nothing)>
    <System.ComponentModel.Browsable(False)>
    Public Property MouseIcon As Drawing.Icon
        Get
            Return m_MouseIcon
        End Get

        Set(value As Drawing.Icon)
            ' Mirror of MousePointer: the new icon is combined with the current pointer.
            VB6Utils.SetMouseCursor(m_MousePointer, value, Me.Cursor)
            m_MouseIcon = value
        End Set
    End Property

#End Region


#Region "Keyboard"

#Region "KeyDown, KeyUp"

    Public Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' The base handlers run first; the VB6 KeyDown is then dispatched with the same KeyEventArgs.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub


    Public Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

#End Region


#Region "KeyPress"

    ''' <summary>
    ''' Dispatched after the base OnKeyPress, by VB6Utils.DispatchKeyPressEvent with the same event
    ''' args.
    ''' </summary>
    Public Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

#End Region

#End Region


#Region "GotFocus, LostFocus, SetFocus, HasFocus"

    ''' <summary>
    ''' VB6 name for Focus; the Boolean result of Focus is discarded.
    ''' </summary>
    Public Sub SetFocus()
        MyBase.Focus()
    End Sub


    Public Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub


    Public Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

#End Region


#Region "HWnd"

    ''' <summary>
    ''' The window handle is narrowed to Integer by VB6Utils.GetControlHandle, matching the VB6 Long
    ''' hWnd.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property hWnd As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

#End Region


#Region "Validate Event"

    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Runs the base Validating handlers first, then lets VB6Utils.DispatchValidate raise the VB6
    ''' Validate event with the same CancelEventArgs.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region


#Region "WhatsThis Help, RightToLeft"

    <System.ComponentModel.Localizable(True)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    Public Overloads Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get

        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property


    Private m_HelpContextID As Integer

    <System.ComponentModel.Localizable(True)>
    <System.ComponentModel.Category("Help")>
    <System.ComponentModel.DefaultValue(0)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get

        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property


    Private m_WhatsThisHelpID As Integer

    <System.ComponentModel.Localizable(true)>
    <System.ComponentModel.Category("Help")>
    <System.ComponentModel.DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get

        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the application's HelpFile together with both help IDs and the window handle.
    ''' </summary>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' When VB6Utils.ShowHelp returns True the request counts as handled, and the base
    ''' HelpRequested handlers are not run.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then Return
        MyBase.OnHelpRequested(e)
    End Sub

#End Region


#Region "DragIcon, DragMode, Drag/DragDrop/DragOver"

#Region "DragIcon, DragMode, Drag"

    ''' <summary>
    ''' Stored only; this file never reads it except through the DragIcon property.
    ''' </summary>
    Private m_DragIcon As Drawing.Bitmap = Nothing

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <System.ComponentModel.DefaultValue(GetType(Drawing.Icon), Nothing)>
    Public Property DragIcon As Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Drawing.Bitmap)
            m_DragIcon = value
        End Set
    End Property


    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    <System.ComponentModel.DefaultValue(GetType(VBRUN.DragModeConstants), "0")>
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' Hands the new mode, the m_DragMode field and Control_MouseMoveDD to
            ' VB6Utils.SetDragMode; the setter assigns nothing itself.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property


    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

#End Region

#Region "DragDrop, DragOver"

    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

#End Region

    ''' <summary>
    ''' Passed to VB6Utils.SetDragMode as the mouse-move callback used for automatic dragging.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#End Region


#Region "Operator Overloads"

    ''' <summary>
    ''' Lets a VB6Variant be used where this control is expected, via VB6Variant.ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6HScrollBar
        Return VB6Variant.ConvertToType(Of VB6HScrollBar)(var)
    End Operator


    ''' <summary>
    ''' Wraps this control into a VB6Variant through VB6Variant.ConvertFromType.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6HScrollBar) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

#End Region

End Class
