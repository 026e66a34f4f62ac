' Emulates a classic spinner control: two pairs of picture-box arrows sit in split containers, and
' only the pair matching Orientation is shown. Pressing an arrow starts tmrIncrement, whose ticks
' step Value up or down while the left button stays down, keeping it inside a range normalized by
' SetRealValues. Value can be mirrored into a property of a buddy control found by reflection, and
' the control places itself beside that buddy. ObjectIsInitializing stays True until EndInit, so
' properties assigned during designer initialization are stored without validation, buddy lookup
' or Change events. Mouse, focus, help and drag events are translated into the library's event
' dispatch.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Reflection
Imports DorteTia.VB6Library.Events

''' <summary>
''' VB6 UpDown control
''' </summary>
<DefaultEvent("Change"), VB6Object("MSComCtl2.UpDown", DefaultMember:="Value", IgnoreMembers:="Appearance|BorderStyle|BuddyDispid|BuddyIndex|BuddyProperty|Negotiate|Orig.+")>
Public Class VB6UpDown
    Implements IVB6Control
    Implements ISupportInitialize
    Implements IClassicDragDrop

#Region "Static Declarations"
    ''' <summary>
    ''' Timer intervals for auto-repeat: the first tick comes almost at once, the next after
    ''' SECONDDELAY, then every THIRDDELAY. For example, holding an arrow steps at about 10, 310,
    ''' 460 and 610 timer units.
    ''' </summary>
    Const FIRSTDELAY = 10
    Const SECONDDELAY = 300
    Const THIRDDELAY = 150
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Copy of m_BuddyControl taken by EnsurePropertiesSet; Value reads and writes go through this
    ''' copy, not the backing field.
    ''' </summary>
    Private BuddyCtrl As Control
    ''' <summary>
    ''' Property of the buddy resolved by EnsurePropertiesSet; Nothing disables buddy syncing in the
    ''' Value getter and setter.
    ''' </summary>
    Private BuddyProp As PropertyInfo
    ''' <summary>
    ''' Starts True and is cleared only by EndInit; until then the Value and BuddyControl setters
    ''' and EnsurePropertiesSet skip their validation and side effects.
    ''' </summary>
    Protected ObjectIsInitializing As Boolean = True
#End Region

#Region "Designer"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Both split containers fill the whole control; the Orientation setter makes only one of
        ' them visible.
        Me.splitHorizontal.Dock = DockStyle.Fill
        Me.splitVertical.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Nothing to do here because ObjectIsInitializing already starts True.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit

        ' The flag must be cleared first, otherwise EnsurePropertiesSet returns at once and the
        ' buddy stored through BuddyControl_ is never resolved.
        ObjectIsInitializing = False
        EnsurePropertiesSet()

    End Sub

    ''' <summary>
    ''' Set the IVB6Control.Name property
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
    ''' Get the IVB6Control.Index property
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' Computed on every read by VB6Utils rather than stored in this control.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    ''' <summary>
    ''' Set the IVB6Control.Container property
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' EnsurePropertiesSet uses this setter to move the control into the buddy's parent.
            DorteTia.VB6Library.VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Set the IVB6Control.Parent property
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#End Region


#Region "Backing element for Properties"
    Dim m_Alignment As MSComCtl2.AlignmentConstants = MSComCtl2.AlignmentConstants.cc2AlignmentRight
    Dim m_BuddyControl As Control
    Dim m_BuddyProperty As String = ""
    Dim m_SyncBuddy As Boolean = False
    Dim m_Wrap As Boolean = False
    Dim m_Min As Integer = 0
    ''' <summary>
    ''' m_RealMin and m_RealMax hold the range ordered low to high even when Min is greater than
    ''' Max; SetRealValues keeps them in step with Min, Max and Increment.
    ''' </summary>
    Dim m_RealMin As Integer = 0
    Dim m_Max As Integer = 10
    Dim m_RealMax As Integer = 10
    Dim m_Value As Integer = 0
    Dim m_Increment As Integer = 1
    ''' <summary>
    ''' Negative when Min is greater than Max, so stepping "up" moves toward Max whichever end is
    ''' larger.
    ''' </summary>
    Dim m_RealIncrement As Integer = 1
    Dim m_Orientation As MSComCtl2.OrientationConstants = MSComCtl2.OrientationConstants.cc2OrientationVertical
    ''' <summary>
    ''' Direction of the arrow held down: True for picUp or picRight.
    ''' </summary>
    Dim m_IsIncrementing As Boolean = False
    ''' <summary>
    ''' Arrow picture box currently pressed; set by MouseDown and cleared by the timer once the
    ''' button is released.
    ''' </summary>
    Dim m_PictureDown As PictureBox = Nothing
