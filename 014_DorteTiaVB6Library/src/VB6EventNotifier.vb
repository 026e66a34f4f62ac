Option Explicit On
Option Strict On

Imports System.ComponentModel

'-----------------------------------------------------------------------------
' VB6 event dispatch notification
'-----------------------------------------------------------------------------
Public Class VB6EventNotifier

    ''' <summary>
    ''' Whether event listeners are currently notified of events.
    ''' </summary>
    '''
    ''' <remarks>
    ''' Event notification is disabled by default.
    ''' </remarks>

    Private Shared NotificationIsEnabled As Boolean

    ''' <summary>
    ''' Whether event listeners are currently being notified
    ''' of events.
    ''' </summary>
    '''
    ''' <remarks>
    ''' Thread-static to avoid synchronization problems.
    ''' </remarks>

    <ThreadStatic()>
    Private Shared NotificationIsActive As Boolean

    ''' <summary>
    ''' Raised before a VB6 control event is dispatched.
    ''' </summary>
    '''
    ''' <remarks>
    ''' A listener can cancel the event by setting e.Cancel to true.
    ''' </remarks>

    Public Shared Event BeforeControlEvent As NotifyEventHandler

    ''' <summary>
    ''' Raised after a VB6 control event has been dispatched.
    ''' </summary>

    Public Shared Event AfterControlEvent As NotifyEventHandler

    ' ============================================================= '
    '  Flag interface
    ' ============================================================= '

    ''' <summary>
    ''' Enables notifications of VB6 control events.
    ''' </summary>

    Public Shared Sub Enable()
        ' This flag is shared across all threads, unlike the thread-static NotificationIsActive.
        NotificationIsEnabled = True
    End Sub

    ''' <summary>
    ''' Disables notifications of VB6 control events.
    ''' </summary>

    Public Shared Sub Disable()
        NotificationIsEnabled = False
    End Sub

    ''' <summary>
    ''' Determines whether the event notifier is enabled.
    ''' </summary>

    Public Shared ReadOnly Property IsEnabled As Boolean
        Get
            Return NotificationIsEnabled
        End Get
    End Property

    ' ============================================================= '
    ' Internal API for event notification
    ' ============================================================= '

    ''' <summary>
    ''' Notifies listeners before a control event is raised.
    ''' </summary>
    '''
    ''' <param name="source">The control that raised the event.</param>
    ''' <param name="eventName">The name of the event.</param>
    ''' <param name="eventArgs">The original event arguments.</param>
    '''
    ''' <returns>
    ''' True, if one of the registered event handlers cancels
    ''' the current event.
    ''' </returns>

    Friend Shared Function NotifyBeforeEvent(ByVal source As Object, ByVal eventName As String, _
                                       ByVal eventArgs() As Object) As Boolean

        If Not EventHasListeners(BeforeControlEventEvent) Then Return False

        ' Resetting to False is correct because this point is reached only when the flag was
        ' False. Nested calls return early in EventHasListeners.
        Try
            ' suspend event notification to avoid recursion
            NotificationIsActive = True

            ' The array is passed by reference, not copied, so listeners see and can change the
            ' caller's argument values.
            Dim args As New VB6NotifyEventArgs(source, eventName, eventArgs)
            RaiseEvent BeforeControlEvent(args)

            ' All listeners share one args instance, so this is the final Cancel value. A later
            ' listener can undo an earlier listener's cancel.
            Return args.Cancel
        Finally
            ' resume event notification
            NotificationIsActive = False
        End Try
    End Function

    ''' <summary>
    ''' Notifies listeners after a control event has been raised.
    ''' </summary>
    '''
    ''' <param name="source">The control that raised the event.</param>
    ''' <param name="eventName">The name of the event.</param>
    ''' <param name="eventArgs">The original event arguments.</param>

    Friend Shared Sub NotifyAfterEvent(ByVal source As Object, ByVal eventName As String, _
                                       ByVal eventArgs() As Object)

        If Not EventHasListeners(AfterControlEventEvent) Then Return

        Try
            ' suspend event notification to avoid recursion
            NotificationIsActive = True

            Dim args As New VB6NotifyEventArgs(source, eventName, eventArgs)
            RaiseEvent AfterControlEvent(args)

        Finally
            ' resume event notification
            NotificationIsActive = False
        End Try
    End Sub

    ''' <summary>
    ''' Determines whether there are any event handlers currently
    ''' registered for a particular event.
    ''' </summary>

    Private Shared Function EventHasListeners(ByVal deleg As [Delegate]) As Boolean

        ' While a notification is running on this thread, nested control events raised by
        ' listeners are not announced. Because the flag is thread-static, other threads are still
        ' notified.
        If NotificationIsActive Then Return False

        ' A declared event's backing field is Nothing when no handler is attached, so that is the
        ' real test here.
        Return (deleg IsNot Nothing) AndAlso _
               (deleg.GetInvocationList IsNot Nothing)
    End Function

End Class

''' <summary>
''' Provides data for a VB6 event notification.
''' </summary>
'''
''' <remarks>
''' The public methods of this class let a listener dispatch
''' the event again.
''' </remarks>

Public Class VB6NotifyEventArgs
    Inherits CancelEventArgs

    ''' <summary>
    ''' Initializes a new instance of <see cref="VB6NotifyEventArgs"/>.
    ''' </summary>

    Public Sub New(ByVal source As Object, ByVal eventName As String, _
                   ByVal eventArgs() As Object)
        MyBase.New()

        Me.Source = source
        Me.EventName = eventName
        ' Stores the caller's array itself, so changes to its elements are visible to the
        ' dispatcher.
        Me.Arguments = eventArgs
    End Sub

    ''' <summary>
    ''' The control that is currently raising the event.
    ''' </summary>

    Public Property Source As Object
        Get
            Return m_Source
        End Get
        Private Set(ByVal value As Object)
            m_Source = value
        End Set
    End Property
    Private m_Source As Object

    ''' <summary>
    ''' The name of the event that is currently being raised.
    ''' </summary>

    Public Property EventName As String
        Get
            Return m_EventName
        End Get
        Private Set(ByVal value As String)
            m_EventName = value
        End Set
    End Property
    Private m_EventName As String

    ''' <summary>
    ''' The arguments that are being passed to the event handlers.
    ''' </summary>

    Public Property Arguments As Object()
        Get
            Return m_Arguments
        End Get
        Private Set(ByVal value As Object())
            m_Arguments = value
        End Set
    End Property
    Private m_Arguments() As Object

    ''' <summary>
    ''' Dispatches the event to its source control.
    ''' </summary>

    Public Sub DispatchEvent(ByVal cancel As Boolean)

        ' DirectCast throws InvalidCastException if Source does not implement IVB6Control.
        DispatchEvent(DirectCast(Source, IVB6Control), EventName, Arguments)
        Me.Cancel = cancel
    End Sub

    ''' <summary>
    ''' Dispatches an control event.
    ''' </summary>
    '''
    ''' <param name="ctrl">The control source of the event.</param>
    ''' <param name="eventName">The name of the event.</param>
    ''' <param name="arguments">The event arguments, if any.</param>

    Public Sub DispatchEvent(ByVal ctrl As IVB6Control, ByVal eventName As String, _
                             ByVal ParamArray arguments() As Object)

        ' Throws InvalidCastException if ctrl does not also implement IVB6Component.
        VB6Utils.DispatchEvent(DirectCast(ctrl, IVB6Component), eventName, arguments)
    End Sub

End Class

'-----------------------------------------------------------------------------
' Class for control event dispatching
'-----------------------------------------------------------------------------
<System.Runtime.InteropServices.ComVisible(True)>
Public Class VB6OcxEventDispatcher

    Private m_Component As IVB6Component

    Public Sub New(ByVal component As IVB6Component)
        m_Component = component
    End Sub

    ''' <summary>
    ''' COM creation requires a public parameterless constructor. An instance made this way has
    ''' m_Component set to Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub DispatchEvent0(ByVal eventName As String)

        ' Uses an empty array rather than Nothing, so the event is dispatched with zero arguments.
        Dim args() As Object = {}
        VB6Utils.DispatchEvent(m_Component, eventName, args)
    End Sub

    Public Sub DispatchEvent(ByVal eventName As String, ByVal value As Object)

        Dim args() As Object = {value}
        VB6Utils.DispatchEvent(m_Component, eventName, args)
    End Sub

    Public Sub DispatchEvent2(ByVal eventName As String, ByVal value As Object,
                                                         ByVal value2 As Object)

        Dim args() As Object = {value, value2}
        VB6Utils.DispatchEvent(m_Component, eventName, args)
    End Sub

    Public Sub DispatchErrorEvent(ByVal eventName As String,
                                  ByVal number As Short,
                                  ByRef description As String,
                                  ByVal scode As Integer,
                                  ByVal source As String,
                                  ByVal helpFile As String,
                                  ByVal helpContext As Integer,
                                  ByRef cancelDisplay As Boolean)

        ' The order follows the parameter list. Description is at index 1 and cancelDisplay at
        ' index 6, which the lines below rely on.
        Dim args() As Object = {number, description, scode, source, helpFile,
                                helpContext, cancelDisplay}
        VB6Utils.DispatchEvent(m_Component, eventName, args)

        ' Copies slots 1 and 6 back so that changes made to the array during dispatch reach the
        ' caller's ByRef parameters. These indexes must match the order in which the array is
        ' built above.
        description = CStr(args(1))
        cancelDisplay = CBool(args(6))
    End Sub

End Class
