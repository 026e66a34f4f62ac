Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Every property and method below goes by name to the inner control when it is called. Nothing is
''' checked when the extender is built, so a member the control lacks only shows up on first use.
''' </summary>
<VB6Object("VB.VBControlExtender")>
Public Class VB6VBControlExtender

    ''' <summary>
    ''' The control which is extended
    ''' </summary>
    Public ReadOnly InnerControl As Component

    ''' <summary>
    ''' One interceptor per event that has a registered dispatcher. The list keeps them alive as
    ''' long as the extender.
    ''' </summary>
    Private interceptors As List(Of EventInterceptor) = New List(Of EventInterceptor)

    ''' <summary>
    ''' Subscribes once to every public event of the control's type. An event that is not one of the
    ''' five below and has no registered dispatcher gets no handler.
    ''' </summary>
    Friend Sub New(control As Component)
        InnerControl = control

        For Each evt As EventInfo In control.GetType().GetEvents()
            ' These five go to the typed extender events, not to ObjectEvent, so ObjectEvent never
            ' reports them.
            If Functions.IsAnyOf(evt.Name, "DragDrop", "DragOver", "GotFocus", "LostFocus",
                                 "Validate") Then
                ' This method will be called when the base event is raised,
                ' so we forward it to the matching event of the extender
                Dim ctlHandler As MethodInfo = Me.GetType().
                    GetMethod("Control_" + evt.Name,
                        BindingFlags.NonPublic Or BindingFlags.Instance)
                ' CreateDelegate needs the event's delegate type to match the Control_ method's
                ' parameters. If they differ it throws ArgumentException here, and construction
                ' stops.
                Dim handler As [Delegate] =
                    [Delegate].CreateDelegate(evt.EventHandlerType, Me, ctlHandler)
                evt.AddEventHandler(control, handler)
            Else
                ' Improved handling for all other events:
                ' Any known event within the inner component
                ' object is registered with an interceptor,
                ' which raises ObjectEvent for it, even for
                ' controls which are not natively extended by
                ' this library, like the Winsock control from
                ' InetCtlsObjects (and user designed ones):
                Dim dispatcher As Events.VB6EventDispatcherBase = Nothing
                ' The lookup uses the event's exact delegate type. An event whose type has no
                ' entry is skipped and never reaches ObjectEvent.
                If Not VB6Utils.EventDispatchers.TryGetValue(evt.EventHandlerType, dispatcher) Then Continue For

                ' Names and types come from the delegate's Invoke in declaration order.
                ' RaiseTheEvent depends on that order to pair each value with its name.
                Dim invokeMethod As MethodInfo = evt.EventHandlerType.GetMethod("Invoke")
                Dim eventParameterTypes As List(Of Type) = New List(Of Type)()
                Dim eventParameterNames As List(Of String) = New List(Of String)()

                For Each param As ParameterInfo In invokeMethod.GetParameters()
                    eventParameterTypes.Add(param.ParameterType)
                    eventParameterNames.Add(param.Name)
                Next

                Dim interceptor As EventInterceptor =
                    New EventInterceptor(Me, evt.Name, eventParameterNames.ToArray())
                interceptors.Add(interceptor)
                Dim dispatcherType As Type = dispatcher.GetType()
                ' The registered dispatcher is only used for its type. Each event gets a new
                ' instance built with the parameterless constructor, because each instance holds
                ' its own Interceptor. Sharing one instance would send every event to the last
                ' interceptor assigned.
                dispatcher = dispatcherType.InvokeMember(Nothing, BindingFlags.CreateInstance, Nothing, Nothing, Nothing)
                dispatcher.Interceptor = interceptor

                ' Only an EventHandler overload whose parameter types exactly equal the event's is
                ' taken. If none matches, the event is left unsubscribed.
                Dim dispatchMethod As MethodInfo =
                    dispatcherType.GetMethod("EventHandler",
                        BindingFlags.Instance Or BindingFlags.Public, Nothing,
                        eventParameterTypes.ToArray(), Nothing)

                If dispatchMethod Is Nothing Then Continue For

                Dim handler As [Delegate] =
                    [Delegate].CreateDelegate(evt.EventHandlerType, dispatcher, dispatchMethod)
                evt.AddEventHandler(control, handler)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Nothing converts to Nothing. Each conversion builds a new extender that subscribes again.
    ''' Converting the same control twice gives two extenders, and both see every event.
    ''' </summary>
    Public Shared Widening Operator CType(control As Component) As VB6VBControlExtender
        If control IsNot Nothing Then
            Return New VB6VBControlExtender(control)
        End If
        Return Nothing
    End Operator

    ''' <summary>
    ''' Expects a non-Nothing extender. Unlike the opposite conversion, it does no check.
    ''' </summary>
    Public Shared Widening Operator CType(extender As VB6VBControlExtender) As Component
        Return extender.InnerControl
    End Operator

