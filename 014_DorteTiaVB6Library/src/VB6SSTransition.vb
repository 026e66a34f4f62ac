' Provides a VB6-style transition panel on Windows Forms. VB6 properties are mapped onto the base
' Dock and BorderStyle, and forms and controls can be moved in and out of the panel. A transition
' runs by raising TransitionPrepare for handlers to carry out. During Transition the panel freezes
' its look by covering itself with a PictureBox holding a screen snapshot, and
' TransitionIsExecuting locks FreezeImage until the handlers return. Mouse overrides route each
' event to VB6SSCheck.DispatchMouseEvent so VB6-signature events are raised.
Imports System.ComponentModel
Imports DorteTia.VB6Library.ActiveTransition
Imports DorteTia.VB6Library.VBRUN
Imports DorteTia.VB6Library.Events

<VB6Object("ActiveTransition.SSTransition", IgnoreMembers:="AutoSize|MouseIcon|Picture*.|Locked", DefaultPropertyValues:="BackColor=&H8000000F", TranslateMembers:="AutoSize=AutoSize6", DefaultMember:="Caption")> _
<DefaultEvent("Click"), ToolboxItem(False)> _
Public Class VB6SSTransition
    Inherits VB6Control

    ''' <summary>
    ''' Not Nothing only while the panel is frozen; FreezeImage reads the frozen state from this
    ''' field alone.
    ''' </summary>
    Private PictureBox As PictureBox
    ''' <summary>
    ''' Backing store for TagVariant, separate from the tagVariant argument that Transition passes
    ''' to handlers.
    ''' </summary>
    Private m_TagVariant As Object
    ''' <summary>
    ''' True only inside Transition's Try block; while it is set, FreezeImage's setter raises error
    ''' 31053.
    ''' </summary>
    Private TransitionIsExecuting As Boolean

    'Ctr
    Public Sub New()
        ' The BorderStyle assignment below goes through the shadowed property, so Inset becomes
        ' Fixed3D on the underlying control.
        MyBase.New()
        'Adapt surface
        Me.BorderStyle = Constants_BorderStyle.ssBorderStyleInset 'Inset
    End Sub

    'Properties
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property Align() As AlignConstants
        Get
            ' DockStyle.Fill has no case, so a filled panel falls out of the Select and the getter
            ' returns the enum's default value.
            Select Case MyBase.Dock
                Case DockStyle.None : Return AlignConstants.vbAlignNone
                Case DockStyle.Top : Return AlignConstants.vbAlignTop
                Case DockStyle.Bottom : Return AlignConstants.vbAlignBottom
                Case DockStyle.Left : Return AlignConstants.vbAlignLeft
                Case DockStyle.Right : Return AlignConstants.vbAlignRight
            End Select
        End Get
        Set(ByVal value As AlignConstants)
            Select Case value
                Case AlignConstants.vbAlignNone : MyBase.Dock = DockStyle.None
                Case AlignConstants.vbAlignTop : MyBase.Dock = DockStyle.Top
                Case AlignConstants.vbAlignBottom : MyBase.Dock = DockStyle.Bottom
                Case AlignConstants.vbAlignLeft : MyBase.Dock = DockStyle.Left
                Case AlignConstants.vbAlignRight : MyBase.Dock = DockStyle.Right
                ' Any value outside the five constants goes to VB6Errors.InvalidPropertyValue and
                ' leaves Dock unchanged.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), _
        Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property AutoSize6() As Constants_AutoSize
        Get
            ' Always reports ssAutoSizeNone. The class attribute's TranslateMembers maps VB6
            ' AutoSize to this property.
            Return Constants_AutoSize.ssAutoSizeNone
        End Get
        Set(ByVal value As Constants_AutoSize)
            ' Nothing is stored; the value is handed to CheckSupportedValue with ssAutoSizeNone as
            ' the accepted default.
            VB6Errors.CheckSupportedValue(Me, value, Constants_AutoSize.ssAutoSizeNone, "AutoSize")
        End Set
    End Property
    Public Shadows Property BorderStyle() As Constants_BorderStyle
        Get
            ' The setter produces only these three base styles, so Fixed3D always reads back as
            ' Inset.
            Select Case MyBase.BorderStyle
                Case System.Windows.Forms.BorderStyle.None : Return Constants_BorderStyle.ssBorderStyleNone
                Case System.Windows.Forms.BorderStyle.FixedSingle : Return Constants_BorderStyle.ssBorderStyleFixedSingle
                Case System.Windows.Forms.BorderStyle.Fixed3D : Return Constants_BorderStyle.ssBorderStyleInset
            End Select
        End Get
        Set(ByVal value As Constants_BorderStyle)
            'Adapt to surface
            Select Case value
                Case Constants_BorderStyle.ssBorderStyleNone : MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
                Case Constants_BorderStyle.ssBorderStyleFixedSingle : MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                ' Raised has no base style of its own and shares Fixed3D with Inset, so setting
                ' ssBorderStyleRaised and reading it back gives ssBorderStyleInset.
                Case Constants_BorderStyle.ssBorderStyleInset, Constants_BorderStyle.ssBorderStyleRaised : MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Obsolete("The ClipControls property isn't supported. Assigning a True value to this property throws an exception."), VB6Annotation(WarningID:=VB6WarningID.ClipControls)> _
    Public Property ClipControls() As Boolean
        Get
            ' Always False; only a True assignment reaches VB6Errors.UnsupportedMember, so
            ' assigning False does nothing.
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Assigning a True value to this property throws an exception.")
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), _
        Obsolete("Unsupported property. Assigning this property a nondefault value throws an exception."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property DataBindings() As VB6DataBindings
        Get
            ' Shadows the base DataBindings and always reads Nothing; the setter hands the value
            ' to CheckSupportedValue with Nothing as the accepted default.
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property
    ''' <summary>
    ''' During a transition, any assignment raises error 31053, even one equal to the current state,
    ''' because that check comes first. Otherwise a value equal to the current state is ignored, so
    ''' freezing twice keeps the first snapshot.
    ''' </summary>
    Public Property FreezeImage() As Boolean
        Get
            Return (PictureBox IsNot Nothing)
        End Get
        Set(ByVal value As Boolean)
            'Read only while transition is executing
            If TransitionIsExecuting Then Err.Raise(31053, , "The FreezeImage property is Read Only while a transition is in progress.") : Exit Property

            'Do nothing if value not changed
            If Me.FreezeImage = value Then Exit Property

            'Cover or uncover
            If value = True Then
                ' The snapshot is taken at this moment, so the frozen image shows the panel
                ' exactly as it is on screen now.
                CoverControl()
            Else
                UncoverControl()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds the cover: a bitmap the size of the client area, with the resolution of this
    ''' control's Graphics, filled by copying the screen pixels at the client area's screen
    ''' position. Because it copies from the screen, any window overlapping the panel is captured
    ''' too. A client area with zero width or height makes the Bitmap constructor throw.
    ''' </summary>
    Private Sub CoverControl()
        'Create picturebox
        PictureBox = New PictureBox
        ' AutoSize makes the PictureBox take the bitmap's size, so from its default location of
        ' 0,0 it covers exactly the client area.
        PictureBox.SizeMode = PictureBoxSizeMode.AutoSize

        'Create image and copy screen to it
        Dim g As Graphics = Me.CreateGraphics
        Dim cr As Rectangle = Me.ClientRectangle
        PictureBox.Image = New Bitmap(cr.Width, cr.Height, g)
        ' This Graphics only supplies the resolution for the new bitmap and is released once the
        ' bitmap exists.
        g.Dispose()
        Dim gi As Graphics = Graphics.FromImage(PictureBox.Image)
        ' PointToScreen turns the client origin into screen coordinates. For example, a client
        ' area starting at screen point 200,150 copies the Width by Height block from there into
        ' the bitmap at 0,0.
        gi.CopyFromScreen(Me.PointToScreen(New Point(cr.Left, cr.Top)), New Point(0, 0), New Size(cr.Width, cr.Height))
        gi.Dispose()

        'Add to the control and bring top
        Me.Controls.Add(PictureBox)
        ' BringToFront places the snapshot above the children already present, hiding their live
        ' changes while frozen.
        PictureBox.BringToFront()
    End Sub
    Private Sub UncoverControl()
        ' Removes the cover so the live children show again. The field must end up Nothing, since
        ' FreezeImage derives the frozen state from it.
        Me.Controls.Remove(PictureBox)
        Functions.DisposeClear(PictureBox)
    End Sub
    ''' <summary>
    ''' Holds any object for the caller. StringConverter lets the designer edit it as text, and a
    ''' default of Nothing keeps an unset tag out of generated code.
    ''' </summary>
    <Category("Misc"), DefaultValue(CStr(Nothing)),  TypeConverter(GetType(StringConverter))> _
    Public Property TagVariant() As Object
        Get
            Return m_TagVariant
        End Get
        Set(ByVal value As Object)
            m_TagVariant = value
        End Set
    End Property

    'Methods
    <Obsolete("Unsupported method. Invoking this method throws an exception."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)> _
    Public Sub AboutBox()
        VB6Errors.UnsupportedMember(Me, "AboutBox")
    End Sub
    Public Sub PlaySoundFile(ByVal soundFile As String)
        ' Passes the path unchanged to APIWrappers.PlayWaveFile.
        APIWrappers.PlayWaveFile(soundFile)
    End Sub
    Public Sub AddControl(ByVal control As Object)
        ' Accepts a Control, or the Int32 window handle of a form found in VB6Methods.Forms6.
        Dim ctrl As Control = CheckFormArgument(control)
        Dim fm As Form = TryCast(ctrl, Form)
        If fm IsNot Nothing Then
            ' A Form is top-level by default, and WinForms accepts it as a child only after
            ' TopLevel is set to False.
            fm.TopLevel = False
            Me.Controls.Add(fm)
        Else
            ' Other controls must sit directly in a ContainerControl such as a Form or
            ' UserControl. A control whose parent is a Panel or GroupBox, or that has no parent,
            ' gets an ArgumentException.
            Dim cc As ContainerControl = TryCast(ctrl.Parent, ContainerControl)
            If cc Is Nothing Then Throw New ArgumentException("Argument doesn't have a valid container")
            cc.Controls.Remove(ctrl)
            Me.Controls.Add(ctrl)
        End If
    End Sub
    Public Sub RemoveControl(ByVal control As Object)
        Dim ctrl As Control = CheckFormArgument(control)
        Dim fm As Form = TryCast(ctrl, Form)
        If fm IsNot Nothing Then
            Me.Controls.Remove(fm)
            ' The form leaves this panel's Controls before TopLevel is set back to True.
            fm.TopLevel = True
        Else
            ' A non-form control goes to this panel's parent, not back to the parent it had
            ' before AddControl.
            Dim cc As Control = Me.Parent
            ' This panel must itself have a parent; otherwise the exception comes before anything
            ' is removed, so the control stays here.
            If cc Is Nothing Then Throw New ArgumentException("Argument doesn't have a valid container")
            Me.Controls.Remove(ctrl)
            cc.Controls.Add(ctrl)
        End If
    End Sub
    ''' <summary>
    ''' A Control is returned as is. An Int32 is matched against each form in VB6Methods.Forms6 by
    ''' Handle.ToInt32, so only forms can be passed by handle. An unmatched handle or any other type
    ''' ends in ArgumentException.
    ''' </summary>
    Private Function CheckFormArgument(ByVal control As Object) As Control
        Dim ctrl As Control = TryCast(control, Control)
        If ctrl IsNot Nothing Then Return ctrl
        If TypeOf (control) Is Int32 Then
            Dim handle As Integer = CInt(control)
            ' Reading Handle creates a form's window if it does not exist yet.
            For Each fm As Form In VB6Methods.Forms6
                If fm.Handle.ToInt32 = handle Then Return fm
            Next
        End If
        Throw New ArgumentException("Invalid argument type")
    End Function
    ''' <summary>
    ''' If the panel was already frozen, the first assignment does nothing, but the Finally block
    ''' still unfreezes it. Handlers may change transitionType and duration through Raise's ByRef
    ''' arguments; those changes land in this method's ByVal copies and never reach the caller.
    ''' </summary>
    Public Sub Transition(ByVal transitionType As Constants_TransitionType, ByVal duration As Integer, Optional ByVal tagVariant As Object = Nothing)
        'FreezeImage to avoid flickering
        Me.FreezeImage = True
        ' Set only after freezing, because the FreezeImage setter raises error 31053 once this
        ' flag is True.
        TransitionIsExecuting = True
        Try
            'Note that Vb6 control does the real execution
            'We simply raise the TransitionPrepare event, 
            'so that VB6 control can do both wapping/waiting 
            VB6TransitionPrepareEventDispatcher.Raise(Me, "TransitionPrepare", transitionType, duration, tagVariant)
        Finally
            ' Cleared before unfreezing for the same reason. Being in Finally, this also runs when
            ' a TransitionPrepare handler throws, so an exception does not leave the panel frozen
            ' or locked.
            TransitionIsExecuting = False
            Me.FreezeImage = False
        End Try
    End Sub

    'Events
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    ''' <summary>
    ''' Each of these three overrides first names the event in VB6Utils.IgnoreThisEvent, then runs
    ''' the base handler, then dispatches the VB6-signature event through
    ''' VB6SSCheck.DispatchMouseEvent.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub
    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    Public Event MouseExit As VB6ByValMouseEventHandler
    ''' <summary>
    ''' Enter and leave do not set IgnoreThisEvent and pass True to DispatchMouseEvent, unlike the
    ''' button and move overrides.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub
    ''' <summary>
    ''' The WinForms leave notification is dispatched under the name MouseExit, matching the
    ''' MouseExit event declared above.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub
    ''' <summary>
    ''' Raised by Transition through VB6TransitionPrepareEventDispatcher; handlers of this event
    ''' carry out the transition itself.
    ''' </summary>
    Public Event TransitionPrepare As VB6TransitionPrepareEventHandler

    'Aliases
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSTransition
        ' Both conversions delegate to VB6Variant's generic helpers.
        Return VB6Variant.ConvertToType(Of VB6SSTransition)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6SSTransition) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSTransition)(obj)
    End Operator

End Class