#End Region

#Region "Properties"

    <Localizable(True), Category("Appearance"), DefaultValue(GetType(MSComCtl2.AlignmentConstants), "1")> Public Property Alignment As MSComCtl2.AlignmentConstants
        Get
            Return m_Alignment
        End Get
        Set(ByVal value As MSComCtl2.AlignmentConstants)
            ' check for no change
            If m_Alignment = value Then Return

            m_Alignment = value
            ' Re-runs placement so the control jumps to the buddy's other side.
            EnsurePropertiesSet()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> Public Property BuddyControl As Object  '  Windows.Forms.Control
        Get
            ' With no buddy the getter returns an empty string, not Nothing, so callers always get
            ' a name.
            If m_BuddyControl Is Nothing Then Return ""
            If TypeOf m_BuddyControl Is IVB6Control Then
                Return VB6Utils.GetVB6ControlName(DirectCast(m_BuddyControl, IVB6Control).Name)
            End If
            Return m_BuddyControl.Name
        End Get
        Set(value As Object)
            ' convert the arguments to Object back to Control; when necessary, look for the control by name
            Dim Ctrl As Windows.Forms.Control = TryCast(value, Windows.Forms.Control)
            ' During initialization this setter ignores the value completely; the designer
            ' restores the buddy through BuddyControl_ instead.
            If ObjectIsInitializing Then
                Return
            ElseIf TypeOf value Is String Then
                ' A string is treated as a control name and looked up on the parent form; if the
                ' parent isn't a Form, ParentFrm is Nothing.
                Dim ParentFrm As Form = TryCast(Parent, Form)
                Ctrl = VB6Utils.GetControlFromName(ParentFrm, VB6Support.FixNullString0(value))
                ' An empty name is accepted and clears the buddy; a non-empty name that matches no
                ' control is rejected.
                If Ctrl Is Nothing AndAlso VB6Support.FixNullString0(value) <> "" Then
                    VB6Errors.InvalidPropertyValue(Nothing)
                End If
            ElseIf value IsNot Nothing AndAlso Not TypeOf value Is Control Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' Assigned before EnsurePropertiesSet so the new buddy is resolved and the control is
            ' repositioned next to it.
            m_BuddyControl = Ctrl
            EnsurePropertiesSet()
            ' Dropping the buddy also resets the property name, the resolved PropertyInfo and
            ' syncing, so the Value getter falls back to m_Value.
            If m_BuddyControl Is Nothing Then
                m_BuddyProperty = ""
                BuddyProp = Nothing
                m_SyncBuddy = False
            End If
        End Set
    End Property
    <Category("Behavior"), DefaultValue("")> Public Property BuddyProperty As String
        Get
            Return m_BuddyProperty
        End Get
        Set(value As String)
            ' During initialization the value is stored without the checks below.
            If ObjectIsInitializing Then
            ElseIf Not String.IsNullOrEmpty(value) AndAlso m_BuddyControl Is Nothing Then
                ' Naming a property requires a buddy to exist first.
                Err.Raise(35754, Description:="BuddyControl property must be set first")
            ElseIf String.IsNullOrEmpty(value) AndAlso m_BuddyControl IsNot Nothing Then
                ' Once a buddy exists, the property name can't be cleared to empty.
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            If m_BuddyProperty <> value Then
                Dim oldBuddyProperty As String = m_BuddyProperty
                ' The new name is tried tentatively: EnsurePropertiesSet resolves it by
                ' reflection, and on failure the old name is restored and syncing turned off
                ' before the error propagates.
                Try
                    m_BuddyProperty = value
                    EnsurePropertiesSet()
                    ' Choosing a buddy property turns syncing on automatically.
                    m_SyncBuddy = True
                Catch ex As Exception
                    m_BuddyProperty = oldBuddyProperty
                    m_SyncBuddy = False
                    Throw ex
                End Try
            End If
        End Set
    End Property
    Private Sub EnsurePropertiesSet()
        ' Runs only at run time and after EndInit; designer-time and initialization assignments
        ' are resolved later.
        If VB6Utils.IsDesignMode Or ObjectIsInitializing Then Return
        BuddyProp = Nothing
        BuddyCtrl = m_BuddyControl
        If BuddyCtrl Is Nothing Then
            Return
        End If
        ' An empty name, or one IsAnyOf matches against "_Default", falls back to the buddy's
        ' default property from VB6Utils.GetDefaultPropertyInfo.
        If Not String.IsNullOrEmpty(BuddyProperty) AndAlso Not Functions.IsAnyOf(BuddyProperty, "_Default") Then
            ' if BuddyControl isn't Nothing, find requested property
            Dim BuddyCtlType As Type = BuddyCtrl.GetType
            ' Searches one type at a time with DeclaredOnly, from the buddy's own type up through
            ' its bases, so the most derived declaration wins and a property shadowed in a
            ' subclass doesn't make the lookup ambiguous; the search stops before Object.
            Do
                BuddyProp = BuddyCtlType.GetProperty(BuddyProperty, BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
                BuddyCtlType = BuddyCtlType.BaseType
            Loop Until BuddyProp IsNot Nothing OrElse BuddyCtlType Is GetType(Object)
        Else
            BuddyProp = VB6Utils.GetDefaultPropertyInfo(BuddyCtrl)
        End If
        ' No matching property means the buddy property name is invalid.
        If BuddyProp Is Nothing Then VB6Errors.InvalidPropertyValue(Nothing)
        Try
            ' the trick of parenting the updown control on top of the buddy is done here
            Dim udControl As Control = Me
            Container = BuddyCtrl.Parent
            ' Right alignment puts the left edge on the buddy's right edge; otherwise the right
            ' edge touches the buddy's left edge. Example: buddy Left=100, Width=80 and this
            ' control Width=17 gives X=180 when right-aligned or X=83 when left-aligned, in both
            ' cases with the buddy's Top and Height.
            If Alignment = MSComCtl2.AlignmentConstants.cc2AlignmentRight Then
                udControl.SetBounds(BuddyCtrl.Right, BuddyCtrl.Top, udControl.Width, BuddyCtrl.Height)
            Else
                udControl.SetBounds(BuddyCtrl.Left - udControl.Width, BuddyCtrl.Top, udControl.Width, BuddyCtrl.Height)
            End If
        Catch ex As Exception
            ' ignore any exception here (and let the code run smoothly in Form Designer)
        End Try
    End Sub

    ''' <summary>
    ''' Designer-serialized twin of BuddyControl: it only stores the control, and EndInit resolves
    ''' it later through EnsurePropertiesSet.
    ''' </summary>
    <Category("Behavior"), EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), DefaultValue(GetType(Windows.Forms.Control), Nothing)> Public Property BuddyControl_() As Windows.Forms.Control
        Get
            Return m_BuddyControl
        End Get
        Set(ByVal value As Windows.Forms.Control)
            m_BuddyControl = value
        End Set
    End Property
    <VB6Annotation(WarningID:=VB6WarningID.UpDown_AutoBuddy)> <Obsolete("The AutoBuddy property isn't supported and always returns False. You must manually set the buddy control at design time. Assigning a True value throws an exception.")> _
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property AutoBuddy As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            ' Assigning False is accepted silently; only True reports an unsupported member.
            If value Then VB6Errors.UnsupportedMember(Me, "The AutoBuddy property isn't supported and always returns False. You must manually set the buddy control at design time. Assigning a True value throws an exception.")
        End Set
    End Property
    <Category("Behavior"), DefaultValue(False)> Public Property SyncBuddy As Boolean
        Get
            Return m_SyncBuddy
        End Get
        Set(value As Boolean)
            m_SyncBuddy = value
        End Set
    End Property

    <Category("Behavior"), Localizable(True), DefaultValue(False)> Public Property Wrap As Boolean
        Get
            Return m_Wrap
        End Get
        Set(value As Boolean)
            m_Wrap = value
        End Set
    End Property
    <Category("Behavior"), Localizable(True), DefaultValue(0)> Public Property Min As Integer
        Get
            Return m_Min
        End Get
        Set(ByVal value As Integer)
            ' Min and Max are not validated against each other; a reversed range is handled by
            ' SetRealValues.
            m_Min = value
            SetRealValues()
        End Set
    End Property
    <Category("Behavior"), Localizable(True), DefaultValue(10)> Public Property Max As Integer
        Get
            Return m_Max
        End Get
        Set(ByVal value As Integer)
            m_Max = value
            SetRealValues()
        End Set
    End Property
    <Category("Behavior"), Localizable(True), DefaultValue(0)> Public Property Value As Integer
        Get
            ' When syncing, every read refreshes m_Value from the buddy property, so edits made
            ' directly in the buddy show up here.
            If Not VB6Utils.IsDesignMode AndAlso BuddyCtrl IsNot Nothing AndAlso BuddyProp IsNot Nothing AndAlso SyncBuddy Then
                Try
                    Dim val = BuddyProp.GetValue(BuddyCtrl, Nothing)
                    ' symulate VB6 conversion behaviour
                    If "".Equals(val) Then
                        val = "0"
                    End If
                    ' CInt failures on text such as "abc" land in the Catch below.
                    m_Value = Math.Min(Math.Max(CInt(val), m_RealMin), m_RealMax)
                Catch ex As Exception
                    ' we ignore cast exceptions and reset value to minimum
                    m_Value = m_RealMin
                End Try
            End If
            Return m_Value

        End Get
        Set(ByVal value As Integer)
            Dim oldValue As Integer = m_Value
            ' Stored before the initialization check so designer-assigned values are kept even if
            ' out of range.
            m_Value = value

            If ObjectIsInitializing Then
                Return
            End If
            ' Out-of-range values are checked against the normalized range, so a reversed Min and
            ' Max still works; the previous value is restored before the error is raised.
            If (value < m_RealMin) OrElse (value > m_RealMax) Then
                m_Value = oldValue
                VB6Errors.InvalidPropertyValue()
            ElseIf VB6Utils.IsDesignMode Then
                Return
            End If

            If (BuddyCtrl IsNot Nothing) AndAlso (BuddyProp IsNot Nothing) AndAlso (SyncBuddy) Then
                Try
                    ' try to convert value to an object compatible with the target property
                    Dim val As Object = value
                    ' Converts to the buddy property's type, for example Integer to String for a
                    ' Text property; conversion or assignment failures are ignored, and Change is
                    ' still raised.
                    val = Convert.ChangeType(val, BuddyProp.PropertyType)
                    BuddyProp.SetValue(BuddyCtrl, val, Nothing)
                Catch
                End Try
            End If
            ' Raised on every run-time assignment after initialization, including when the value
            ' doesn't change.
            VB6EventDispatcher.Raise(Me, "Change")
        End Set
    End Property
    <Localizable(True), DefaultValue(1), Category("Behavior")> Public Property Increment As Integer
        Get
            Return m_Increment
        End Get
        Set(ByVal value As Integer)
            ' Zero is allowed; a zero step leaves Value unchanged in IncrementValue and
            ' DecrementValue.
            If (value < 0) Then VB6Errors.InvalidPropertyValue(Nothing) : Return

            m_Increment = value
            SetRealValues()
        End Set
    End Property
    <Localizable(True), Category("Appearance"), DefaultValue(GetType(MSComCtl2.OrientationConstants), "0")> Public Property Orientation As MSComCtl2.OrientationConstants
        Get
            Return m_Orientation
        End Get
        Set(value As MSComCtl2.OrientationConstants)
            m_Orientation = value
            ' Horizontal shows the left/right arrow pair; any other value shows the up/down pair.
            If value = MSComCtl2.OrientationConstants.cc2OrientationHorizontal Then
                splitHorizontal.Visible = True
                splitVertical.Visible = False
            Else
                splitHorizontal.Visible = False
                splitVertical.Visible = True
            End If
        End Set
    End Property

    Private Sub SetRealValues()
        ' Example: Min=10, Max=0, Increment=2 gives m_RealMin=0, m_RealMax=10, m_RealIncrement=-2.
        If Me.Min <= Me.Max Then
            m_RealIncrement = Increment
            m_RealMin = Min
            m_RealMax = Max
        Else
            m_RealIncrement = -Increment
            m_RealMin = Max
            m_RealMax = Min
        End If
        ' Clamps through the Value property, so a run-time clamp also syncs the buddy and raises
        ' Change; the getter may first refresh the value from the buddy.
        If Value < m_RealMin Then
            Value = m_RealMin
        ElseIf Value > m_RealMax Then
            Value = m_RealMax
        End If
    End Sub

    ''' <summary>
    ''' Called on each timer tick while an up or right arrow is held. Wrap is tested against Max,
    ''' not m_RealMax, so with a reversed range it still wraps at the end the value moves toward.
    ''' </summary>
    Private Sub IncrementValue()
        ' overflow to the next number
        If Wrap AndAlso Value = Max Then Value = Min : Return
        ' calculate the next number taking into account the increment
        Dim newValue As Integer = Value + m_RealIncrement
        ' this trick allows to suppor the case MinEqMax even if it reverses minimum and maximum
        If m_RealIncrement > 0 AndAlso (newValue >= m_RealMax) Then
            ' Example with Min=0, Max=10, Increment=3: from 9 the new value 12 is clamped to 10.
            newValue = m_RealMax
        ElseIf m_RealIncrement < 0 AndAlso newValue <= m_RealMin Then
            ' In a reversed range the step is negative, so the lower normalized bound is the
            ' stopping point.
            newValue = m_RealMin
        ElseIf Increment <> 0 AndAlso newValue Mod Increment <> 0 Then
            ' always round to the nearest multiple of increment
            Dim delta As Integer = newValue Mod Increment
            ' Positive direction moves up to the next multiple: from Value=1 with Increment=3, 4
            ' Mod 3=1 and 4+(3-1) Mod 3 gives 6. The Increment<>0 guard keeps Mod from dividing by
            ' zero.
            newValue = Functions.IIF(m_RealIncrement > 0, newValue + ((Increment - delta) Mod Increment), newValue - delta)
        End If
        Value = newValue
    End Sub

    ''' <summary>
    ''' Mirror of IncrementValue for the down or left arrow; Wrap jumps from Min back to Max.
    ''' </summary>
    Private Sub DecrementValue()
        ' underflow to the last number
        If Wrap AndAlso Value = Min Then Value = Max : Return
        ' calculate the next number taking into account the increment
        Dim newValue As Integer = Value - m_RealIncrement
        ' this trick allows to suppor the case MinEqMax even if it reverses minimum and maximum
        If m_RealIncrement > 0 AndAlso newValue <= m_RealMin Then
            ' Example with Min=0, Max=10, Increment=3: from 2 the new value -1 is clamped to 0.
            newValue = m_RealMin
        ElseIf m_RealIncrement < 0 AndAlso newValue >= m_RealMax Then
            newValue = m_RealMax
        ElseIf Increment <> 0 AndAlso newValue Mod Increment <> 0 Then
            ' always round to the nearest multiple of increment
            Dim delta As Integer = newValue Mod Increment
            ' Positive direction removes the remainder: from Value=8 with Increment=3, 5 Mod 3=2
            ' and 5-2 gives 3.
            newValue = Functions.IIF(m_RealIncrement > 0, newValue - delta, newValue + delta)
        End If
        Value = newValue
    End Sub
#End Region

    <DefaultValue(""), Localizable(True), Category("Misc")> _
    Public Property ToolTipText As String
        Get
            ' The text is held by VB6Utils, not in a field of this control.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            ' store the Tooltip for this control
            VB6Utils.SetTooltip(Me, value)
            ' propagate the ToolTip to all the subcontrols
            VB6Utils.SetTooltip(picDown, value)
            ' Each arrow picture box gets the same text so it appears whichever arrow the pointer
            ' is over.
            VB6Utils.SetTooltip(picUp, value)
            VB6Utils.SetTooltip(picLeft, value)
            VB6Utils.SetTooltip(picRight, value)
        End Set
    End Property

    Event Change As VB6EventHandler

    Event UpClick As VB6EventHandler
    ''' <summary>
    ''' Both the up and right arrows report UpClick; the value change itself happens in
    ''' tmrIncrement_Tick.
    ''' </summary>
    Private Sub picUp_Click(sender As Object, e As EventArgs) Handles picUp.Click, picRight.Click
        VB6EventDispatcher.Raise(Me, "UpClick")
    End Sub

    Event DownClick As VB6EventHandler
    Private Sub picDown_Click(sender As Object, e As EventArgs) Handles picDown.Click, picLeft.Click
        VB6EventDispatcher.Raise(Me, "DownClick")
    End Sub

    Shadows Event MouseDown As VB6MouseEventHandler
    Private Sub picUp_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseDown, picDown.MouseDown, picLeft.MouseDown, picRight.MouseDown
        ' Records the pressed arrow, shows it sunken and starts the timer at FIRSTDELAY so the
        ' first step follows almost immediately.
        m_PictureDown = CType(sender, PictureBox)
        m_PictureDown.BorderStyle = BorderStyle.Fixed3D
        m_IsIncrementing = (sender Is picUp OrElse sender Is picRight)
        tmrIncrement.Interval = FIRSTDELAY
        tmrIncrement.Enabled = True
        DispatchMouseEvent(sender, e, "MouseDown")
    End Sub

    Shadows Event MouseMove As VB6MouseEventHandler
    Private Sub picUp_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseMove, picDown.MouseMove, picLeft.MouseMove, picRight.MouseMove
        DispatchMouseEvent(sender, e, "MouseMove")
    End Sub

    Shadows Event MouseUp As VB6MouseEventHandler
    Private Sub picUp_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseUp, picDown.MouseUp, picLeft.MouseUp, picRight.MouseUp
        DispatchMouseEvent(sender, e, "MouseUp")
    End Sub

    Sub DispatchMouseEvent(sender As Object, e As MouseEventArgs, eventName As String)
        Dim ctrl As Control = CType(sender, Control)
        ' Events from a disposed picture box or one without a parent are dropped, since the
        ' coordinate offset below needs the parent.
        If ctrl.IsDisposed Then Return
        If ctrl.Parent Is Nothing Then Return
        ' Integer division maps the mouse button flags to small codes: Left (&H100000) gives 1,
        ' Right gives 2, Middle gives 4. Likewise Shift, Control and Alt (&H10000, &H20000,
        ' &H40000) become 1, 2 and 4.
        Dim btn As Short = CType(e.Button \ &H100000, Short)
        Dim shift As Short = CType(Control.ModifierKeys \ &H10000, Short)
        ' The parent's Left and Top are added to the child's event position before it is converted
        ' into this control's coordinate units.
        Dim x! = VB6Utils.FromPixelX(Me, e.X + ctrl.Parent.Left, False)
        Dim y! = VB6Utils.FromPixelY(Me, e.Y + ctrl.Parent.Top, False, False)
        VB6Utils.DispatchEvent(Me, eventName, btn, shift, x, y)
    End Sub

    Private Sub tmrIncrement_Tick(sender As Object, e As EventArgs) Handles tmrIncrement.Tick
        ' Polls the physical left button on each tick instead of relying on MouseUp, so releasing
        ' outside the arrow still stops the repeat.
        If APIWrappers.GetMouseLeftKeyState() Then
            Dim pt As Point = m_PictureDown.PointToClient(Cursor.Position)
            ' mouse is still pressed
            If (pt.X < 0) OrElse (pt.X > m_PictureDown.Width) OrElse (pt.Y < 0) OrElse (pt.Y > m_PictureDown.Height) Then
                ' the mouse is outside the picture
                If m_PictureDown.BorderStyle <> BorderStyle.FixedSingle Then
                    m_PictureDown.BorderStyle = BorderStyle.FixedSingle
                End If
            Else
                If m_PictureDown.BorderStyle <> BorderStyle.Fixed3D Then
                    m_PictureDown.BorderStyle = BorderStyle.Fixed3D
                End If
                If m_IsIncrementing Then
                    IncrementValue()
                Else
                    DecrementValue()
                End If
            End If
            ' Moves from the short first delay to the long pause, then to the steady repeat rate;
            ' THIRDDELAY is kept after that.
            If tmrIncrement.Interval = FIRSTDELAY Then
                tmrIncrement.Interval = SECONDDELAY
            ElseIf tmrIncrement.Interval = SECONDDELAY Then
                tmrIncrement.Interval = THIRDDELAY
            End If
        Else
            ' Button released: stop repeating, restore the raised border and forget the pressed
            ' arrow.
            tmrIncrement.Enabled = False
            m_PictureDown.BorderStyle = BorderStyle.FixedSingle
            m_PictureDown = Nothing
        End If
    End Sub

#Region "Common VB6 members"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> Public Shadows Property Left As Single
        Get
            ' Shadows the pixel-based position with a Single in container units, converted through
            ' VB6Utils.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> Public Shadows Property Top As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> Public Shadows Property Width As Single
        Get
            ' Reads and writes the size in container units; passing True rather than False is what
            ' separates these conversions from Left and Top.
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property Height As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ''' <summary>
    ''' Single.MinValue marks an omitted argument; omitted values are read back through the shadowed
    ''' Single properties so all four go through the same unit conversion.
    ''' </summary>
    Public Shadows Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        If top = Single.MinValue Then
            top = Me.Top
        End If
        If width = Single.MinValue Then
            width = Me.Width
        End If
        If height = Single.MinValue Then
            height = Me.Height
        End If
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Sub ZOrder(Optional position As Integer = 0)
        VB6Utils.ZOrder(Me, position)
    End Sub

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Shadows Event GotFocus As VB6EventHandler
    ''' <summary>
    ''' Overriding Enter and Leave rather than GotFocus and LostFocus makes focus moving onto a
    ''' child picture box count as focus on this control.
    ''' </summary>
    Protected Overrides Sub OnEnter(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Shadows Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLeave(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> Public ReadOnly Property hWnd As Integer
        Get
            ' Supplied by VB6Utils rather than read from Handle directly.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.[Object])> <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The Object property isn't supported. This replacement property returns a reference to the control itself.")> Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    Shadows Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        ' The base handlers run first; the same CancelEventArgs is then passed on so Validate
        ' handlers can set Cancel.
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Dim m_HelpContextID As Integer
    Dim m_WhatsThisHelpID As Integer

    <Localizable(True), Category("Help"), DefaultValue(0)> Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)> Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' Uses the application help file together with this control's two help IDs.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base help behavior runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Event OLEStartDrag As VB6OLEStartDragEventHandler
    Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Event OLEDragOver As VB6OLEDragOverEventHandler
    Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Event OLEDragDrop As VB6OLEDragDropEventHandler
    Event OLESetData As VB6OLESetDataEventHandler

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Dim m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0"), Category("Behavior"), Localizable(True)> Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone enables dropping.
            Me.AllowDrop = Not (value = VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies only EventArgs, so a DragEventArgs with no data and zero coordinates
        ' is built to dispatch the vbLeave state.
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Private Sub ProcessDragDrop(e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Dim m_DragIcon As Bitmap = Nothing
    Dim m_DragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual

    <DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), Category("DragDrop")> Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return m_DragIcon
        End Get
        Set(value As Bitmap)
            m_DragIcon = value
        End Set
    End Property

    <DefaultValue(GetType(VBRUN.DragModeConstants), "0"), Category("DragDrop")> Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return m_DragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' Passes the new mode, the current mode and the mouse-move handler used for automatic
            ' dragging to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, value, m_DragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
        End Set
    End Property

    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Attached through SetDragMode; VB6Utils.CheckAutomaticDrag decides on each mouse move
        ' whether a drag starts.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Public Shared Widening Operator CType(var As VB6Variant) As VB6UpDown
        ' These conversions let the control pass to and from VB6Variant through its generic
        ' conversion helpers.
        Return VB6Variant.ConvertToType(Of VB6UpDown)(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6UpDown) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6UpDown)(obj)
    End Operator
#End Region

End Class