#Region "Class members"

    ''' <summary>
    ''' Returns/sets the position of the control
    ''' when in an MDI container
    ''' </summary>
    Property Align As VBRUN.AlignConstants
        Get
            Return GetExtenderProperty(Of VBRUN.AlignConstants)("Align")
        End Get
        Set(value As VBRUN.AlignConstants)
            SetExtenderProperty("Align", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value indicating whether a command button
    ''' is the Cancel button on a form.
    ''' </summary>
    Property Cancel As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Cancel")
        End Get
        Set(value As Boolean)
            SetExtenderProperty("Cancel", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value indicating whether validation occurs
    ''' on the control which has lost the focus.
    ''' </summary>
    Property CausesValidation As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("CausesValidation")
        End Get
        Set(value As Boolean)
            SetExtenderProperty("CausesValidation", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns a reference to the container in which a
    ''' control is situated or sets the object to use as the
    ''' container of a control.
    ''' </summary>
    Property Container As Object
        Get
            Return GetExtenderProperty(Of Object)("Container")
        End Get
        Set(value As Object)
            SetExtenderProperty("Container", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns a collection of Binding objects that represent
    ''' all of the data-bound properties of a control.
    ''' </summary>
    Property DataBindings As Object
        Get
            Return GetExtenderProperty(Of Object)("DataBindings")
        End Get
        Set(value As Object)
            SetExtenderProperty("DataBindings", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that determines whether the current value
    ''' of a control has changed since the control was first painted or
    ''' since the change property was last set.
    ''' </summary>
    Property DataChanged As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("DataChanged")
        End Get
        Set(value As Boolean)
            SetExtenderProperty("DataChanged", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that is connected to the database
    ''' column to which a control is bound.
    ''' </summary>
    Property DataField As String
        Get
            Return GetExtenderProperty(Of String)("DataField")
        End Get
        Set(value As String)
            SetExtenderProperty("DataField", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value determining the format of a data-bound
    ''' control for use when converting data between different platforms
    ''' and cultures.
    ''' </summary>
    Property DataFormat As Object
        Get
            Return GetExtenderProperty(Of Object)("DataFormat")
        End Get
        Set(value As Object)
            SetExtenderProperty("DataFormat", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the member of the collection bound to a database field.
    ''' </summary>
    Property DataMember As Object
        Get
            Return GetExtenderProperty(Of Object)("DataMember")
        End Get
        Set(value As Object)
            SetExtenderProperty("DataMember", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value indicating the object navigated to when using
    ''' a data-bound control.
    ''' </summary>
    Property DataSource As Object
        Get
            Return GetExtenderProperty(Of Object)("DataSource")
        End Get
        Set(value As Object)
            SetExtenderProperty("DataSource", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value indicating the command button to be clicked
    ''' when a user presses the ENTER key.
    ''' </summary>
    Property [Default] As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Default")
        End Get
        Set(value As Boolean)
            SetExtenderProperty("Default", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the icon to be displayed as the pointer in a drag-and-drop
    ''' operation.
    ''' </summary>
    Property DragIcon As Image
        Get
            Return GetExtenderProperty(Of Image)("DragIcon")
        End Get
        Set(value As Image)
            SetExtenderProperty("DragIcon", value)
        End Set
    End Property

    ''' <summary>
    ''' Return/sets a value that determines whether manual or automatic
    ''' drag mode is used.
    ''' </summary>
    Property DragMode As VBRUN.DragModeConstants
        Get
            Return GetExtenderProperty(Of VBRUN.DragModeConstants)("DragMode")
        End Get
        Set(value As VBRUN.DragModeConstants)
            SetExtenderProperty("DragMode", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that determines whether an object can respond
    ''' to user-generated events.
    ''' </summary>
    Property Enabled As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Enabled")
        End Get
        Set(value As Boolean)
            SetExtenderProperty("Enabled", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the height of a control.
    ''' </summary>
    Property Height As Single
        Get
            Return GetExtenderProperty(Of Single)("Height")
        End Get
        Set(value As Single)
            SetExtenderProperty("Height", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a unique value passed to the Help object (Microsoft
    ''' Windows Help Engine) to display a topic.
    ''' </summary>
    Property HelpContextID As Integer
        Get
            Return GetExtenderProperty(Of Integer)("HelpContextID")
        End Get
        Set(value As Integer)
            SetExtenderProperty("HelpContextID", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a number uniquely identifying a control in a control
    ''' array.
    ''' </summary>
    Property Index As Integer
        Get
            Return GetExtenderProperty(Of Integer)("Index")
        End Get
        Set(value As Integer)
            SetExtenderProperty("Index", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the distance between the internal left edge of an
    ''' object and the left edge of the container.
    ''' </summary>
    Property Left As Single
        Get
            Return GetExtenderProperty(Of Single)("Left")
        End Get
        Set(value As Single)
            SetExtenderProperty("Left", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the name used in code to identify a control.
    ''' </summary>
    Property Name As String
        Get
            Return GetExtenderProperty(Of String)("Name")
        End Get
        Set(value As String)
            SetExtenderProperty("Name", value)
        End Set
    End Property

    ''' <summary>
    ''' Identical to InnerControl
    ''' </summary>
    Public ReadOnly Property [Object] As Object
        Get
            Return InnerControl
        End Get
    End Property

    ''' <summary>
    ''' Returns/sets the object that contains the control.
    ''' </summary>
    Property Parent As Object
        Get
            Return GetExtenderProperty(Of Object)("Parent")
        End Get
        Set(value As Object)
            SetExtenderProperty("Parent", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the tab order of a control.
    ''' </summary>
    Property TabIndex As Integer
        Get
            Return GetExtenderProperty(Of Integer)("TabIndex")
        End Get
        Set(value As Integer)
            SetExtenderProperty("TabIndex", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value indicating whether users can use 
    ''' pressing the TAB key to give the focus to the control.
    ''' </summary>
    Property TabStop As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("TabStop")
        End Get
        Set(value As Boolean)
            SetExtenderProperty("TabStop", value)
        End Set
    End Property

    ''' <summary>
    ''' Stores additional user-defined data.
    ''' </summary>
    Property Tag As String
        Get
            Return GetExtenderProperty(Of String)("Tag")
        End Get
        Set(value As String)
            SetExtenderProperty("Tag", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the text that is displayed when the mouse
    ''' pointer rests over the control.
    ''' </summary>
    Property ToolTipText As String
        Get
            Return GetExtenderProperty(Of String)("ToolTipText")
        End Get
        Set(value As String)
            SetExtenderProperty("ToolTipText", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the distance between the internal top edge of an
    ''' object and the top of a container.
    ''' </summary>
    Property Top As Single
        Get
            Return GetExtenderProperty(Of Single)("Top")
        End Get
        Set(value As Single)
            SetExtenderProperty("Top", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that determines whether an object is visible or hidden.
    ''' </summary>
    Property Visible As Boolean
        Get
            Return GetExtenderProperty(Of Boolean)("Visible")
        End Get
        Set(value As Boolean)
            SetExtenderProperty("Visible", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the value determining if the control is associated
    ''' with the pointer used when you give context-sensitive assistance
    ''' to the user.
    ''' </summary>
    Property WhatsThisHelp As Integer
        Get
            Return GetExtenderProperty(Of Integer)("WhatsThisHelp")
        End Get
        Set(value As Integer)
            SetExtenderProperty("WhatsThisHelp", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the width of a control.
    ''' </summary>
    Property Width As Single
        Get
            Return GetExtenderProperty(Of Single)("Width")
        End Get
        Set(value As Single)
            SetExtenderProperty("Width", value)
        End Set
    End Property

    ''' <summary>
    ''' Picks up,puts down, or cancels a drag operation of any control
    ''' except Image, Line, Menu, Shape, Timer.
    ''' </summary>
    ''' <remarks>
    ''' For more information see: https://msdn.microsoft.com/library/c85ycc95(v=vs.90).aspx
    ''' </remarks>
    Public Sub Drag(Optional action As Object = Nothing)
        InvokeExtenderSub("Drag", action)
    End Sub

    ''' <summary>
    ''' Moves a form or control.
    ''' </summary>
    ''' <remarks>
    ''' For more information see: https://msdn.microsoft.com/library/wk2971a1(v=vs.90).aspx
    ''' </remarks>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue,
                    Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)
        ' An omitted argument arrives as Single.MinValue and is passed on unchanged, so that value
        ' is what marks it as not given.
        InvokeExtenderSub("Move", left, top, width, height)
    End Sub

    ''' <summary>
    ''' Moves the focus to the specified object.
    ''' </summary>
    ''' <remarks>
    ''' For more information see: https://msdn.microsoft.com/library/aew9yb99(v=vs.90).aspx
    ''' </remarks>
    Public Sub SetFocus()
        InvokeExtenderSub("SetFocus")
    End Sub

    ''' <summary>
    ''' Starts What's This? Help mode by changing the mouse pointer to the
    ''' What's This? pointer and sending the user directly into What's This?
    ''' Help when the user clicks on the control.
    ''' </summary>
    ''' <remarks>
    ''' For more information see: https://msdn.microsoft.com/library/aa260681(v=vs.71).aspx
    ''' </remarks>
    Public Sub ShowWhatsThis()
        InvokeExtenderSub("ShowWhatsThis")
    End Sub

    ''' <summary>
    ''' Places the control at the front or back of the z-order within
    ''' its graphical level.
    ''' </summary>
    ''' <remarks>
    ''' For more information see: https://msdn.microsoft.com/library/b0te640x(v=vs.90).aspx
    ''' </remarks>
    Public Sub ZOrder(Optional position As Integer = 0)
        InvokeExtenderSub("ZOrder", position)
    End Sub

    ''' <summary>
    ''' Occurs when a drag-and-drop operation is completed.
    ''' </summary>
    Public Event DragDrop As Events.VB6DragDropEventHandler

    ''' <summary>
    ''' The parameters are ByRef here and in the handlers, so a handler's change reaches whoever
    ''' invoked this method.
    ''' </summary>
    Private Sub Control_DragDrop(ByRef source As Control, ByRef x As Single, ByRef y As Single)
        RaiseEvent DragDrop(source, x, y)
    End Sub

    ''' <summary>
    ''' Occurs when a drag-and-drop operation is in progress.
    ''' </summary>
    Public Event DragOver As Events.VB6DragOverEventHandler

    Private Sub Control_DragOver(ByRef source As Control, ByRef x As Single, ByRef y As Single, ByRef state As Short)
        RaiseEvent DragOver(source, x, y, state)
    End Sub

    ''' <summary>
    ''' Occurs when an object receives the focus.
    ''' </summary>
    Public Event GotFocus As Events.VB6EventHandler

    Private Sub Control_GotFocus()
        RaiseEvent GotFocus()
    End Sub

    ''' <summary>
    ''' Occurs when an object loses the focus.
    ''' </summary>
    Public Event LostFocus As Events.VB6EventHandler

    Private Sub Control_LostFocus()
        RaiseEvent LostFocus()
    End Sub

    ''' <summary>
    ''' Occurs when an object is done being validated or when the
    ''' validation process fails.
    ''' </summary>
    Public Event Validate As Events.VB6CancelEventHandler

    ''' <summary>
    ''' Setting cancel in a Validate handler reaches the caller, because the parameter stays ByRef
    ''' throughout.
    ''' </summary>
    Private Sub Control_Validate(ByRef cancel As Boolean)
        RaiseEvent Validate(cancel)
    End Sub

    ''' <summary>
    ''' Occurs when any other intercepted event
    ''' of the inner control is raised.
    ''' </summary>
    Public Event ObjectEvent As VB6ObjectEventHandler

#End Region

#Region "Default interception and dispatching logic"

    ''' <summary>
    ''' A late-bound read by property name. The result is converted to T with CType. The name string
    ''' is the only link to the control, so a typo is found only at run time.
    ''' </summary>
    Private Function GetExtenderProperty(Of T)(propertyName As String) As T
        Return CType(VB6Helpers.Invoke(InnerControl, propertyName), T)
    End Function

    Private Sub SetExtenderProperty(propertyName As String, value As Object)
        VB6Helpers.Set(InnerControl, propertyName, value)
    End Sub

    ''' <summary>
    ''' ParamArray lets each method pass zero or more arguments as written. Move passes four,
    ''' SetFocus none.
    ''' </summary>
    Private Sub InvokeExtenderSub(methodName As String, ParamArray args As Object())
        VB6Helpers.Invoke(InnerControl, methodName, args)
    End Sub

    Private Function InvokeExtenderFunction(Of T)(methodName As String,
                                           ParamArray args As Object()) As T
        Return CType(VB6Helpers.Invoke(InnerControl, methodName, args), T)
    End Function


    ''' <summary>
    ''' Wraps the raw values in named parameters and raises ObjectEvent so handlers can read and
    ''' change them. Then it writes the values back into the same array. All handlers run before
    ''' this method returns.
    ''' </summary>
    Friend Sub RaiseTheEvent(interceptor As EventInterceptor, parameterValues As Object())
        Dim ev As VB6EventInfo = New VB6EventInfo(interceptor.EventName)

        ' parameterValues must hold at least ParameterNames.Length entries. Any extra entries are
        ' neither shown to handlers nor written back.
        For p As Integer = 0 To interceptor.ParameterNames.Length - 1

            Dim param As VB6EventParameter =
                New VB6EventParameter(interceptor.ParameterNames(p),
                    parameterValues(p))

            ev.EventParameters.Add(param)
        Next

        ' With no subscribers nothing runs, and the copy-back below writes the original values
        ' back unchanged.
        RaiseEvent ObjectEvent(ev)

        For p As Integer = 0 To interceptor.ParameterNames.Length - 1
            ' EventParameters is one-based, so item p + 1 holds the value from index p. For a
            ' (sender, e) event, index 0 comes from item 1 and index 1 from item 2.
            parameterValues(p) = ev.EventParameters(p + 1).Value
        Next
    End Sub

#End Region

    Public Shared Widening Operator CType(var As VB6Variant) As VB6VBControlExtender
        Return VB6Variant.ConvertToType(Of VB6VBControlExtender)(var)
    End Operator

    Public Shared Widening Operator CType(obj As VB6VBControlExtender) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6VBControlExtender)(obj)
    End Operator

    ''' <summary>
    ''' Receives an event of the inner control and forwards it
    ''' to the extender which owns it.
    ''' </summary>
    Public Class EventInterceptor

        Public ReadOnly Parent As VB6VBControlExtender
        Public ReadOnly EventName As String
        Public ReadOnly ParameterNames As String()
        Public ParameterValues As Object()

        Public Sub New(parent As VB6VBControlExtender, eventName As String, paramNames As String())
            Me.Parent = parent
            Me.EventName = eventName
            Me.ParameterNames = paramNames
        End Sub

        ''' <summary>
        ''' If the dispatcher passes an Object() here, it is this same array, so the handlers'
        ''' changes are visible to it afterwards. If it passes separate arguments, a new array is
        ''' built and the changes do not reach the dispatcher.
        ''' </summary>
        Public Sub DispatchEvent(ParamArray parameterValues As Object())
            Parent.RaiseTheEvent(Me, parameterValues)
        End Sub

    End Class

End Class
