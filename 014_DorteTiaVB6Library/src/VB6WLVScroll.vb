Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.CodeDom

Imports System.Windows.Forms
Imports System.Drawing
Imports DorteTia.VB6Library.Events

''' <summary>
''' Vertical scroll bar that exposes the VB6 Min, Max and Value model on top of VScrollBar. Max may
''' be set below Min; the base bounds then stay ordered and the value is mirrored. Change is raised
''' for programmatic changes and once after a user scroll ends, and Scroll while the user scrolls.
''' </summary>
<ToolboxItem(False), _
 DefaultEvent("Change"), _
 VB6Object("MSWLess.WLVScroll", DefaultPropertyValues:="LargeChange=1,Max=32767,TabStop=True,SmallChange=1", DefaultMember:="Value")> _
Public Class VB6WLVScroll
    Inherits VScrollBar
    Implements IVB6Control, IClassicDragDrop

#Region "IVB6Control members"
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ' the underlying .NET control
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property NetObject() As VScrollBar
        Get
            Return Me
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself."), _
     VB6Annotation(WarningID:=VB6WarningID.Object), _
     Browsable(False)> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property
#End Region

#Region "Scroll and Value properties"
    ' indicates whether the Minimum and Maximum property values are
    ' inverted with respect to the VB6 control
    Private MinMaxInverted As Boolean = False
    ' flag used to temporarily disable Change event
    Private IgnoreChangeEvent As Boolean

    ' the VB6 LargeChange property
    Private m_LargeChange As Short = 1

    ' the IgnoreLargeChange property
    Private m_IgnoreLargeChange As Boolean = True

    ' the VB6 SmallChange property
    Private m_SmallChange As Short = 1

    ' VB6 defaults to Value=Min when Min > Max
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Min() As Short
        Get
            ' Reads the VB6 Min from whichever base bound holds it. The base bounds are Integer,
            ' so one outside the Short range makes CShort throw OverflowException.
            Return CShort(Functions.IIF(Of Integer)(MinMaxInverted = False, Minimum, Maximum))
        End Get
        Set(ByVal value As Short)
            SetMinMax(value, Max)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Max() As Short
        Get
            Return CShort(Functions.IIF(Of Integer)(MinMaxInverted = False, Maximum, Minimum))
        End Get
        Set(ByVal value As Short)
            SetMinMax(Min, value)
        End Set
    End Property

    ''' <summary>
    ''' Applies a VB6 Min/Max pair, which may come in either order. The base control always gets
    ''' Minimum &lt;= Maximum, so a VB6 pair of Min 10 and Max 0 is stored as 0..10 with
    ''' MinMaxInverted set. The previous value is then kept, or clamped to the new range.
    ''' </summary>
    Private Sub SetMinMax(ByVal min As Short, ByVal max As Short)
        ' save current value for later
        Dim savedValue As Short = Value

        ' setting min > max is cheched first by VB6
        MinMaxInverted = max < min
        ' From here on MinMaxInverted tells Min, Max and Value to read the base bounds and
        ' position mirrored.
        If MinMaxInverted = True Then
            ' invert min and max because value < minimum and value > maximum 
            ' throw exceptions in VB.Net
            Dim swap As Short = min
            min = max
            max = swap
        End If

        ' set new min and max
        IgnoreChangeEvent = True
        ' Change is suppressed while the bounds move, so any value adjustment the new bounds cause
        ' does not raise it.
        MyBase.Minimum = min
        MyBase.Maximum = max

        ' set value inside the new bounds
        If savedValue < min Then
            ' The flag is cleared before a clamped assignment so that moving the value into the
            ' new range raises Change. When the saved value still fits, the flag is cleared after
            ' the assignment, so re-applying the value raises nothing.
            IgnoreChangeEvent = False
            Value = min
        ElseIf savedValue > max Then
            IgnoreChangeEvent = False
            Value = max
        Else
            Value = savedValue
            IgnoreChangeEvent = False
        End If
    End Sub

    <Category("Behavior"), DefaultValue(CShort(0))> _
    Public Shadows Property Value() As Short
        Get
            ' In inverted mode a base position p maps to Minimum + Maximum - p. With VB6 Min 10
            ' and Max 0 (base 0..10), a base value of 3 reads as 7, and the top of the bar reads
            ' as 10.
            Return CShort(Functions.IIF(Of Integer)(MinMaxInverted = False, MyBase.Value, MyBase.Minimum + (MyBase.Maximum - MyBase.Value)))
        End Get
        Set(ByVal value As Short)
            ' invert value if property has been inverted
            If MinMaxInverted = True Then
                ' Same mirror in reverse. Applying it twice gives back the input, so get and set
                ' agree.
                value = CShort(MyBase.Minimum + (MyBase.Maximum - value))
            End If
            ' A result outside the base Minimum..Maximum makes ScrollBar.Value throw
            ' ArgumentOutOfRangeException.
            MyBase.Value = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(CShort(1))> _
    Public Shadows Property LargeChange() As Short
        Get
            Return m_LargeChange
        End Get
        Set(ByVal value As Short)
            m_LargeChange = value
            ' While IgnoreLargeChange is True the value is only stored and the base step is left
            ' as it is. A base LargeChange above 1 lowers the highest value the user can reach to
            ' Maximum - LargeChange + 1, for example 91 with Maximum 100 and LargeChange 10.
            If IgnoreLargeChange = False Then
                MyBase.LargeChange = value
            End If
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property IgnoreLargeChange() As Boolean
        Get
            Return m_IgnoreLargeChange
        End Get
        Set(ByVal value As Boolean)
            If m_IgnoreLargeChange <> value Then
                ' Switching on forces the base step to 1 so the thumb can reach Maximum. Switching
                ' off restores the stored VB6 LargeChange.
                m_IgnoreLargeChange = value
                ' set LargeChange to the desire value
                MyBase.LargeChange = Functions.IIF(Of Integer)(value, 1, m_LargeChange)
            End If
        End Set
    End Property

    <DefaultValue(CShort(1)), Category("Behavior")> _
    Public Shadows Property SmallChange() As Short
        Get
            Return m_SmallChange
        End Get
        Set(ByVal value As Short)
            m_SmallChange = value
            MyBase.SmallChange = value
        End Set
    End Property

    ' the Change event, raised when the value changes
    Public Event Change As VB6EventHandler

    ' replacement for OnValueChanged that checks IgnoreChangeEvent
    Protected Overrides Sub OnValueChanged(ByVal e As System.EventArgs)
        ' important: call the base handler first
        MyBase.OnValueChanged(e)

        ' Change is held back during OnScroll, which raises it later through FirePendingChange,
        ' and while SetMinMax moves the bounds.
        If isScrolling = False AndAlso IgnoreChangeEvent = False Then
            ' raise the Change event
            VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub

    ' the Scroll event, raised while the user drags the thumb
    Public Shadows Event Scroll As VB6EventHandler

    ' flag telling that we are processing a scroll event
    Private isScrolling As Boolean

    ' flag telling that we must raise the ChangeEvent when user releases the mouse
    Private pendingChangeEvent As Boolean

    ' replacement for empty OnScroll that raise the Scroll events
    Protected Overrides Sub OnScroll(ByVal e As ScrollEventArgs)
        ' important: call the base handler first
        MyBase.OnScroll(e)

        ' the scroll operation is over: raise the deferred Change event
        If e.Type = ScrollEventType.EndScroll Then FirePendingChange()

        ' ignore keyboard events when the current didn't change
        If e.OldValue = e.NewValue Then Exit Sub

        ' While isScrolling is set, the Value assignment below does not raise Change; only Scroll
        ' is raised here.
        Try
            isScrolling = True

            ' first raise the Change event
            MyBase.Value = e.NewValue

            ' then raise the Scroll event
            VB6EventDispatcher.Raise(Me, "Scroll")
        Finally
            ' Runs even if a Scroll handler throws, so isScrolling is always cleared and the
            ' Change still follows on release.
            isScrolling = False

            ' mark that we want to fire a Change event when the mouse is released
            pendingChangeEvent = True
        End Try
    End Sub

    ' fire a pending Change event when the left mouse button is released
    Private Sub Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Runs on mouse moves over the control. The first move seen with the left button up raises
        ' the Change deferred by OnScroll.
        If (Control.MouseButtons And System.Windows.Forms.MouseButtons.Left) = 0 Then
            FirePendingChange()
        End If
    End Sub

    ' fire a pending Change event when the user relases a key
    Private Sub Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Handles MyBase.KeyUp because this class's own KeyUp event shadows the Control event. A
        ' keyboard scroll raises its single Change when the key is released.
        FirePendingChange()
    End Sub

    ' fire a pending ChangeEvent, if required
    Private Sub FirePendingChange()
        ' The flag is cleared before raising, so a handler that triggers another mouse move or key
        ' release does not raise Change twice.
        If pendingChangeEvent = True Then
            pendingChangeEvent = False
            VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub

#End Region

#Region "Unsupported members"
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    <Browsable(False)> _
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")> _
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region "Supported properties from the Control base class"
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    Public Sub Move(ByVal left As Single, _
                    Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, _
                    Optional ByVal height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument, so passing it explicitly also keeps the
        ' current value. Current values are read in VB6 units and converted back to pixels along
        ' with the others.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height

        ' One SetBounds call applies all four values together instead of four separate moves.
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
                            VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    ' stores the value of the VB6 MousePointer property
    Private m_MousePointer As MSWLess.MousePointerConstants = MSWLess.MousePointerConstants.wlDefault

    ' stores the value of the VB6 MouseIcon property
    Private m_MouseIcon As Icon

    <DefaultValue(GetType(MSWLess.MousePointerConstants), "0"), Browsable(False)> _
    Public Property MousePointer() As MSWLess.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MSWLess.MousePointerConstants)
            ' The cursor depends on both MousePointer and MouseIcon, so each setter passes the
            ' other's stored value.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    <Browsable(False)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    <DefaultValue(GetType(Icon), Nothing)> _
    Public Property MouseIcon() As Icon
        Get
            ' returns the value set at design time
            Return m_MouseIcon
        End Get
        Set(ByVal value As Icon)
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    Public Shadows Event KeyDown As VB6KeyEventHandler

    ' raise the KeyDown event, and swallow the KeyEventArgs.Handled property
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Public Shadows Event KeyUp As VB6KeyEventHandler

    ' raise the KeyUp event, and swallow the KeyEventArgs.Handled property
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    ' raise the KeyPress event, and swallow the KeyPressEventArgs.Handled property
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ' the VB6 SetFocus method
    Public Sub SetFocus()
        MyBase.Focus()
    End Sub

    Public Shadows Event GotFocus As VB6EventHandler

    ' raise the GotFocus event
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Public Shadows Event LostFocus As VB6EventHandler

    ' raise the LostFocus event
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Public Event Validate As VB6CancelEventHandler

    ' raise the Validate event
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Private m_HelpContextID As Integer

    <DefaultValue(0), Localizable(True), Category("Help")> _
    Public Property HelpContextID() As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(ByVal value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer

    <Localizable(True), DefaultValue(0), Category("Help")> _
    Public Property WhatsThisHelpID() As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base handler, and with it the HelpRequested event, runs only when ShowHelp returns
        ' False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            ' call the base class handler
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region "Drag-and-Drop implementation"
    Private m_DragIcon As Bitmap = Nothing
    <Category("DragDrop"), _
    VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), _
    DefaultValue(GetType(Icon), Nothing)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(ByVal value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
    <Category("DragDrop"), DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ' the VB6 Drag method
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ' the DragDrop event
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ' the DragOver event
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ' implements automatic drag
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Implicit Conversions"
    ' support implicit conversions to and from VB6 Variant
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WLVScroll
        Return VB6Variant.ConvertToType(Of VB6WLVScroll)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6WLVScroll) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6WLVScroll)(obj)
    End Operator
#End Region
End Class
