Imports System.ComponentModel
Imports DorteTia.VB6Library.Events
Imports DorteTia.VB6Library.MSComctlLib

''' <summary>
''' Exposes the old slider's members on a TrackBar. The logical Min, Max and Value may run in
''' descending order or on a vertical slider, while the base Minimum, Maximum and Value stay
''' ascending. MinMaxInverted and AdjustValue translate between the two.
''' </summary>
<ToolboxItem(True)>
<VB6Object("MSComctlLib.Slider", DefaultMember:="Value", IgnoreMembers:="Appearance|Negotiate")> _
<DefaultEvent("Click")>
Public Class VB6Slider
    Inherits TrackBar
    Implements IVB6Control
    Implements IClassicDragDrop

#Region "Property BorderStyle"
    ''' <summary>
    '''   Returns or sets the border style for an object. Always flat by default.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)> _
    <Browsable(False)> _
    <Obsolete("The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property BorderStyle As Integer
        Get
            Return 1
        End Get
        Set(value As Integer)
            ' Assigning 1 does nothing, so converted code that sets the default style still runs.
            If value <> 1 Then VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Assigning a value other than 1 throws an exception.")
        End Set
    End Property
#End Region

    ' The Minimum and Maximum of the underlying control are swapped when
    ' Min is greater than Max; this flag tracks that state.
    Private MinMaxInverted As Boolean = False
    ' Set to True once a Value has been assigned.
    Private ValueHasBeenAssigned As Boolean = False

    ''' <summary>
    '''  Returns or sets the name of the control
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
    '''  Returns the index of the control in a control array
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    '''  Returns or sets the container of the control
    ''' </summary>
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

    ''' <summary>
    '''  Returns the form that contains the control
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    '''  Returns the underlying .NET control
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property NetObject As TrackBar
        Get
            ' Returns the same instance rather than a separate control, as Object does.
            Return Me
        End Get
    End Property

    ''' <summary>
    '''  Returns or sets the smallest value that the Value property can hold. Applies only to slider controls
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Min As Integer
        Get
            ' Returns the logical Min, which is the track bar's Maximum while inverted.
            Return IIF(Not MinMaxInverted, Me.Minimum, Me.Maximum)
        End Get
        Set(value As Integer)
            ' Pairs the new Min with the current logical Max so the inversion is recomputed from
            ' both logical bounds. Example: Max 0, then Min 10, stores Minimum 0 and Maximum 10
            ' and sets MinMaxInverted.
            SetMinMax(value, Max)
        End Set
    End Property

    ''' <summary>
    ''' Applies logical bounds that may arrive in either order while keeping the logical Value. The
    ''' track bar always receives Minimum no greater than Maximum, and MinMaxInverted records
    ''' whether the caller's Min was the larger one.
    ''' </summary>
    Private Sub SetMinMax(min As Integer, max As Integer)
        ' save current value
        Dim savedValue As Integer = Value
        ' Equal bounds count as not inverted.
        MinMaxInverted = max < min
        If MinMaxInverted Then
            Dim tmp As Integer = min
            min = max
            max = tmp
        End If
        Me.Minimum = min
        Me.Maximum = max
        ' keep the saved value within the new range
        If savedValue < min Then
            savedValue = min
        ElseIf savedValue > max Then
            savedValue = max
        End If
        ' The Value setter mirrors again under the new state, so the logical value reads back
        ' unchanged wherever it still fits. This assignment also sets ValueHasBeenAssigned and can
        ' raise Change.
        Value = savedValue
    End Sub

    ''' <summary>
    '''  Returns or sets the largest value that the Value property can hold. Applies only to slider controls
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Max As Integer
        Get
            ' Returns the logical Max, the mirror of Min above.
            Return IIF(Not MinMaxInverted, Me.Maximum, Me.Minimum)
        End Get
        Set(value As Integer)
            SetMinMax(Min, value)
        End Set
    End Property

    ' Values of this prop are inverted in VB6, if Min > Max
    ''' <summary>
    '''  Returns or sets the control's value
    ''' </summary>
    <DefaultValue(0)>
    <Category("Behavior")>
    Public Shadows Property Value As Integer
        Get
            Return AdjustValue(MyBase.Value)
        End Get
        Set(value As Integer)
            MyBase.Value = AdjustValue(value)
            ' This is set only after the base assignment succeeds. SetMinMax and the vertical
            ' orientation reset also set it, because they assign through this setter.
            ValueHasBeenAssigned = True
        End Set
    End Property

    ''' <summary>
    ''' Maps between the logical value and the track bar's own value. The range is mirrored when
    ''' exactly one of MinMaxInverted and vertical orientation holds. The mapping is its own
    ''' inverse, so the Value getter and setter share it. Example: Minimum 0, Maximum 10 and
    ''' mirrored, 3 becomes 7 and 7 becomes 3.
    ''' </summary>
    Private Function AdjustValue(value As Integer) As Integer

        Dim swapGrow As Boolean = MinMaxInverted
        If Orientation = OrientationConstants.ccOrientationVertical Then
            swapGrow = Not swapGrow
        End If
        If swapGrow Then
            ' CShort narrows the mirrored result to Short, so a result outside -32768..32767
            ' raises an overflow before the clamp is reached.
            value = CShort(Minimum + (Maximum - value))
        End If
        ' enforce limits
        value = Math.Min(Math.Max(value, Minimum), Maximum)
        Return value
    End Function

    ''' <summary>
    '''  Returns the number of ticks lying between minimum and maximum
    ''' </summary>
    Public ReadOnly Property GetNumTicks As Integer
        Get
            ' Uses the track bar's ascending bounds, and integer division truncates. Example: Min 0,
            ' Max 10, TickFrequency 3 gives 3.
            Return (Me.Maximum - Me.Minimum) \ TickFrequency
        End Get
    End Property

    ''' <summary>
    '''  Returns or sets a value that indicates the horizontal or vertical 
    '''  alignment and scrolling behaviour of an object
    ''' </summary>
    <DefaultValue(GetType(OrientationConstants), "0")>
    <Category("Appearance")>
    <Localizable(True)>
    Public Shadows Property Orientation As OrientationConstants
        Get
            Dim res As System.Windows.Forms.Orientation = MyBase.Orientation
            If res = System.Windows.Forms.Orientation.Horizontal Then
                Return OrientationConstants.ccOrientationHorizontal
            Else
                Return OrientationConstants.ccOrientationVertical
            End If
        End Get
        Set(value As OrientationConstants)
            Select Case value
                Case OrientationConstants.ccOrientationHorizontal
                    MyBase.Orientation = System.Windows.Forms.Orientation.Horizontal

                Case OrientationConstants.ccOrientationVertical
                    ' The Value reset below goes through the Value setter after the orientation
                    ' has changed, so 0 is mapped under the vertical rules. Switching to
                    ' horizontal leaves the value alone.
                    MyBase.Orientation = System.Windows.Forms.Orientation.Vertical
                    ' I have noticed that VB6 also sets this prop to 0, both
                    ' at design-time and at runtime. I have no explanation
                    ' for this, so lets suppose that this is a bug
                    Value = 0

                Case Else
                    ' For values outside the two constants the base orientation is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    '''  Returns or sets an integer specifying where ticks are shown if the 
    '''  ticks are shown
    ''' </summary>
    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(TickStyleConstants), "0")>
    Public Shadows Property TickStyle As TickStyleConstants
        Get
            Dim res As System.Windows.Forms.TickStyle = MyBase.TickStyle
            Select Case res
                Case System.Windows.Forms.TickStyle.None
                    Return TickStyleConstants.sldNoTicks
                Case System.Windows.Forms.TickStyle.BottomRight
                    Return TickStyleConstants.sldBottomRight
                Case System.Windows.Forms.TickStyle.TopLeft
                    Return TickStyleConstants.sldTopLeft
                ' TickStyle.Both and any other base value both map to sldBoth.
                Case Else
                    Return TickStyleConstants.sldBoth
            End Select
        End Get
        Set(value As TickStyleConstants)
            Select Case value
                Case TickStyleConstants.sldNoTicks
                    MyBase.TickStyle = System.Windows.Forms.TickStyle.None
                Case TickStyleConstants.sldBottomRight
                    MyBase.TickStyle = System.Windows.Forms.TickStyle.BottomRight
                Case TickStyleConstants.sldTopLeft
                    MyBase.TickStyle = System.Windows.Forms.TickStyle.TopLeft
                Case TickStyleConstants.sldBoth
                    MyBase.TickStyle = System.Windows.Forms.TickStyle.Both
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select

        End Set
    End Property

    ''' <summary>
    '''  Returns or sets a value that indicates whether or not to select the form of a slider
    ''' </summary>
    <Obsolete("The SelectRange property isn't supported. It always returns False. Assigning a True value to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_SelectRange)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelectRange As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            If value Then VB6Errors.UnsupportedMember(Me, "The SelectRange property isn't supported. It always returns False. Assigning a True value to it throws an exception.")
        End Set
    End Property

    ''' <summary>
    '''  Returns or sets the length of the selected range of the slider
    ''' </summary>
    <Obsolete("The SelLength property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_SelLength)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelLength As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The SelLength property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception.")
        End Set
    End Property

    ''' <summary>
    '''  Returns or sets the start of the selected range of the slider
    ''' </summary>
    <Obsolete("The SelStart property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_SelStart)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property SelStart As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The SelStart property isn't supported. It always returns 0. Assigning a non-zero value to it throws an exception.")
        End Set
    End Property

    ''' <summary>
    '''  Returns or sets sliced text within a slider control or string co-joined with the value of a slider control
    ''' </summary>
    <Obsolete("The Text property isn't supported. This replacement property always returns an empty string; assigning a non-empty string to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_Text)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Text As String
        Get
            Return ""
        End Get
        Set(value As String)
            ' Nothing and the empty string are both accepted silently.
            If Not String.IsNullOrEmpty(value) Then VB6Errors.UnsupportedMember(Me, "The Text property isn't supported. This replacement property always returns an empty string; assigning a non-empty string to it throws an exception.")
        End Set
    End Property

    ''' <summary>
    '''  Returns or sets the position of the text relative to the slider
    ''' </summary>
    <Obsolete("The TextPosition property isn't supported. It always returns 0-AboveLeft. Assigning a non-zero value to it throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_TextPosition)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property TextPosition As TextPositionConstants
        Get
            Return TextPositionConstants.sldAboveLeft
        End Get
        Set(value As TextPositionConstants)
            If value <> TextPositionConstants.sldAboveLeft Then VB6Errors.UnsupportedMember(Me, "The TextPosition property isn't supported. It always returns 0-AboveLeft. Assigning a non-zero value to it throws an exception.")
        End Set
    End Property

    ''' <summary>
    '''  Clears the current selection of the slider
    ''' </summary>
    <Obsolete("The ClearSel method isn't supported. Invoking this method throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_ClearSel)>
    Public Sub ClearSel()
        VB6Errors.UnsupportedMember(Me, "The ClearSel method isn't supported. Invoking this method throws an exception.")
    End Sub

#Region "Event Change"
    ''' <summary>
    ''' Fires when the control's value changes.
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler

    ''' <summary>
    ''' The base runs first, so ValueChanged handlers see the change before Change is raised. Change
    ''' fires for programmatic changes too, including those made by SetMinMax and by switching to
    ''' vertical orientation.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(e As EventArgs)
        MyBase.OnValueChanged(e)
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub
#End Region

#Region "Event Scroll"
    ''' <summary>
    '''  Fires when the value of the control changes
    ''' </summary>
    Public Shadows Event Scroll As VB6EventHandler

    ''' <summary>
    ''' Base Scroll handlers run before the Scroll event is dispatched.
    ''' </summary>
    Protected Overrides Sub OnScroll(e As EventArgs)
        MyBase.OnScroll(e)
        VB6EventDispatcher.Raise(Me, "Scroll")
    End Sub
#End Region

#Region "Property DataBindings"
    ''' <summary>
    ''' Contains all the Control's data bindings (property Data-Binding)
    ''' This property isn't supported and always returns Nothing.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    <Browsable(False)>
    <Obsolete("The DataBindings property isn't supported and always returns Nothing.")>
    Public Shadows ReadOnly Property DataBindings As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property
#End Region


#Region "Properties Left, Top, Width, Height"

    ''' <summary>
    '''   Returns or sets the distance between the internal left edge of an object 
    '''   and the left edge of its container.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    ''' <summary>
    '''   Returns or sets the distance between the internal top edge of an object 
    '''   and the top edge of its container.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    ''' <summary>
    '''   Returns or sets the width of an object. 
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    ''' <summary>
    '''   Returns or sets the height of an object.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Omitted arguments default to Single.MinValue and are replaced by the current Top, Width or
    ''' Height. Passing Single.MinValue explicitly therefore also keeps the current value. Left is
    ''' always required.
    ''' </summary>
    Public Overloads Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' fill default arguments with current values
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' convert to pixels
        Dim xpixel As Integer = VB6Utils.ToPixelX(Me, left, False)
        Dim ypixel As Integer = VB6Utils.ToPixelY(Me, top, False, False)
        Dim wpixel As Integer = VB6Utils.ToPixelX(Me, width, True)
        Dim hpixel As Integer = VB6Utils.ToPixelY(Me, height, True, False)
        ' adjust bounds
        Me.SetBounds(xpixel, ypixel, wpixel, hpixel)
    End Sub

    Public Overloads Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub
#End Region


#Region "Properties MousePointer, MouseIcon"

    ''' <summary>
    '''   The MousePointer property setting specifies the type of mouse pointer displayed when
    '''   the mouse is over a particular part of a form or control at run time. To display
    '''   your own mouse pointer, set MousePointer to 99 and set the MouseIcon property to a
    '''   custom cursor.
    ''' </summary>
    <Browsable(False)> _
    <DefaultValue(GetType(MousePointerConstants), "0")> _
    Public Shadows Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(value As MousePointerConstants)
            ' The cursor is built from both the pointer and the icon, so each setter passes the
            ' other's stored value. The field is assigned only after SetMouseCursor returns, so a
            ' failing call keeps the old setting.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property
    Private m_MousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault

    ''' <summary>
    '''   A custom mouse icon can be loaded into the MouseIcon property only 
    '''   at design time.  Custom mouse icons are displayed at run time when the
    '''   MousePointer property is set to the value 99.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    <Browsable(False)>
    Public Shadows Property MouseIcon As System.Drawing.Icon
        Get
            Return m_MouseIcon
        End Get
        Set(value As System.Drawing.Icon)
            ' As in MousePointer, the stored pointer is combined with the new icon before the
            ' field is updated.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Private m_MouseIcon As System.Drawing.Icon
#End Region


#Region "Event Click"
    ''' <summary>
    '''   Occurs when the user presses and then releases a mouse button over an object.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Hooked to OnMouseClick, so Click is raised only for mouse clicks, after the base
        ' handlers.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub
#End Region

#Region "Event DblClick"
    ''' <summary>
    '''   Occurs when the user presses and releases a mouse button and then presses and 
    '''   releases it again over an object.
    ''' </summary>
    Public Shadows Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub
#End Region

#Region "Event MouseDown"
    ''' <summary>
    '''  Occurs when the user presses a mouse button while an object has the focus.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

#End Region

#Region "Event MouseUp"
    ''' <summary>
    '''   Occurs when the user releases a mouse button while an object has the focus.
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

#End Region

#Region "Event MouseMove"
    ''' <summary>
    '''   Occurs when the user moves the mouse and no other events are firing.
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub
#End Region


#Region "Event KeyDown"
    ''' <summary>
    '''   Occurs when the user presses a key while an object has the focus.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub
#End Region

#Region "Event KeyUp"
    ''' <summary>
    '''  Occurs when the user releases a key while an object has the focus.
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub
#End Region

#Region "Event KeyPress"
    ''' <summary>
    ''' Occurs when the user presses and releases a single key.
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
#End Region


#Region "SetFocus, GotFocus, LostFocus"
    ''' <summary>
    '''   Moves the focus to the specified control.
    ''' </summary>
    Public Overloads Sub SetFocus()
        ' The result of Focus is discarded, so a failed focus attempt passes silently.
        MyBase.Focus()
    End Sub

#Region "Event GotFocus"
    ''' <summary>
    '''   Occurs when an object receives the focus.
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub
#End Region

#Region "Event LostFocus"
    ''' <summary>
    '''   Occurs when an object loses the focus.
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub
#End Region

#End Region


#Region "Properties hWnd, ToolTipText"

    ''' <summary>
    '''   Returns a handle (from Microsoft Windows) to the form.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property hWnd As Integer
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    '''   Returns or sets the text displayed when the mouse is paused over a control.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns a reference to the control itself.
    ''' (In VB6, on which this class is based, Object returns the control
    ''' but delegates to its default property).
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")>
    Public Shadows ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "Event Validate"

    ''' <summary>
    '''   Occurs when the focus will shift to another object.
    ''' </summary>
    Public Shadows Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs goes to the dispatch, so a Cancel set by base Validating
        ' handlers is already set when Validate is dispatched.
        VB6Utils.DispatchValidate(Me, e)
    End Sub
#End Region

#Region "Properties HelpContextID, WhatsThisHelpID and methods ShowWhatsThis"

    ''' <summary>
    '''   Returns or sets an associated context number for an object.
    ''' </summary>
    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property
    Private m_HelpContextID As Integer

    ''' <summary>
    '''   Sets or retrieves a value that enables an object to be linked to a specific topic. When the
    '''   user presses SHIFT + F1 and then clicks an object, Visual Basic calls Windows Help,
    '''   displaying the specific Help topic associated with the object the user selects.
    ''' </summary>
    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property
    Private m_WhatsThisHelpID As Integer

    ''' <summary>
    '''   Displays the What's This help topic associated with the object.
    ''' </summary>
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' If VB6Utils.ShowHelp didn't do it, trigger an event for the host
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub
#End Region

#Region "Events about Drag&Drop over OLE: OLEStartDrag, OLECompleteDrag, OLEDragOver, OLEGiveFeedback, OLEDragDrop, OLESetData"
    ''' <summary>
    '''  Occurs when a drag-and-drop operation is initiated manually or 
    '''  automatically. 
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' Occurs on the source object when a drag-and-drop operation has been
    ''' completed, or when there is no target for the drop.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    '''   Occurs when an OLE drag-and-drop operation moves over the control.
    ''' </summary>
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    '''  Enables the source of an OLE Drag-and-Drop operation to set the mouse
    '''  pointer.
    ''' </summary>
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    '''  When the target control receives an OLEDragDrop event, the OLEDragDrop 
    '''  event is invoked and the DataObject property retrieves the 
    '''  OLEDragDropData object associated with the OLE Drag-and-Drop operation 
    '''  from the data consumer object.
    ''' </summary>
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    '''   Occurs on the source object when a target control requests data from a
    '''   source control that is performing an OLE drag operation.
    ''' </summary>
    Public Event OLESetData As VB6OLESetDataEventHandler
#End Region

#Region "OLEDrag, OLEDropMode"
    ''' <summary>
    ''' Initiates a drag event at run time.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Returns or sets how a form or control can be the target of an OLE
    ''' drag-and-drop operation.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")> _
    <Localizable(True)> _
    <Category("Behavior")> _
    Public Shadows Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Every mode except vbOLEDropNone enables drops on the base control. The field is
            ' stored first, so the getter already reflects the new mode.
            MyBase.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone


    ''' <summary>
    ''' (workaround for VB6 compatible OLE Drag and Drop)
    ''' </summary>
    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    ''' <summary>
    ''' (workaround for VB6 compatible OLE Drag and Drop)
    ''' </summary>
    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' (workaround for VB6 compatible OLE Drag and Drop)
    ''' </summary>
    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no data or position. Synthetic arguments with no data, zero key state
        ' and coordinates, and all effects allowed let the leave state go through the same
        ' dispatcher as enter and over.
        Dim dea As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)

        ProcessDragOver(dea, VBRUN.DragOverConstants.vbLeave)
    End Sub

    ''' <summary>
    ''' (workaround for VB6 compatible OLE Drag and Drop)
    ''' </summary>
    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    ''' <summary>
    ''' (workaround for VB6 compatible OLE Drag and Drop)
    ''' </summary>
    Private Sub ProcessDragOver(e As System.Windows.Forms.DragEventArgs, state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' (workaround for VB6 compatible OLE Drag and Drop)
    ''' </summary>
    Private Sub ProcessDragDrop(e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

#End Region

#Region "Property DragIcon"
    ''' <summary>
    '''   Returns or sets the icon to be displayed as the pointer in a 
    '''   drag-and-drop operation. 
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    <Category("DragDrop")> _
    Public Shadows Property DragIcon As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As System.Drawing.Bitmap)
            m_DragIcon = value
        End Set
    End Property
    Private m_DragIcon As System.Drawing.Bitmap = Nothing
#End Region

#Region "Property DragMode, Method Drag"
    ''' <summary>
    '''   If a control's DragMode property is set to vbAutomatic, then the user simply has to
    '''   click the mouse over the control and start moving the mouse to initiate a drag. If the
    '''   property is set to vbManual (the default), then the Drag method must be used to
    '''   start the drag.
    ''' </summary>
    <DefaultValue(GetType(VBRUN.DragModeConstants), "0")> _
    <Category("DragDrop")> _
    Public Shadows Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get

        Set(value As VBRUN.DragModeConstants)
            ' The setter never writes m_DragMode itself, so the stored mode changes only if
            ' SetDragMode updates the argument it is given. SetDragMode also receives the
            ' mouse-move handler used for automatic dragging.
            VB6Utils.SetDragMode(Me, value, m_DragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
#End Region

    ''' <summary>
    '''   Begins a manual drag
    ''' </summary>
    ''' <param name="action">The drag action to perform</param>
    Public Shadows Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

#Region "Event DragDrop"
    ''' <summary>
    ''' Occurs when a drag-and-drop operation is completed.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
#End Region

#Region "Event DragOver"
    ''' <summary>
    '''   Occurs when a drag-and-drop operation is in progress over the control.
    ''' </summary>
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
#End Region

    ' workaround for VB6 compatible dragDrop
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Passed to SetDragMode as the mouse-move handler for automatic drag mode. It forwards
        ' each move to CheckAutomaticDrag with no extra data.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

#Region "Conversion operators (boxing and unboxing)"
    ''' <summary>
    ''' Can unbox a VB6 Variant into a VB6 Slider
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6Slider
        ' Unboxing defers to VB6Variant, which decides how a non-slider content is handled.
        Return VB6Variant.ConvertToType(Of VB6Slider)(var)
    End Operator

    ''' <summary>
    ''' Can box a VB6 Slider into a VB6 Variant
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6Slider) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Slider)(obj)
    End Operator
#End Region

End Class
