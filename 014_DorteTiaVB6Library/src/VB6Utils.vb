''' <summary>
''' Helpers every VB6 control of this library shares: scale conversion between pixels and the
''' container's ScaleMode, the names and indexes of control array elements, event dispatch to the
''' VB6-style handlers (also the Name_Event(Index) handlers of control arrays), mouse and key
''' event arguments, cursors, tooltips, drag and drop, colors, pens and brushes, printers, help.
''' Written from the calls the library makes.
''' </summary>
Public Module VB6Utils

#Region "Scale and coordinates"

    ''' <summary>Size of one pixel in the units of a VB6 ScaleMode, along X or Y.</summary>
    Public Function UnitToPixelRatio(ByVal scaleMode As Integer, ByVal xAxis As Boolean, Optional ByVal container As IVB6ControlContainer = Nothing) As Single
        Dim twips As Single = If(xAxis, SupportMethods.TwipsPerPixelX(), SupportMethods.TwipsPerPixelY())
        Select Case scaleMode
            Case VBRUN.ScaleModeConstants.vbTwips : Return twips
            Case VBRUN.ScaleModeConstants.vbPoints : Return twips / 20.0F
            Case VBRUN.ScaleModeConstants.vbPixels : Return 1.0F
            Case VBRUN.ScaleModeConstants.vbCharacters : Return twips / If(xAxis, 120.0F, 240.0F)
            Case VBRUN.ScaleModeConstants.vbInches : Return twips / 1440.0F
            Case VBRUN.ScaleModeConstants.vbMillimeters : Return twips * 25.4F / 1440.0F
            Case VBRUN.ScaleModeConstants.vbCentimeters : Return twips * 2.54F / 1440.0F
            Case VBRUN.ScaleModeConstants.vbHimetric : Return twips * 2540.0F / 1440.0F
            Case VBRUN.ScaleModeConstants.vbUser
                ' user scale: ScaleWidth/ScaleHeight units spread over the client area
                Dim gc = TryCast(container, IVB6GraphicsContainer)
                Dim ctrl = TryCast(container, Control)
                If gc IsNot Nothing AndAlso ctrl IsNot Nothing Then
                    Dim pixels As Integer = If(xAxis, ctrl.ClientSize.Width, ctrl.ClientSize.Height)
                    If pixels > 0 Then Return Math.Abs(If(xAxis, gc.ScaleWidth, gc.ScaleHeight)) / pixels
                End If
                Return twips
            Case Else
                Return twips
        End Select
    End Function

    ''' <summary>A position or size in the container's scale, in pixels.</summary>
    Public Function ToPixelX(ByVal ctrl As Object, ByVal value As Single, Optional ByVal isSize As Boolean = False) As Integer
        Dim cont As IVB6ControlContainer = GetControlContainer(ctrl)
        If cont IsNot Nothing Then Return cont.ToPixelsX(value, isSize)
        Return CInt(value / SupportMethods.TwipsPerPixelX())
    End Function

    Public Function ToPixelY(ByVal ctrl As Object, ByVal value As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer
        Dim cont As IVB6ControlContainer = GetControlContainer(ctrl)
        If cont IsNot Nothing Then Return cont.ToPixelsY(value, isSize, ignoreMenu)
        Return CInt(value / SupportMethods.TwipsPerPixelY())
    End Function

    ''' <summary>Pixels in the container's scale.</summary>
    Public Function FromPixelX(ByVal ctrl As Object, ByVal value As Single, Optional ByVal isSize As Boolean = False) As Single
        Dim cont As IVB6ControlContainer = GetControlContainer(ctrl)
        If cont IsNot Nothing Then Return cont.FromPixelsX(CInt(value), isSize)
        Return value * SupportMethods.TwipsPerPixelX()
    End Function

    Public Function FromPixelY(ByVal ctrl As Object, ByVal value As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single
        Dim cont As IVB6ControlContainer = GetControlContainer(ctrl)
        If cont IsNot Nothing Then Return cont.FromPixelsY(CInt(value), isSize, ignoreMenu)
        Return value * SupportMethods.TwipsPerPixelY()
    End Function

    Public Function TwipsToPixelPoint(ByVal x As Single, ByVal y As Single) As Point
        Return New Point(CInt(x / SupportMethods.TwipsPerPixelX()), CInt(y / SupportMethods.TwipsPerPixelY()))
    End Function

    ''' <summary>Width and height of the window frame (borders, caption, menu bar).</summary>
    Public Function GetBorderSize(ByVal ctrl As Control) As Size
        Return New Size(ctrl.Width - ctrl.ClientSize.Width, ctrl.Height - ctrl.ClientSize.Height)
    End Function

    ''' <summary>Height of the visible menu strip docked at the top of a form, else 0.</summary>
    Public Function GetMainMenuHeight(ByVal ctrl As Object) As Integer
        Dim frm = TryCast(ctrl, Form)
        If frm Is Nothing OrElse frm.MainMenuStrip Is Nothing Then Return 0
        If Not frm.MainMenuStrip.Visible OrElse frm.MainMenuStrip.Dock <> DockStyle.Top Then Return 0
        Return frm.MainMenuStrip.Height
    End Function

    Public Function TextWidth(ByVal text As String, ByVal gr As Graphics, ByVal font As Font) As Integer
        Return TextRenderer.MeasureText(gr, text, font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding).Width
    End Function

    Public Function TextHeight(ByVal text As String, ByVal gr As Graphics, ByVal font As Font) As Integer
        If String.IsNullOrEmpty(text) Then text = "X"
        Return TextRenderer.MeasureText(gr, text, font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding).Height
    End Function

#End Region

#Region "Names, indexes, parents and containers"

    Private Function GetName(ByVal comp As Object) As String
        If TypeOf comp Is Control Then Return CType(comp, Control).Name
        If TypeOf comp Is ToolStripItem Then Return CType(comp, ToolStripItem).Name
        If TypeOf comp Is IVB6HasParentForm Then Return CType(comp, IVB6HasParentForm).Name6
        If TypeOf comp Is IVB6Component Then Return CType(comp, IVB6Component).Name
        Return Nothing
    End Function

    ' control array elements are named Name_NNN (Name_-NNN for a negative index)
    Private ReadOnly ArrayNamePattern As New System.Text.RegularExpressions.Regex("^(.+)_(-?\d{3,})$")

    ''' <summary>The index of a control array element (from its name Name_NNN), -1 for other controls.</summary>
    Public Function GetControlIndex(ByVal comp As Object) As Short
        Dim name As String = GetName(comp)
        If name Is Nothing Then Return -1
        Dim m = ArrayNamePattern.Match(name)
        If Not m.Success Then Return -1
        Return CShort(m.Groups(2).Value)
    End Function

    ''' <summary>The VB6 name of a control: a control array element's name without its index.</summary>
    Public Function GetControlName(ByVal comp As Object) As String
        Return GetVB6ControlName(GetName(comp))
    End Function

    Public Function GetVB6ControlName(ByVal name As String) As String
        If name Is Nothing Then Return Nothing
        Dim m = ArrayNamePattern.Match(name)
        Return If(m.Success, m.Groups(1).Value, name)
    End Function

    ''' <summary>The form or user control that owns a control, menu or component.</summary>
    Public Function GetControlParent(ByVal comp As Object) As IVB6ComponentContainer
        If TypeOf comp Is IVB6HasParentForm Then Return CType(comp, IVB6HasParentForm).ParentForm
        Dim ctrl As Control = Nothing
        If TypeOf comp Is ToolStripItem Then
            Dim item = CType(comp, ToolStripItem)
            Do While item.OwnerItem IsNot Nothing
                item = item.OwnerItem
            Loop
            ctrl = item.Owner
        ElseIf TypeOf comp Is Control Then
            ctrl = CType(comp, Control).Parent
        ElseIf comp IsNot Nothing AndAlso Functions.IsDefinedInCAPowerPack(comp.GetType().FullName) Then
            ' a PowerPacks shape: its ShapeContainer is a control on the form
            ctrl = TryCast(ExternalObjectsHelpers.GetControlParentProperty(comp), Control)
        End If
        Do While ctrl IsNot Nothing
            If TypeOf ctrl Is IVB6ComponentContainer Then Return CType(ctrl, IVB6ComponentContainer)
            ctrl = ctrl.Parent
        Loop
        Return Nothing
    End Function

    ''' <summary>The VB6 form a control is on, Nothing when it is on another kind of form.</summary>
    Public Function GetFormContainer(ByVal ctrl As Control) As VB6Form
        Return TryCast(ctrl.FindForm(), VB6Form)
    End Function

    Public Function GetComponentContainer(ByVal comp As Object) As IVB6ComponentContainer
        Return GetControlParent(comp)
    End Function

    ''' <summary>The VB6 container (form, frame, picture box, tab...) whose scale a control uses.</summary>
    Public Function GetControlContainer(ByVal comp As Object) As IVB6ControlContainer
        If TypeOf comp Is VB6LightweightControl Then Return TryCast(CType(comp, VB6LightweightControl).Container, IVB6ControlContainer)
        If TypeOf comp Is IVB6HasParentForm Then Return CType(comp, IVB6HasParentForm).ParentForm
        Dim ctrl = TryCast(comp, Control)
        If ctrl IsNot Nothing Then
            ctrl = ctrl.Parent
        ElseIf comp IsNot Nothing AndAlso Functions.IsDefinedInCAPowerPack(comp.GetType().FullName) Then
            ' a PowerPacks shape lies in the VB6 container of its ShapeContainer
            ctrl = TryCast(ExternalObjectsHelpers.GetControlParentProperty(comp), Control)
        End If
        Do While ctrl IsNot Nothing
            If TypeOf ctrl Is IVB6ControlContainer Then Return CType(ctrl, IVB6ControlContainer)
            ctrl = ctrl.Parent
        Loop
        Return Nothing
    End Function

    Public Function GetControlContainerOrSelf(ByVal comp As Object) As IVB6ControlContainer
        If TypeOf comp Is IVB6ControlContainer Then Return CType(comp, IVB6ControlContainer)
        Return GetControlContainer(comp)
    End Function

    Public Function GetIVB6ControlContainer(ByVal comp As Object) As IVB6ControlContainer
        Return GetControlContainerOrSelf(comp)
    End Function

    ''' <summary>Moves a control into another container, keeping its position in that container.</summary>
    Public Sub ChangeContainer(ByVal ctrl As Control, ByVal newContainer As Object)
        Dim target = TryCast(newContainer, Control)
        ' VB6 error 380: the new container must be a control that can hold others
        If target Is Nothing Then VB6Errors.InvalidPropertyValue()
        If ctrl.Parent Is target Then Return
        If ctrl.Parent IsNot Nothing Then ctrl.Parent.Controls.Remove(ctrl)
        target.Controls.Add(ctrl)
        ctrl.BringToFront()
    End Sub

    ''' <summary>
    ''' Remembers the owning form of a component and adds it to the form's components; a line or
    ''' shape makes the form collect its lightweight controls again and repaint.
    ''' </summary>
    Public Function SetParentForm(ByVal comp As System.ComponentModel.Component, ByVal parentForm As IVB6ComponentContainer) As Object
        If parentForm IsNot Nothing AndAlso Not parentForm.Components6.Contains(comp) Then parentForm.Components6.Add(comp)
        If parentForm IsNot Nothing AndAlso TypeOf comp Is VB6LightweightControl Then
            parentForm.LightweightControls = Nothing
            parentForm.Invalidate()
        End If
        Return parentForm
    End Function

    ''' <summary>The controls of the same parent (siblings included), as a VB6 Controls collection.</summary>
    Public Function GetControlsOnSameParent(ByVal ctrl As Control) As VB6ControlCollection
        If ctrl.Parent Is Nothing Then Return Nothing
        Return New VB6ControlCollection(ctrl.Parent)
    End Function

    Public Function GetChildControls(ByVal parent As Control) As List(Of Control)
        Dim result As New List(Of Control)
        For Each child As Control In parent.Controls
            result.Add(child)
            result.AddRange(GetChildControls(child))
        Next
        Return result
    End Function

    ''' <summary>The control of a form whose VB6 name (or Name_NNN) is given, Nothing if none.</summary>
    Public Function GetControlFromName(ByVal parent As Control, ByVal name As String) As Control
        If parent Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
        For Each ctrl As Control In GetChildControls(parent)
            If String.Equals(ctrl.Name, name, StringComparison.OrdinalIgnoreCase) Then Return ctrl
        Next
        Return Nothing
    End Function

    Public Function HasFocusableChildControls(ByVal parent As Control) As Boolean
        For Each ctrl As Control In GetChildControls(parent)
            If ctrl.CanSelect AndAlso ctrl.TabStop Then Return True
        Next
        Return False
    End Function

    Public Function GetControlHandle(ByVal ctrl As Control) As Integer
        Return ctrl.Handle.ToInt32()
    End Function

    ''' <summary>Visible as the control itself says, whether or not its parent is shown.</summary>
    Public Function GetControlVisibilityState(ByVal ctrl As Control) As Boolean
        Dim mi = GetType(Control).GetMethod("GetState", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(Integer)}, Nothing)
        ' STATE_VISIBLE = 2
        If mi IsNot Nothing Then Return CBool(mi.Invoke(ctrl, New Object() {2}))
        Return ctrl.Visible
    End Function

    ''' <summary>Brings a control to the front (0) or sends it to the back (1).</summary>
    Public Sub ZOrder(ByVal ctrl As Control, ByVal position As Integer)
        If position = VBRUN.ZOrderConstants.vbBringToFront Then
            ctrl.BringToFront()
        Else
            ctrl.SendToBack()
        End If
    End Sub

    ''' <summary>An index kept by .NET as Integer, as the Short VB6 used; -1 stays -1.</summary>
    Public Function GetConvertIndexIntegerToShort(ByVal value As Integer, ByVal isMessageResult As Boolean) As Short
        If isMessageResult AndAlso value = &HFFFF Then Return -1
        If value > Short.MaxValue Then Return Short.MaxValue
        Return CShort(value)
    End Function

    Public Function LongToInt(ByVal value As Long) As Integer
        ' a VB6 Long kept as an unsigned 32-bit number (&H80000005 system colors) back to its Integer bits
        Return CInt(If(value > Integer.MaxValue, value - &H100000000L, value))
    End Function

    ''' <summary>The property a control's default member names (DefaultProperty, else Text, Value, Caption).</summary>
    Public Function GetDefaultPropertyInfo(ByVal obj As Object) As Reflection.PropertyInfo
        If obj Is Nothing Then Return Nothing
        Dim t As Type = obj.GetType()
        For Each attr As Object In t.GetCustomAttributes(GetType(VB6ObjectAttribute), True)
            Dim name = CType(attr, VB6ObjectAttribute).DefaultMember
            If Not String.IsNullOrEmpty(name) Then
                Dim pi = t.GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase)
                If pi IsNot Nothing Then Return pi
            End If
        Next
        Dim dp = CType(Attribute.GetCustomAttribute(t, GetType(System.ComponentModel.DefaultPropertyAttribute)), System.ComponentModel.DefaultPropertyAttribute)
        If dp IsNot Nothing AndAlso dp.Name IsNot Nothing Then Return t.GetProperty(dp.Name)
        Return Nothing
    End Function

    ''' <summary>Copies the public read/write properties of one control to another, except the named ones.</summary>
    Public Sub CopyProperties(ByVal source As Object, ByVal target As Object, ByVal ParamArray excluded As String())
        Dim nonBrowsable As Boolean = excluded IsNot Nothing AndAlso excluded.Contains("*nonbrowsable*")
        Dim skip As New HashSet(Of String)(If(excluded, New String() {}), StringComparer.OrdinalIgnoreCase)
        For Each name In {"Name", "Parent", "Container", "Index", "Visible", "TabIndex", "Controls", "Site", "WindowTarget", "Handle"}
            skip.Add(name)
        Next
        For Each pd As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(source)
            If pd.IsReadOnly OrElse skip.Contains(pd.Name) Then Continue For
            If nonBrowsable AndAlso Not pd.IsBrowsable Then Continue For
            If pd.SerializationVisibility = System.ComponentModel.DesignerSerializationVisibility.Hidden Then Continue For
            Dim targetPd = System.ComponentModel.TypeDescriptor.GetProperties(target)(pd.Name)
            If targetPd Is Nothing OrElse targetPd.IsReadOnly Then Continue For
            Try
                targetPd.SetValue(target, pd.GetValue(source))
            Catch ex As Exception
                ' a property that refuses the copied value keeps its own
            End Try
        Next
    End Sub

#End Region

#Region "Event dispatch"

    ''' <summary>The event the next base-class handler must not raise again (set by derived controls).</summary>
    <ThreadStatic> Public IgnoreThisEvent As String

    ''' <summary>When set, the class whose event DispatchEvent raises (used once, then cleared).</summary>
    <ThreadStatic> Public EventSourceType As Type

    Private m_EventDispatchers As Dictionary(Of Type, Events.VB6EventDispatcherBase)

    ''' <summary>The dispatcher of each VB6 event handler type (VB6XxxEventHandler ↔ VB6XxxEventDispatcher).</summary>
    Public ReadOnly Property EventDispatchers As Dictionary(Of Type, Events.VB6EventDispatcherBase)
        Get
            If m_EventDispatchers Is Nothing Then
                Dim dict As New Dictionary(Of Type, Events.VB6EventDispatcherBase)
                Dim asm = GetType(VB6Utils).Assembly
                Dim handlerTypes = asm.GetTypes().Where(Function(t) GetType([Delegate]).IsAssignableFrom(t)).ToLookup(Function(t) t.Name)
                For Each t As Type In asm.GetTypes()
                    If t.IsAbstract OrElse Not GetType(Events.VB6EventDispatcherBase).IsAssignableFrom(t) OrElse Not t.Name.EndsWith("Dispatcher") Then Continue For
                    Dim handlerName = t.Name.Substring(0, t.Name.Length - "Dispatcher".Length) & "Handler"
                    For Each ht In handlerTypes(handlerName)
                        If Not dict.ContainsKey(ht) Then dict.Add(ht, CType(Activator.CreateInstance(t), Events.VB6EventDispatcherBase))
                    Next
                Next
                m_EventDispatchers = dict
            End If
            Return m_EventDispatchers
        End Get
    End Property

    ''' <summary>
    ''' Raises a VB6 event of a control: its own handlers (Handles, AddHandler) and, for a
    ''' control array element, the form's Name_Event(Index, ...) method. ByRef arguments come
    ''' back in args.
    ''' </summary>
    Public Sub DispatchEvent(ByVal sender As Object, ByVal eventName As String, ByVal ParamArray args() As Object)
        If sender Is Nothing Then Return
        ' no control events while its form is initializing, unloaded or closed by Application.Exit
        If GetControlParent(sender)?.EventsAreDisabled() Then Return
        Dim sourceType As Type = EventSourceType
        EventSourceType = Nothing
        If args Is Nothing Then args = New Object() {}

        Dim evt As Reflection.EventInfo = Nothing
        Dim field As Reflection.FieldInfo = Nothing
        Dim t As Type = If(sourceType IsNot Nothing AndAlso sourceType.IsInstanceOfType(sender), sourceType, sender.GetType())
        Const flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly
        Do While t IsNot Nothing AndAlso evt Is Nothing
            evt = t.GetEvent(eventName, flags Or Reflection.BindingFlags.IgnoreCase)
            If evt IsNot Nothing Then field = t.GetField(evt.Name & "Event", flags)
            t = t.BaseType
        Loop
        If evt Is Nothing Then
            ' a VB6 event the class declares under another name (TranslateEvents "Close=CloseEvent6")
            Dim netName As String = TranslatedEventName(sender.GetType(), eventName)
            If netName IsNot Nothing Then DispatchEvent(sender, netName, args)
            Return
        End If

        Dim dispatcher As Events.VB6EventDispatcherBase = Nothing
        EventDispatchers.TryGetValue(evt.EventHandlerType, dispatcher)

        Dim handler = If(field Is Nothing, Nothing, TryCast(field.GetValue(sender), [Delegate]))
        If handler IsNot Nothing Then
            For Each d As [Delegate] In handler.GetInvocationList()
                ' a form's handlers do not run while its InitializeComponent sets the design-time values
                If TypeOf d.Target Is VB6Form AndAlso DirectCast(d.Target, VB6Form).ObjectIsInitializing Then Continue For
                If dispatcher IsNot Nothing Then
                    dispatcher.Dispatch(d, -1, args)
                Else
                    d.DynamicInvoke(args)
                End If
            Next
        End If

        ' control array element: the form's handler Name_Event(ByRef Index As Short, ...)
        Dim index As Short = GetControlIndex(sender)
        If index < 0 OrElse dispatcher Is Nothing Then Return
        Dim owner As Object = GetControlParent(sender)
        If owner Is Nothing Then Return
        Dim method = owner.GetType().GetMethod(GetControlName(sender) & "_" & evt.Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase)
        If method Is Nothing OrElse method.GetParameters().Length <> args.Length + 1 Then Return
        Dim arrayHandler = dispatcher.GetControlArrayHandler(owner, method)
        If arrayHandler IsNot Nothing Then dispatcher.Dispatch(arrayHandler, index, args)
    End Sub

    Private Function TranslatedEventName(ByVal t As Type, ByVal eventName As String) As String
        For Each attr As VB6ObjectAttribute In t.GetCustomAttributes(GetType(VB6ObjectAttribute), True)
            If String.IsNullOrEmpty(attr.TranslateEvents) Then Continue For
            For Each pair In attr.TranslateEvents.Split(","c)
                Dim parts = pair.Split("="c)
                If parts.Length = 2 AndAlso String.Equals(parts(0).Trim(), eventName, StringComparison.OrdinalIgnoreCase) Then Return parts(1).Trim()
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>Raises an event whose one ByRef argument a handler may set (a cancel flag, ...).</summary>
    Public Sub DispatchCancelableEvent(Of T)(ByVal sender As Object, ByVal eventName As String, ByRef value As T)
        Dim args() As Object = {value}
        DispatchEvent(sender, eventName, args)
        value = CType(args(0), T)
    End Sub

    ''' <summary>VB6 Button (1 left, 2 right, 4 middle) of a .NET mouse button set.</summary>
    Private Function VB6Button(ByVal buttons As MouseButtons) As Short
        Dim result As Short = 0
        If (buttons And MouseButtons.Left) <> 0 Then result = result Or 1S
        If (buttons And MouseButtons.Right) <> 0 Then result = result Or 2S
        If (buttons And MouseButtons.Middle) <> 0 Then result = result Or 4S
        Return result
    End Function

    ''' <summary>VB6 Shift (1 Shift, 2 Ctrl, 4 Alt) of a .NET modifier set.</summary>
    Private Function VB6Shift(ByVal modifiers As Keys) As Short
        Return CShort((modifiers And Keys.Modifiers) >> 16)
    End Function

    ' pixels relative to the control, in the VB6 coordinates of its mouse events
    Private Sub MouseCoordinates(ByVal ctrl As Object, ByVal px As Integer, ByVal py As Integer, ByRef x As Single, ByRef y As Single)
        Dim self = TryCast(ctrl, IVB6ControlContainer)
        If self IsNot Nothing Then
            x = self.FromPixelsX(px, False)
            y = self.FromPixelsY(py, False, True)
        Else
            x = FromPixelX(ctrl, px, True)
            y = FromPixelY(ctrl, py, True, False)
        End If
    End Sub

    ''' <summary>Raises MouseDown/MouseMove/MouseUp with VB6 Button, Shift and X, Y.</summary>
    Public Sub DispatchMouseEvent(ByVal ctrl As Object, ByVal e As MouseEventArgs, ByVal eventName As String)
        If IgnoreThisEvent IsNot Nothing AndAlso String.Equals(IgnoreThisEvent, eventName, StringComparison.OrdinalIgnoreCase) Then
            IgnoreThisEvent = Nothing
            Return
        End If
        Dim button As Short = VB6Button(e.Button)
        ' MouseMove reports the buttons held down, the others the button that changed
        If eventName = "MouseMove" Then button = VB6Button(Control.MouseButtons)
        Dim shift As Short = VB6Shift(Control.ModifierKeys)
        Dim x, y As Single
        MouseCoordinates(ctrl, e.X, e.Y, x, y)
        ' a form is no IVB6Component: hand the sender on as it is
        DispatchEvent(ctrl, eventName, button, shift, x, y)
    End Sub

    ''' <summary>The current mouse state relative to a control, with X, Y in the given ScaleMode.</summary>
    Public Sub GetMouseInfo(ByVal ctrl As Object, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single, ByVal scaleMode As Integer)
        button = VB6Button(Control.MouseButtons)
        shift = VB6Shift(Control.ModifierKeys)
        Dim pt As Point = Cursor.Position
        Dim c = TryCast(ctrl, Control)
        If c IsNot Nothing Then pt = c.PointToClient(pt)
        x = pt.X * UnitToPixelRatio(scaleMode, True, TryCast(ctrl, IVB6ControlContainer))
        y = pt.Y * UnitToPixelRatio(scaleMode, False, TryCast(ctrl, IVB6ControlContainer))
    End Sub

    ''' <summary>A second click within the system double-click time of the first.</summary>
    Public Function CheckDoubleClick(ByRef lastClickTime As Date) As Boolean
        Dim now As Date = Date.Now
        Dim result As Boolean = (now - lastClickTime).TotalMilliseconds <= SystemInformation.DoubleClickTime
        lastClickTime = If(result, Date.MinValue, now)
        Return result
    End Function

    Public Sub NotifyMouseLeave(ByVal ctrl As Object)
        DispatchEvent(ctrl, "MouseLeave")
    End Sub

    ''' <summary>Raises KeyDown/KeyUp(KeyCode, Shift); a handler setting KeyCode to 0 eats the key.</summary>
    Public Sub DispatchKeyEvent(ByVal ctrl As Object, ByVal eventName As String, ByVal e As KeyEventArgs)
        Dim keyCode As Short = CShort(e.KeyCode)
        Dim shift As Short = VB6Shift(e.Modifiers)
        ' as for the mouse, ctrl may be a form; the handler's KeyCode comes back through args
        Dim args As Object() = {keyCode, shift}
        DispatchEvent(ctrl, eventName, args)
        keyCode = CShort(args(0))
        If keyCode = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>Raises KeyPress(KeyAscii); 0 cancels the key, another value replaces it.</summary>
    Public Sub DispatchKeyPressEvent(ByVal ctrl As Object, ByVal e As KeyPressEventArgs)
        Dim keyAscii As Short = CShort(AscW(e.KeyChar))
        Dim original As Short = keyAscii
        Dim args As Object() = {keyAscii}
        DispatchEvent(ctrl, "KeyPress", args)
        keyAscii = CShort(args(0))
        If keyAscii = 0 Then
            e.Handled = True
        ElseIf keyAscii <> original Then
            e.KeyChar = ChrW(keyAscii)
        End If
    End Sub

    ''' <summary>Raises Validate(Cancel) from the .NET Validating event.</summary>
    Public Sub DispatchValidate(ByVal ctrl As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim cancel As Boolean = e.Cancel
        Events.VB6CancelEventDispatcher.Raise(CType(ctrl, IVB6Component), "Validate", cancel)
        e.Cancel = cancel
    End Sub

#End Region

#Region "Drag and drop"

    ' what a VB6 Drag (classic drag and drop) carries: the source control
    Private Class ClassicDragData
        Public ReadOnly Source As Control
        Public Sub New(ByVal source As Control)
            Me.Source = source
        End Sub
    End Class

    ''' <summary>DragMode: automatic mode starts a drag from the mouse-move handler.</summary>
    Public Sub SetDragMode(ByVal ctrl As Control, ByVal value As VBRUN.DragModeConstants, ByRef field As VBRUN.DragModeConstants, ByVal mouseMoveHandler As MouseEventHandler)
        If field = VBRUN.DragModeConstants.vbAutomatic Then RemoveHandler ctrl.MouseMove, mouseMoveHandler
        field = value
        If value = VBRUN.DragModeConstants.vbAutomatic Then AddHandler ctrl.MouseMove, mouseMoveHandler
        ctrl.AllowDrop = True
    End Sub

    Public Sub CheckAutomaticDrag(ByVal ctrl As Control, ByVal e As MouseEventArgs, ByVal dragIcon As Object)
        If e.Button = MouseButtons.Left Then StartDragDrop(ctrl, VBRUN.DragConstants.vbBeginDrag)
    End Sub

    ''' <summary>The VB6 Drag method: vbBeginDrag starts dragging the control, the others end it.</summary>
    Public Sub StartDragDrop(ByVal ctrl As Control, ByVal action As Integer)
        If action <> VBRUN.DragConstants.vbBeginDrag Then Return
        Dim data As New DataObject()
        data.SetData(GetType(ClassicDragData), New ClassicDragData(ctrl))
        ctrl.DoDragDrop(data, DragDropEffects.Move Or DragDropEffects.Copy)
    End Sub

    Private Function ClassicSource(ByVal data As IDataObject) As Control
        If data Is Nothing OrElse Not data.GetDataPresent(GetType(ClassicDragData)) Then Return Nothing
        Return CType(data.GetData(GetType(ClassicDragData)), ClassicDragData).Source
    End Function

    ''' <summary>OLEDragMode: automatic mode starts an OLE drag from the mouse-move handler.</summary>
    Public Sub SetOLEDragMode(ByVal ctrl As Control, ByVal value As VBRUN.OLEDragConstants, ByRef field As VBRUN.OLEDragConstants, ByVal mouseMoveHandler As MouseEventHandler)
        If field = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then RemoveHandler ctrl.MouseMove, mouseMoveHandler
        field = value
        If value = VBRUN.OLEDragConstants.vbOLEDragAutomatic Then AddHandler ctrl.MouseMove, mouseMoveHandler
    End Sub

    Public Sub CheckAutomaticOLEDrag(ByVal ctrl As Control, ByVal mode As VBRUN.OLEDragConstants, ByVal e As MouseEventArgs)
        If mode = VBRUN.OLEDragConstants.vbOLEDragAutomatic AndAlso e.Button = MouseButtons.Left Then StartOLEDragDrop(ctrl)
    End Sub

    ''' <summary>
    ''' The OLEDrag method: raises OLEStartDrag (the source fills the data and allowed effects),
    ''' runs the drag, then OLECompleteDrag with the effect the target chose.
    ''' </summary>
    Public Sub StartOLEDragDrop(ByVal ctrl As Object, Optional ByVal source As IVB6DragDropSource = Nothing)
        If source Is Nothing Then source = TryCast(ctrl, IVB6DragDropSource)
        Dim data As New VB6DataObject()
        Dim effects As Integer = 0
        If source IsNot Nothing Then source.OLEStart(data, effects)
        Events.VB6OLEStartDragEventDispatcher.Raise(CType(ctrl, IVB6Component), "OLEStartDrag", data, effects)
        If effects = 0 Then Return
        Dim c = TryCast(ctrl, Control)
        If c Is Nothing Then Return
        Dim result As DragDropEffects = c.DoDragDrop(data.GetNetDataObject(), CType(effects And 3, DragDropEffects))
        Dim done As Integer = CInt(result) And 3
        If source IsNot Nothing Then source.OLECompleteDrag(done)
        Events.VB6OLECompleteDragEventDispatcher.Raise(CType(ctrl, IVB6Component), "OLECompleteDrag", done)
    End Sub

    ''' <summary>Default feedback: let the system cursors show the effect.</summary>
    Public Sub ProcessOLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean)
        defaultCursors = True
    End Sub

    Private Sub DropPoint(ByVal ctrl As Object, ByVal e As DragEventArgs, ByRef x As Single, ByRef y As Single)
        Dim pt As New Point(e.X, e.Y)
        Dim c = TryCast(ctrl, Control)
        If c IsNot Nothing Then pt = c.PointToClient(pt)
        MouseCoordinates(ctrl, pt.X, pt.Y, x, y)
    End Sub

    Private Function KeyStateButton(ByVal keyState As Integer) As Short
        Dim b As Short = 0
        If (keyState And 1) <> 0 Then b = b Or 1S
        If (keyState And 2) <> 0 Then b = b Or 2S
        If (keyState And 16) <> 0 Then b = b Or 4S
        Return b
    End Function

    Private Function KeyStateShift(ByVal keyState As Integer) As Short
        Dim s As Short = 0
        If (keyState And 4) <> 0 Then s = s Or 1S
        If (keyState And 8) <> 0 Then s = s Or 2S
        If (keyState And 32) <> 0 Then s = s Or 4S
        Return s
    End Function

    ''' <summary>Raises DragOver (VB6 Drag of a control) or OLEDragOver (data) with its state.</summary>
    Public Sub DispatchOLEDragOverEvent(ByVal ctrl As Object, ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        Dim x, y As Single
        DropPoint(ctrl, e, x, y)
        Dim source As Control = ClassicSource(e.Data)
        Dim st As Short = CShort(state)
        If source IsNot Nothing Then
            e.Effect = DragDropEffects.Move
            Events.VB6DragOverEventDispatcher.Raise(CType(ctrl, IVB6Component), "DragOver", source, x, y, st)
            Return
        End If
        Dim data = VB6DataObject.CreateFromNetDataObject(e.Data)
        Dim effect As Integer = CInt(e.AllowedEffect) And 3
        Dim button As Short = KeyStateButton(e.KeyState)
        Dim shift As Short = KeyStateShift(e.KeyState)
        Events.VB6OLEDragOverEventDispatcher.Raise(CType(ctrl, IVB6Component), "OLEDragOver", data, effect, button, shift, x, y, st)
        e.Effect = CType(effect And 3, DragDropEffects)
    End Sub

    ''' <summary>Raises DragDrop (VB6 Drag of a control) or OLEDragDrop (data).</summary>
    Public Sub DispatchOLEDragDropEvent(ByVal ctrl As Object, ByVal e As DragEventArgs)
        Dim x, y As Single
        DropPoint(ctrl, e, x, y)
        Dim source As Control = ClassicSource(e.Data)
        If source IsNot Nothing Then
            Events.VB6DragDropEventDispatcher.Raise(CType(ctrl, IVB6Component), "DragDrop", source, x, y)
            Return
        End If
        Dim data = VB6DataObject.CreateFromNetDataObject(e.Data)
        Dim effect As Integer = CInt(e.Effect) And 3
        Dim button As Short = KeyStateButton(e.KeyState)
        Dim shift As Short = KeyStateShift(e.KeyState)
        Events.VB6OLEDragDropEventDispatcher.Raise(CType(ctrl, IVB6Component), "OLEDragDrop", data, effect, button, shift, x, y)
        e.Effect = CType(effect And 3, DragDropEffects)
    End Sub

    ''' <summary>
    ''' DragOver of a control that accepts drops: automatic mode takes data of the given format
    ''' (move with no key, copy with Ctrl), manual mode asks the OLEDragOver handlers.
    ''' </summary>
    Public Sub ProcessOLEDragOver(ByVal ctrl As Object, ByVal oleDropMode As Integer, ByVal format As String, ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        If ClassicSource(e.Data) Is Nothing AndAlso oleDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            If e.Data.GetDataPresent(format) Then
                e.Effect = If((e.KeyState And 8) <> 0, DragDropEffects.Copy, DragDropEffects.Move) And e.AllowedEffect
            Else
                e.Effect = DragDropEffects.None
            End If
            Return
        End If
        If oleDropMode = VBRUN.OLEDropConstants.vbOLEDropNone AndAlso ClassicSource(e.Data) Is Nothing Then
            e.Effect = DragDropEffects.None
            Return
        End If
        DispatchOLEDragOverEvent(ctrl, e, state)
    End Sub

#End Region

#Region "Cursors, tooltips, captions, fonts, right-to-left"

    ''' <summary>MousePointer (and MouseIcon for vbCustom) as a .NET cursor.</summary>
    Public Sub SetMouseCursor(ByVal mousePointer As Integer, ByVal mouseIcon As Icon, ByRef cursor As Cursor)
        Select Case mousePointer
            Case VBRUN.MousePointerConstants.vbArrow : cursor = Cursors.Arrow
            Case VBRUN.MousePointerConstants.vbCrosshair : cursor = Cursors.Cross
            Case VBRUN.MousePointerConstants.vbIbeam : cursor = Cursors.IBeam
            Case VBRUN.MousePointerConstants.vbIconPointer, VBRUN.MousePointerConstants.vbSizeAll, VBRUN.MousePointerConstants.vbSizePointer : cursor = Cursors.SizeAll
            Case VBRUN.MousePointerConstants.vbSizeNESW : cursor = Cursors.SizeNESW
            Case VBRUN.MousePointerConstants.vbSizeNS : cursor = Cursors.SizeNS
            Case VBRUN.MousePointerConstants.vbSizeNWSE : cursor = Cursors.SizeNWSE
            Case VBRUN.MousePointerConstants.vbSizeWE : cursor = Cursors.SizeWE
            Case VBRUN.MousePointerConstants.vbUpArrow : cursor = Cursors.UpArrow
            Case VBRUN.MousePointerConstants.vbHourglass : cursor = Cursors.WaitCursor
            Case VBRUN.MousePointerConstants.vbNoDrop : cursor = Cursors.No
            Case VBRUN.MousePointerConstants.vbArrowHourglass : cursor = Cursors.AppStarting
            Case VBRUN.MousePointerConstants.vbArrowQuestion : cursor = Cursors.Help
            Case VBRUN.MousePointerConstants.vbCustom
                cursor = If(mouseIcon Is Nothing, Cursors.Default, New Cursor(mouseIcon.Handle))
            Case Else : cursor = Cursors.Default
        End Select
    End Sub

    ' one ToolTip component per form (or top-level control)
    Private ReadOnly ToolTips As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Control, ToolTip)

    Private Function GetToolTipOf(ByVal ctrl As Control) As ToolTip
        Dim parent = GetControlParent(ctrl)
        If parent IsNot Nothing AndAlso parent.TooltipControl IsNot Nothing Then Return parent.TooltipControl
        Dim top As Control = If(ctrl.TopLevelControl, ctrl)
        Return ToolTips.GetValue(top, Function(k) New ToolTip())
    End Function

    Public Sub SetTooltip(ByVal ctrl As Control, ByVal text As String)
        GetToolTipOf(ctrl).SetToolTip(ctrl, text)
    End Sub

    Public Function GetTooltip(ByVal ctrl As Control) As String
        Return GetToolTipOf(ctrl).GetToolTip(ctrl)
    End Function

    ''' <summary>A caption as the control shows it: Nothing becomes an empty string.</summary>
    Public Function SetCaption(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value
    End Function

    ''' <summary>FontBold, FontItalic, ...: turns one style of the control's font on or off.</summary>
    Public Sub SetVB6FontStyle(ByVal ctrl As Control, ByVal style As FontStyle, ByVal value As Boolean)
        Dim f As Font = ctrl.Font
        Dim newStyle As FontStyle = If(value, f.Style Or style, f.Style And Not style)
        If newStyle <> f.Style Then ctrl.Font = New Font(f, newStyle)
    End Sub

    Public Function GetRightToLeft(ByVal ctrl As Control) As Boolean
        Return ctrl.RightToLeft = RightToLeft.Yes
    End Function

    Public Sub SetRightToLeft(ByVal ctrl As Control, ByVal value As Boolean)
        ctrl.RightToLeft = If(value, RightToLeft.Yes, RightToLeft.No)
    End Sub

    Public Function GetButtonDefaultProperty(ByVal button As IButtonControl) As Boolean
        Dim frm = TryCast(button, Control)?.FindForm()
        Return frm IsNot Nothing AndAlso frm.AcceptButton Is button
    End Function

    Public Sub SetButtonDefaultProperty(ByVal button As IButtonControl, ByVal value As Boolean)
        Dim frm = TryCast(button, Control)?.FindForm()
        If frm Is Nothing Then Return
        If value Then
            frm.AcceptButton = button
        ElseIf frm.AcceptButton Is button Then
            frm.AcceptButton = Nothing
        End If
    End Sub

    Public Function GetButtonCancelProperty(ByVal button As IButtonControl) As Boolean
        Dim frm = TryCast(button, Control)?.FindForm()
        Return frm IsNot Nothing AndAlso frm.CancelButton Is button
    End Function

    Public Sub SetButtonCancelProperty(ByVal button As IButtonControl, ByVal value As Boolean)
        Dim frm = TryCast(button, Control)?.FindForm()
        If frm Is Nothing Then Return
        If value Then
            frm.CancelButton = button
        ElseIf frm.CancelButton Is button Then
            frm.CancelButton = Nothing
        End If
    End Sub

    Public Sub ShowPopupMenu(ByVal owner As Control, ByVal menu As VB6Menu, ByVal flags As Integer, ByVal location As Point, ByVal boldCommand As Object)
        Dim strip As New ContextMenuStrip()
        Dim items = menu.DropDownItems.Cast(Of ToolStripItem)().ToArray()
        For Each item In items
            Dim mi = TryCast(item, ToolStripMenuItem)
            If mi IsNot Nothing AndAlso boldCommand IsNot Nothing AndAlso Object.ReferenceEquals(mi, boldCommand) Then mi.Font = New Font(mi.Font, FontStyle.Bold)
        Next
        ' the items go back to the menu when the popup closes
        AddHandler strip.Closed, Sub(s, e)
                                     menu.DropDownItems.AddRange(strip.Items.Cast(Of ToolStripItem)().ToArray())
                                     strip.Dispose()
                                 End Sub
        strip.Items.AddRange(items)
        If (flags And VBRUN.MenuControlConstants.vbPopupMenuRightAlign) <> 0 Then
            strip.Show(owner, location, ToolStripDropDownDirection.BelowLeft)
        Else
            strip.Show(owner, location)
        End If
    End Sub

#End Region

#Region "Lightweight and transparent controls, painting"

    ''' <summary>The VB6 lines and shapes among a form's (or user control's) components.</summary>
    Public Function GetLightweightControls(ByVal container As IVB6ComponentContainer) As List(Of VB6LightweightControl)
        Return container.Components6.OfType(Of VB6LightweightControl)().ToList()
    End Function

    ''' <summary>Draws the lightweight controls placed on a container onto its surface.</summary>
    Public Sub RefreshLightweightControls(ByVal container As Object, ByVal gr As Graphics)
        Dim owner As IVB6ComponentContainer = TryCast(container, IVB6ComponentContainer)
        If owner Is Nothing Then owner = GetControlParent(container)
        If owner Is Nothing Then Return
        Dim list As List(Of VB6LightweightControl)
        If TypeOf owner Is VB6Form Then
            list = CType(owner, VB6Form).LightweightControls
        ElseIf TypeOf owner Is VB6UserControl Then
            list = CType(owner, VB6UserControl).LightweightControls
        Else
            list = GetLightweightControls(owner)
        End If
        For Each lwc In list
            If lwc.GetNetContainer() Is container Then lwc.Refresh(gr)
        Next
    End Sub

    Public Sub ArrangeLightweightControls(ByVal container As Control)
        container.Invalidate()
    End Sub

    ''' <summary>The images and labels among the controls that draw themselves transparently (cached).</summary>
    Public Function GetTransparentControls(ByRef cache As List(Of IVB6TransparentControl), ByVal controls As Control.ControlCollection) As List(Of IVB6TransparentControl)
        If cache Is Nothing Then cache = controls.OfType(Of IVB6TransparentControl)().ToList()
        Return cache
    End Function

    Public Sub ClearGraphics(ByVal gr As Graphics, ByVal backColor As Color, ByVal rect As Rectangle)
        Using br As New SolidBrush(backColor)
            gr.FillRectangle(br, rect)
        End Using
    End Sub

    Public Function VB6FillStyleToNetHatchBrush(ByVal fillStyle As VBRUN.FillStyleConstants) As Drawing2D.HatchStyle
        Select Case fillStyle
            Case VBRUN.FillStyleConstants.vbHorizontalLine : Return Drawing2D.HatchStyle.Horizontal
            Case VBRUN.FillStyleConstants.vbVerticalLine : Return Drawing2D.HatchStyle.Vertical
            Case VBRUN.FillStyleConstants.vbUpwardDiagonal : Return Drawing2D.HatchStyle.BackwardDiagonal
            Case VBRUN.FillStyleConstants.vbDownwardDiagonal : Return Drawing2D.HatchStyle.ForwardDiagonal
            Case VBRUN.FillStyleConstants.vbCross : Return Drawing2D.HatchStyle.Cross
            Case Else : Return Drawing2D.HatchStyle.DiagonalCross
        End Select
    End Function

    ''' <summary>A border style (vbBSSolid, vbBSDash...) as the matching DrawStyle.</summary>
    Public Function VB6BorderStyleToNetDrawStyle(ByVal borderStyle As VBRUN.BorderStyleConstants) As VBRUN.DrawStyleConstants
        Select Case borderStyle
            Case VBRUN.BorderStyleConstants.vbTransparent : Return VBRUN.DrawStyleConstants.vbInvisible
            Case VBRUN.BorderStyleConstants.vbBSDash : Return VBRUN.DrawStyleConstants.vbDash
            Case VBRUN.BorderStyleConstants.vbBSDot : Return VBRUN.DrawStyleConstants.vbDot
            Case VBRUN.BorderStyleConstants.vbBSDashDot : Return VBRUN.DrawStyleConstants.vbDashDot
            Case VBRUN.BorderStyleConstants.vbBSDashDotDot : Return VBRUN.DrawStyleConstants.vbDashDotDot
            Case VBRUN.BorderStyleConstants.vbBSInsideSolid : Return VBRUN.DrawStyleConstants.vbInsideSolid
            Case Else : Return VBRUN.DrawStyleConstants.vbSolid
        End Select
    End Function

    ''' <summary>A pen of the VB6 DrawWidth and DrawStyle (dashes only at width 1, as in VB6).</summary>
    Public Function CreatePen(ByVal color As Object, ByVal width As Integer, ByVal drawStyle As VBRUN.DrawStyleConstants, ByVal drawMode As VBRUN.DrawModeConstants, Optional ByVal fillColor As Object = Nothing, Optional ByVal fillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent, Optional ByVal lineCap As Drawing2D.LineCap = Drawing2D.LineCap.Round) As Pen
        Dim c As Color = If(TypeOf color Is Color, CType(color, Color), VB6Support.FromOleColor6(color))
        Dim pen As New Pen(c, Math.Max(width, 1))
        pen.StartCap = lineCap
        pen.EndCap = lineCap
        If width <= 1 Then
            Select Case drawStyle
                Case VBRUN.DrawStyleConstants.vbDash : pen.DashStyle = Drawing2D.DashStyle.Dash
                Case VBRUN.DrawStyleConstants.vbDot : pen.DashStyle = Drawing2D.DashStyle.Dot
                Case VBRUN.DrawStyleConstants.vbDashDot : pen.DashStyle = Drawing2D.DashStyle.DashDot
                Case VBRUN.DrawStyleConstants.vbDashDotDot : pen.DashStyle = Drawing2D.DashStyle.DashDotDot
            End Select
        End If
        If drawStyle = VBRUN.DrawStyleConstants.vbInvisible Then pen.Color = Drawing.Color.Transparent
        If drawStyle = VBRUN.DrawStyleConstants.vbInsideSolid Then pen.Alignment = Drawing2D.PenAlignment.Inset
        Return pen
    End Function

    ''' <summary>A solid or hatched brush of the VB6 FillColor and FillStyle.</summary>
    Public Function CreateBrush(ByVal color As Object, ByVal fillStyle As VBRUN.FillStyleConstants) As Brush
        Dim c As Color = If(TypeOf color Is Color, CType(color, Color), VB6Support.FromOleColor6(color))
        Select Case fillStyle
            Case VBRUN.FillStyleConstants.vbFSSolid : Return New SolidBrush(c)
            Case VBRUN.FillStyleConstants.vbFSTransparent : Return New SolidBrush(Drawing.Color.Transparent)
            Case Else : Return New Drawing2D.HatchBrush(VB6FillStyleToNetHatchBrush(fillStyle), c, Drawing.Color.Transparent)
        End Select
    End Function

    ''' <summary>A .NET color as a VB6 OLE color (&amp;HBBGGRR, system colors &amp;H800000nn).</summary>
    Public Function ToOleColor(ByVal color As Color) As Integer
        Return ColorTranslator.ToOle(color)
    End Function

    ''' <summary>A VB6 OLE color as a .NET color; &amp;H800000nn is system color nn (vbButtonFace
    ''' &amp;H8000000F, ...), which Mono's ColorTranslator.FromOle would read as a plain RGB value.</summary>
    Public Function FromOleColor(ByVal oleColor As Integer) As Color
        If (oleColor And &HFF000000) = &H80000000 AndAlso (oleColor And &HFF) < OleSystemColors.Length Then Return Color.FromKnownColor(OleSystemColors(oleColor And &HFF))
        Return ColorTranslator.FromOle(oleColor)
    End Function

    ''' <summary>The system colors by their Windows index (vbScrollBars 0 to vbInfoBackground 24).</summary>
    Private ReadOnly OleSystemColors As KnownColor() = {KnownColor.ScrollBar, KnownColor.Desktop, KnownColor.ActiveCaption,
        KnownColor.InactiveCaption, KnownColor.Menu, KnownColor.Window, KnownColor.WindowFrame, KnownColor.MenuText,
        KnownColor.WindowText, KnownColor.ActiveCaptionText, KnownColor.ActiveBorder, KnownColor.InactiveBorder,
        KnownColor.AppWorkspace, KnownColor.Highlight, KnownColor.HighlightText, KnownColor.Control, KnownColor.ControlDark,
        KnownColor.GrayText, KnownColor.ControlText, KnownColor.InactiveCaptionText, KnownColor.ControlLightLight,
        KnownColor.ControlDarkDark, KnownColor.ControlLight, KnownColor.InfoText, KnownColor.Info}

#End Region

#Region "Printing"

    Public Function GetDefaultPrinterName() As String
        Return New Printing.PrinterSettings().PrinterName
    End Function

    Public Function IsDefaultPrinterName(ByVal name As String) As Boolean
        Return String.Equals(name, GetDefaultPrinterName(), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The printer this program prints to by default (VB6 SetDefaultPrinter acts for the process).</summary>
    Public Sub SetDefaultPrinter(ByVal name As String)
        VB6Methods.Printer6.SetPrinterByName(name)
    End Sub

    ''' <summary>The Printer object of the program.</summary>
    Public Function GetClientPrinter() As Object
        Return VB6Methods.Printer6
    End Function

    ''' <summary>Prints a form's image on the default printer, scaled to fit the page.</summary>
    Public Sub ProcessPrintForm(ByVal img As Image)
        Using doc As New Printing.PrintDocument()
            AddHandler doc.PrintPage, Sub(s, e)
                                          Dim area = e.MarginBounds
                                          Dim scale = Math.Min(1.0F, Math.Min(area.Width / CSng(img.Width), area.Height / CSng(img.Height)))
                                          e.Graphics.DrawImage(img, area.Left, area.Top, img.Width * scale, img.Height * scale)
                                      End Sub
            doc.Print()
        End Using
    End Sub

    ''' <summary>
    ''' A value as Print writes it: a number with a leading space for its sign, and the Tab/Spc
    ''' requests, which leave their column in col and print nothing themselves.
    ''' </summary>
    Public Function PrepareValueForPrint(ByRef col As Integer, ByVal value As Object) As String
        col = 0
        If value Is Nothing Then Return ""
        If TypeOf value Is TabInfo Then
            ' TAB(n) asks for column n, TAB() (Column -1) for the next print zone
            col = CType(value, TabInfo).Column
            If col = 0 Then col = 1
            Return ""
        End If
        If TypeOf value Is SpcInfo Then Return New String(" "c, Math.Max(0, CInt(CType(value, SpcInfo).Count)))
        If TypeOf value Is Boolean Then Return If(CBool(value), "True", "False")
        If IsNumeric(value) AndAlso Not TypeOf value Is String Then
            Dim s As String = Convert.ToString(value, Globalization.CultureInfo.CurrentCulture)
            Return If(s.StartsWith("-"), s, " " & s) & " "
        End If
        Return value.ToString()
    End Function

    Public Function GetShortFileName(ByVal path As String) As String
        ' file systems here have no 8.3 names: the long name is the only one
        Return path
    End Function

    Public Function GetDirectories(ByVal path As String) As String()
        Return IO.Directory.GetDirectories(path)
    End Function

#End Region

#Region "Help"

    ''' <summary>F1 help: opens the help file at the control's context; False when there is none.</summary>
    Public Function ShowHelp(ByVal ctrl As Control, ByVal helpFile As String, ByVal handle As IntPtr, ByVal helpContextID As Integer, ByVal whatsThisHelpID As Integer) As Boolean
        If String.IsNullOrEmpty(helpFile) OrElse helpContextID = 0 Then Return False
        Help.ShowHelp(ctrl, helpFile, HelpNavigator.TopicId, helpContextID.ToString())
        Return True
    End Function

    Public Function ShowWhatsThisHelp(ByVal ctrl As Control, ByVal helpFile As String, ByVal handle As IntPtr, ByVal helpContextID As Integer, ByVal whatsThisHelpID As Integer) As Boolean
        If String.IsNullOrEmpty(helpFile) OrElse whatsThisHelpID = 0 Then Return False
        Help.ShowPopup(ctrl, helpFile & "#" & whatsThisHelpID.ToString(), Control.MousePosition)
        Return True
    End Function

    Public Sub WinHelpShow(ByVal handle As IntPtr, ByVal command As Integer, ByVal helpFile As String, ByVal data As Object)
        If String.IsNullOrEmpty(helpFile) Then Return
        Dim owner As Control = Control.FromHandle(handle)
        If data Is Nothing OrElse TypeOf data Is String AndAlso CStr(data) = "" Then
            Help.ShowHelp(owner, helpFile)
        ElseIf TypeOf data Is String Then
            Help.ShowHelp(owner, helpFile, HelpNavigator.KeywordIndex, data)
        Else
            Help.ShowHelp(owner, helpFile, HelpNavigator.TopicId, data.ToString())
        End If
    End Sub

