''' <summary>
''' Turns a call with up to four arguments into a MethodInvoker that takes no arguments, or, through
''' ActionOf, into a one-argument delegate whose first argument is supplied later. Each NewInv
''' overload builds a private Invoker that stores the delegate and the arguments in read-only fields
''' and returns its execDelegate, which is bound to that Invoker's execProc. When the returned
''' delegate runs, execProc forwards the stored arguments to the wrapped delegate. The Invoker
''' object can be reached only through the returned delegate, so it lives as long as that delegate
''' does.
''' </summary>
Module paramInvoke
    ''' <summary>
    ''' These generic Action delegates are declared inside the module, so the code writes them as
    ''' paramInvoke.Action to keep them apart from the framework's System.Action.
    ''' </summary>
    Public Delegate Sub Action(Of T)(ByVal Param1 As T)

    Public Delegate Sub Action(Of T, U)(ByVal Param1 As T, ByVal Param2 As U)

    Public Delegate Sub Action(Of T, U, V)(ByVal Param1 As T, ByVal Param2 As U, ByVal param3 As V)

    Public Delegate Sub Action(Of T, U, V, W)(ByVal Param1 As T, ByVal param2 As U, ByVal param3 As V, ByVal param4 As W)


    ''' <summary>
    ''' Holds one argument and the delegate to call with it. The two-, three- and four-argument
    ''' Invoker classes below follow the same pattern with more fields.
    ''' </summary>
    Private Class Invoker(Of T)
        Private ReadOnly Param1 As T
        Private ReadOnly Act As Action(Of T)

        ''' <summary>
        ''' A MethodInvoker takes no arguments, so code that expects one can still run Act with
        ''' Param1 through it. This field is the only public way out of the class.
        ''' </summary>
        Public ReadOnly execDelegate As MethodInvoker

        Public Sub New(ByVal act As Action(Of T),
                       ByVal param1 As T)
            ' Binding here captures Me, not the field values. execProc reads Param1 and Act only
            ' when the delegate is invoked, and by then the constructor has finished setting them.
            execDelegate = New MethodInvoker(AddressOf execProc)
            Me.Param1 = param1
            Me.Act = act
        End Sub
        Private Sub execProc()
            Act.Invoke(Param1)
        End Sub
    End Class

    Private Class Invoker(Of T, U)
        Private ReadOnly Param1 As T
        Private ReadOnly Param2 As U
        Private ReadOnly Act As Action(Of T, U)
        Public ReadOnly execDelegate As MethodInvoker

        Public Sub New(ByVal act As Action(Of T, U), ByVal param1 As T, ByVal param2 As U)
            execDelegate = New MethodInvoker(AddressOf execProc)
            Me.Param1 = param1
            Me.Param2 = param2
            Me.Act = act
        End Sub
        Private Sub execProc()
            Act.Invoke(Param1, Param2)
        End Sub
    End Class
    Private Class Invoker(Of T, U, V)
        Private ReadOnly Param1 As T
        Private ReadOnly Param2 As U
        Private ReadOnly Param3 As V
        Private ReadOnly Act As Action(Of T, U, V)
        Public ReadOnly execDelegate As MethodInvoker

        Public Sub New(ByVal act As Action(Of T, U, V), ByVal param1 As T, ByVal param2 As U, param3 As V)
            execDelegate = New MethodInvoker(AddressOf execProc)
            Me.Param1 = param1
            Me.Param2 = param2
            Me.Param3 = param3
            Me.Act = act
        End Sub
        Private Sub execProc()
            Act.Invoke(Param1, Param2, Param3)
        End Sub
    End Class

    Private Class Invoker(Of T, U, V, W)
        Private ReadOnly Param1 As T
        Private ReadOnly Param2 As U
        Private ReadOnly Param3 As V
        Private ReadOnly Param4 As W
        Private ReadOnly Act As Action(Of T, U, V, W)
        Public ReadOnly execDelegate As MethodInvoker

        Public Sub New(ByVal act As Action(Of T, U, V, W), ByVal param1 As T, ByVal param2 As U, ByVal param3 As V, param4 As W)
            execDelegate = New MethodInvoker(AddressOf execProc)
            Me.Param1 = param1
            Me.Param2 = param2
            Me.Param3 = param3
            Me.Param4 = param4
            Me.Act = act
        End Sub
        Private Sub execProc()
            Act.Invoke(Param1, Param2, Param3, Param4)
        End Sub
    End Class

    ''' <summary>
    ''' Arguments are fixed when NewInv is called. After d = NewInv(act, 5), invoking d() calls
    ''' act(5) even if the caller's variable later holds a different value. Each call creates a new
    ''' Invoker, so two calls with equal arguments give two distinct delegates.
    ''' </summary>
    Function NewInv(Of T)(ByVal act As paramInvoke.Action(Of T),
                          ByVal param1 As T) As MethodInvoker
        NewInv = New paramInvoke.Invoker(Of T)(act, param1).execDelegate
    End Function
    Function NewInv(Of T, U)(ByVal act As paramInvoke.Action(Of T, U),
                          ByVal param1 As T, ByVal param2 As U) As MethodInvoker
        NewInv = New paramInvoke.Invoker(Of T, U)(act, param1, param2).execDelegate
    End Function
    Function NewInv(Of T, U, V)(ByVal act As paramInvoke.Action(Of T, U, V),
                                ByVal param1 As T, ByVal param2 As U, ByVal param3 As V) As MethodInvoker
        NewInv = New paramInvoke.Invoker(Of T, U, V)(act, param1, param2, param3).execDelegate
    End Function
    Function NewInv(Of T, U, V, W)(ByVal act As paramInvoke.Action(Of T, U, V, W),
                                 ByVal param1 As T, ByVal param2 As U, ByVal param3 As V, ByVal param4 As W) As MethodInvoker
        NewInv = New paramInvoke.Invoker(Of T, U, V, W)(act, param1, param2, param3, param4).execDelegate
    End Function
