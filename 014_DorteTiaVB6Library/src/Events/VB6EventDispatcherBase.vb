' Defines an abstract dispatcher that subclasses implement to call an event handler delegate with
' an index and arguments. It also builds handlers of a nested delegate type found by reflection,
' and stores an interceptor that callers set and read.
Namespace Events
    ''' <summary>
    ''' The base class for VB6 event dispatchers
    ''' </summary>
    Public MustInherit Class VB6EventDispatcherBase

        ''' <summary>
        ''' Dispatches an event
        ''' </summary>
        Public MustOverride Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)

        Public Function GetControlArrayHandler(ByVal target As Object, ByVal methodInfo As System.Reflection.MethodInfo) As System.Delegate
            ' The nested type is looked up by exact name on the runtime subclass, so each concrete
            ' dispatcher must declare a nested delegate named ArrayEventHandler.
            Dim arrayEventHandlerType As System.Type = Me.GetType.GetNestedType("ArrayEventHandler")
            ' Passing False for throwOnBindFailure makes a signature mismatch return Nothing
            ' instead of throwing.
            Return System.Delegate.CreateDelegate(arrayEventHandlerType, target, methodInfo, False)
        End Function

        Private m_Interceptor As VB6VBControlExtender.EventInterceptor
        Public Property Interceptor() As VB6VBControlExtender.EventInterceptor
            Get
                Return Me.m_Interceptor
            End Get
            Set(ByVal value As VB6VBControlExtender.EventInterceptor)
                Me.m_Interceptor = value
            End Set
        End Property

    End Class

End Namespace