#End Region

#Region "Values, data binding, tags, image lists, types"

    ''' <summary>A value as text the way VB6 shows it (Null and Nothing as empty).</summary>
    Public Function GetDisplayString(ByVal value As Object) As String
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
        If TypeOf value Is VB6Variant Then Return GetDisplayString(CType(value, VB6Variant).Value)
        Return CStr(value)
    End Function

    ''' <summary>An image list index as given (a key string) or as a number; 0, empty and Nothing mean none.</summary>
    Public Function ConvertImageListIndex(ByVal value As Object, ByVal zeroIsNone As Boolean) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
        If TypeOf value Is String Then
            Dim s = CStr(value)
            If s = "" Then Return Nothing
            If IsNumeric(s) Then value = CInt(s) Else Return s
        End If
        Dim n As Integer = CInt(value)
        If zeroIsNone AndAlso n = 0 Then Return Nothing
        Return n
    End Function

    ''' <summary>Name=value pairs (separated by ";") kept in a designer Tag.</summary>
    Public Function SplitTagProperty(ByVal tag As Object) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim s As String = TryCast(tag, String)
        If String.IsNullOrEmpty(s) Then Return result
        For Each part In s.Split(";"c)
            Dim eq = part.IndexOf("="c)
            If eq > 0 Then result(part.Substring(0, eq).Trim()) = part.Substring(eq + 1)
        Next
        Return result
    End Function

    ''' <summary>Gives an item the Key stored in its designer Tag ("Key=...;Tag=...") and returns its Tag.</summary>
    Public Function SplitAssignTagProperty(ByVal item As VB6ControlItemBase, ByVal tag As Object) As Object
        Dim props = SplitTagProperty(tag)
        If Not props.ContainsKey("Key") AndAlso Not props.ContainsKey("Tag") Then Return tag
        Dim key As String = Nothing
        If props.TryGetValue("Key", key) AndAlso key <> "" Then item.Key = key
        Dim value As String = Nothing
        props.TryGetValue("Tag", value)
        Return value
    End Function

    ''' <summary>A value read from the data source as the bound property's type (Null as its default).</summary>
    Public Function ValueToBoundProperty(Of T)(ByVal value As Object) As T
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
        If TypeOf value Is T Then Return CType(value, T)
        If GetType(T) Is GetType(Image) AndAlso TypeOf value Is Byte() Then
            Return CType(CObj(Image.FromStream(New IO.MemoryStream(CType(value, Byte())))), T)
        End If
        Return CType(Convert.ChangeType(value, GetType(T)), T)
    End Function

    ''' <summary>DataField changed: the bound control reads its field again.</summary>
    Public Sub SetDataField(ByVal ctrl As IVB6BoundControl)
        Dim ds = ctrl.RealDataSource
        If ds IsNot Nothing Then ds.UpdateBoundControl(ctrl)
    End Sub

    ''' <summary>DataFormat values ("Format=...;...") kept as given.</summary>
    Public Function SetDataFormatValues(ByVal ctrl As IVB6BoundControl, ByVal value As String) As String
        Return If(value, "")
    End Function

    ''' <summary>
    ''' Binds a control to a data source (a VB6 data control or a class implementing
    ''' IVB6DataSource): leaves the old one, joins the new one, returns it.
    ''' </summary>
    Public Function SetRealDataSource(ByVal ctrl As IVB6BoundControl, ByVal current As IVB6DataSource, ByVal dataSource As Object, ByVal dataMember As String) As IVB6DataSource
        Dim newSource = TryCast(dataSource, IVB6DataSource)
        If current IsNot Nothing AndAlso current IsNot newSource AndAlso TypeOf current Is IVB6DataSourceSimple Then CType(current, IVB6DataSourceSimple).RemoveBoundControl(ctrl)
        If newSource IsNot Nothing AndAlso newSource IsNot current AndAlso TypeOf newSource Is IVB6DataSourceSimple Then CType(newSource, IVB6DataSourceSimple).AddBoundControl(ctrl)
        Return newSource
    End Function

    ''' <summary>After a form loads, each bound control joins its data source and shows its field.</summary>
    Public Sub InitializeBoundControls(ByVal container As Control)
        For Each ctrl In GetChildControls(container).OfType(Of IVB6BoundControl)()
            If ctrl.DataSource IsNot Nothing Then
                ctrl.RealDataSource = SetRealDataSource(ctrl, ctrl.RealDataSource, ctrl.DataSource, ctrl.DataMember)
                SetDataField(ctrl)
            End If
        Next
    End Sub

    ''' <summary>Shows the current record's DataField value in a bound control.</summary>
    Public Sub UpdateBoundControl(ByVal recordset As Object, ByVal ctrl As IVB6BoundControl)
        If recordset Is Nothing OrElse String.IsNullOrEmpty(ctrl.DataField) Then Return
        Dim value As Object = Nothing
        Dim eof As Boolean = CBool(CallByName(recordset, "EOF", CallType.Get)) OrElse CBool(CallByName(recordset, "BOF", CallType.Get))
        If Not eof Then value = CallByName(CallByName(CallByName(recordset, "Fields", CallType.Get), "Item", CallType.Get, ctrl.DataField), "Value", CallType.Get)
        ctrl.BoundValue = value
        ctrl.DataChanged = False
    End Sub

    ''' <summary>Writes a changed bound control (or all of them) back to the current record.</summary>
    Public Sub UpdateDataSource(ByVal recordset As Object, ByVal ctrl As IVB6BoundControl, ByVal boundControls As IEnumerable(Of IVB6BoundControl))
        If recordset Is Nothing Then Return
        Dim list As IEnumerable(Of IVB6BoundControl) = If(ctrl IsNot Nothing, New IVB6BoundControl() {ctrl}, boundControls)
        If list Is Nothing Then Return
        For Each c In list
            If String.IsNullOrEmpty(c.DataField) OrElse Not c.DataChanged Then Continue For
            Dim field = CallByName(CallByName(recordset, "Fields", CallType.Get), "Item", CallType.Get, c.DataField)
            CallByName(field, "Value", CallType.Let, c.BoundValue)
            c.DataChanged = False
        Next
    End Sub

    Private m_TypesWithProgID As Dictionary(Of String, Type)

    ''' <summary>The .NET classes that stand for COM ProgIDs (ProgId attribute, VB6Object type name).</summary>
    Public ReadOnly Property TypesWithProgID As Dictionary(Of String, Type)
        Get
            ParseClientAssembly()
            Return m_TypesWithProgID
        End Get
    End Property

    ''' <summary>
    ''' Builds TypesWithProgID from the loaded assemblies and the program's own assemblies they
    ''' reference (each assembly once; later ones are added on the next call).
    ''' </summary>
    Public Sub ParseClientAssembly()
        If m_TypesWithProgID Is Nothing Then m_TypesWithProgID = New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
        Dim queue As New Queue(Of Reflection.Assembly)(AppDomain.CurrentDomain.GetAssemblies())
        Do While queue.Count > 0
            Dim asm = queue.Dequeue()
            If asm.IsDynamic OrElse ParsedAssemblies.Contains(asm) Then Continue Do
            ParsedAssemblies.Add(asm)
            For Each ref In asm.GetReferencedAssemblies()
                If ref.Name = "mscorlib" OrElse ref.Name.StartsWith("System") OrElse ref.Name.StartsWith("Microsoft.") Then Continue For
                Try
                    queue.Enqueue(Reflection.Assembly.Load(ref))
                Catch ex As Exception
                    ' an assembly that is not there offers no ProgIDs
                End Try
            Next
            Dim types As Type()
            Try
                types = asm.GetExportedTypes()
            Catch ex As Exception
                Continue Do
            End Try
            For Each t In types
                If Not t.IsClass OrElse t.IsAbstract Then Continue For
                Dim progId = CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
                If progId IsNot Nothing AndAlso Not m_TypesWithProgID.ContainsKey(progId.Value) Then m_TypesWithProgID.Add(progId.Value, t)
                For Each vb6Obj As VB6ObjectAttribute In t.GetCustomAttributes(GetType(VB6ObjectAttribute), False)
                    If Not m_TypesWithProgID.ContainsKey(vb6Obj.TypeName) Then m_TypesWithProgID.Add(vb6Obj.TypeName, t)
                Next
            Next
        Loop
    End Sub

    Private ReadOnly ParsedAssemblies As New HashSet(Of Reflection.Assembly)

    ''' <summary>True inside the Windows Forms designer (never in the running program).</summary>
    Public ReadOnly Property IsDesignMode As Boolean
        Get
            Return System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime
        End Get
    End Property

#End Region

End Module