End Module

''' <summary>
''' Fixes the extra arguments up front and leaves the TT argument, called the actor, to be supplied
''' each time the returned delegate runs.
''' </summary>
Friend Class ActionOf(Of TT)
    ''' <summary>
    ''' Every XAction takes the actor first and then one to four further arguments. That first
    ''' position is the one the returned paramInvoke.Action(Of TT) fills in.
    ''' </summary>
    Delegate Sub XAction(Of T)(ByVal Actor As TT, ByVal Param1 As T)

    Delegate Sub XAction(Of T, U)(ByVal actor As TT, ByVal Param1 As T, ByVal Param2 As U)

    Delegate Sub XAction(Of T, U, V)(ByVal Actor As TT, ByVal Param1 As T, ByVal Param2 As U, ByVal param3 As V)

    Delegate Sub XAction(Of T, U, V, W)(ByVal actor As TT, ByVal Param1 As T, ByVal param2 As U, ByVal param3 As V, ByVal param4 As W)


    Private Class Invoker(Of T)
        Private ReadOnly Param1 As T
        Private ReadOnly Act As XAction(Of T)

        ''' <summary>
        ''' Unlike the module's Invoker, this delegate takes one TT argument, so the same
        ''' execDelegate can be invoked many times with different actors while Param1 stays fixed.
        ''' </summary>
        Public ReadOnly execDelegate As paramInvoke.Action(Of TT)

        Public Sub New(ByVal act As XAction(Of T),
                       ByVal param1 As T)
            execDelegate = New paramInvoke.Action(Of TT)(AddressOf execProc)
            Me.Param1 = param1
            Me.Act = act
        End Sub
        ''' <summary>
        ''' Passes the actor given at invoke time ahead of the stored argument.
        ''' </summary>
        Private Sub execProc(ByVal Actor As TT)
            Act.Invoke(Actor, Param1)
        End Sub
    End Class

    Private Class Invoker(Of T, U)
        Private ReadOnly Param1 As T
        Private ReadOnly Param2 As U
        Private ReadOnly Act As XAction(Of T, U)
        Public ReadOnly execDelegate As paramInvoke.Action(Of TT)

        Public Sub New(ByVal act As XAction(Of T, U), ByVal param1 As T, ByVal param2 As U)
            execDelegate = New paramInvoke.Action(Of TT)(AddressOf execProc)
            Me.Param1 = param1
            Me.Param2 = param2
            Me.Act = act
        End Sub
        Private Sub execProc(ByVal Actor As TT)
            Act.Invoke(Actor, Param1, Param2)
        End Sub
    End Class
    Private Class Invoker(Of T, U, V)
        Private ReadOnly Param1 As T
        Private ReadOnly Param2 As U
        Private ReadOnly Param3 As V
        Private ReadOnly Act As XAction(Of T, U, V)
        Public ReadOnly execDelegate As paramInvoke.Action(Of TT)

        Public Sub New(ByVal act As XAction(Of T, U, V), ByVal param1 As T, ByVal param2 As U, param3 As V)
            execDelegate = New paramInvoke.Action(Of TT)(AddressOf execProc)
            Me.Param1 = param1
            Me.Param2 = param2
            Me.Param3 = param3
            Me.Act = act
        End Sub
        Private Sub execProc(ByVal Actor As TT)
            Act.Invoke(Actor, Param1, Param2, Param3)
        End Sub
    End Class

    Private Class Invoker(Of T, U, V, W)
        Private ReadOnly Param1 As T
        Private ReadOnly Param2 As U
        Private ReadOnly Param3 As V
        Private ReadOnly Param4 As W
        Private ReadOnly Act As XAction(Of T, U, V, W)
        Public ReadOnly execDelegate As paramInvoke.Action(Of TT)

        Public Sub New(ByVal act As XAction(Of T, U, V, W), ByVal param1 As T, ByVal param2 As U, ByVal param3 As V, param4 As W)
            execDelegate = New paramInvoke.Action(Of TT)(AddressOf execProc)
            Me.Param1 = param1
            Me.Param2 = param2
            Me.Param3 = param3
            Me.Param4 = param4
            Me.Act = act
        End Sub
        Private Sub execProc(ByVal Actor As TT)
            Act.Invoke(Actor, Param1, Param2, Param3, Param4)
        End Sub
    End Class

    ''' <summary>
    ''' With d = ActionOf(Of Integer).NewInv(Of String)(act, "x"), calling d(3) runs act(3, "x") and
    ''' d(7) runs act(7, "x"). The string is stored once, while the Integer can change on every
    ''' call.
    ''' </summary>
    Shared Function NewInv(Of T)(ByVal act As XAction(Of T),
                                 ByVal param1 As T) As paramInvoke.Action(Of TT)
        Return New Invoker(Of T)(act, param1).execDelegate
    End Function

    Shared Function NewInv(Of T, U)(ByVal act As XAction(Of T, U),
                                    ByVal param1 As T,
                                    ByVal param2 As U) As paramInvoke.Action(Of TT)
        Return New Invoker(Of T, U)(act, param1, param2).execDelegate
    End Function

    Shared Function NewInv(Of T, U, V)(ByVal Act As XAction(Of T, U, V),
                                       ByVal param1 As T,
                                       ByVal param2 As U,
                                       ByVal param3 As V) As paramInvoke.Action(Of TT)
        Return New Invoker(Of T, U, V)(Act, param1, param2, param3).execDelegate
    End Function

    Shared Function NewInv(Of T, U, V, W)(ByVal Act As XAction(Of T, U, V, W),
                                       ByVal param1 As T,
                                       ByVal param2 As U,
                                       ByVal param3 As V,
                                       ByVal param4 As W) As paramInvoke.Action(Of TT)
        ' As in the other overloads, the stored arguments reach Act in the order given here, after
        ' the actor.
        Return New Invoker(Of T, U, V, W)(Act, param1, param2, param3, param4).execDelegate
    End Function
End Class
