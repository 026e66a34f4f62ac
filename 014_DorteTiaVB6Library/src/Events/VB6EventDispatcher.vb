' Adapts VB6-style event signatures to .NET delegates, with one dispatcher class per argument
' shape. Each class has three entry points that share one array layout. The instance EventHandler
' and the shared Raise pack their arguments into an Object array in a fixed order and pass it to
' Interceptor.DispatchEvent or VB6Utils.DispatchEvent. Dispatch unpacks an array in that same
' order into typed locals, invokes the handler and, for ByRef parameters, writes the locals back.
' A negative index selects the plain handler type; a non-negative index selects the nested
' ArrayEventHandler, which also receives the index.
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events

Namespace Events

''' <summary>
''' no argument event dispatcher
''' </summary>
Public Class VB6EventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Handler shape for a member of a control array, with the member's index first. The index is
    ''' ByRef here, but Dispatch receives it ByVal, so a handler that changes it only changes
    ''' Dispatch's copy.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short)

    ''' <summary>
    ''' CType does not convert between delegate types that merely have matching signatures. The
    ''' handler must therefore have been created as exactly the type picked by the index test, or an
    ''' InvalidCastException is thrown. args is not read because this event has no arguments.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        If index < 0 Then
            CType(handler, VB6EventHandler).Invoke()
        Else
            CType(handler, ArrayEventHandler).Invoke(index)
        End If
    End Sub

    ''' <summary>
    ''' Forwards a no-argument event to Interceptor.DispatchEvent without building an array, since
    ''' there is nothing to read back.
    ''' </summary>
    Public Sub EventHandler()
        Interceptor.DispatchEvent()
    End Sub

    ''' <summary>
    ''' Fires the named event on sender through VB6Utils, without needing an instance of this
    ''' dispatcher.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String)
        VB6Utils.DispatchEvent(sender, eventName)
    End Sub

End Class

''' <summary>
''' provides support for events with one parameter passed by reference (VB6 keyword - byref).
''' variable will be always of type boolean
''' </summary>
Public Class VB6CancelEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Array form of the cancel event: after the index comes a ByRef Boolean, and whatever the
    ''' handler leaves in it flows back through args(0).
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cancel As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' The array element is a boxed copy that the handler cannot write into, so it is unboxed
        ' into a local that can be passed ByRef. The conversion from Object is implicit, so an
        ' element that cannot become a Boolean throws here.
        Dim cancel As Boolean = args(0)

        If index < 0 Then
            CType(handler, VB6CancelEventHandler).Invoke(cancel)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, cancel)
        End If

        ' Without this write-back the array would still hold the original boxed value. For
        ' example, if args(0) is False and the handler sets cancel to True, args(0) becomes True.
        args(0) = cancel
    End Sub

    ''' <summary>
    ''' Packs the ByRef flag into a fresh one-element array, then reads element 0 back after
    ''' DispatchEvent returns.
    ''' </summary>
    Public Sub EventHandler(ByRef cancel As Boolean)
        Dim args() As Object = { _
            cancel _
        }
        Interceptor.DispatchEvent(args)

        ' If nothing wrote to args(0) during dispatch, cancel keeps its incoming value.
        cancel = args(0)
    End Sub

    ''' <summary>
    ''' Uses the same pack, dispatch and copy-back sequence as EventHandler, but routes by sender
    ''' and event name through VB6Utils.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cancel As Boolean)
        Dim args() As Object = { _
            cancel _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        cancel = args(0)
    End Sub

End Class

''' <summary>
''' provides support for events with one parameter passed by reference (VB6 keyword - byref).
''' variable will be always of type short
''' </summary>
Public Class VB6ByrefShortEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef value As Short)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' The Object-to-Short conversion is checked: a boxed Integer outside -32768..32767, such
        ' as 40000, throws an OverflowException instead of wrapping.
        Dim value As Short = args(0)

        If index < 0 Then
            CType(handler, VB6ByrefShortEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If

        ' Returns the handler's change through the array; for example, args(0) = 5 and a handler
        ' that sets value = 7 leave args(0) = 7.
        args(0) = value
    End Sub

    ''' <summary>
    ''' Boxes the caller's Short into element 0 and copies element 0 back after the call.
    ''' </summary>
    Public Sub EventHandler(ByRef value As Short)
        Dim args() As Object = { _
            value _
        }
        Interceptor.DispatchEvent(args)

        value = args(0)
    End Sub

    ''' <summary>
    ''' The readback converts element 0 to Short again, so a value outside the Short range in the
    ''' array throws at this point.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As Short)
        Dim args() As Object = { _
            value _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        value = args(0)
    End Sub

End Class

''' <summary>
''' provides support for events with one parameter passed by reference (VB6 keyword - byref).
''' variable will be always of type integer
''' </summary>
Public Class VB6ByrefIntegerEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef value As Integer)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' Unboxes with the same checked conversion as the Short variant; a boxed Short widens to
        ' Integer without loss.
        Dim value As Integer = args(0)

        If index < 0 Then
            CType(handler, VB6ByrefIntegerEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If

        ' Written back so the caller's ByRef Integer sees the handler's change.
        args(0) = value
    End Sub

    ''' <summary>
    ''' The array holds a boxed copy, so the readback below is the only way a change reaches the
    ''' caller.
    ''' </summary>
    Public Sub EventHandler(ByRef value As Integer)
        Dim args() As Object = { _
            value _
        }
        Interceptor.DispatchEvent(args)

        value = args(0)
    End Sub

    ''' <summary>
    ''' Same sequence as EventHandler, routed by sender and event name.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As Integer)
        Dim args() As Object = { _
            value _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        value = args(0)
    End Sub

End Class

''' <summary>
''' single boolean variable event dispatcher
''' </summary>
Public Class VB6BooleanEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' The value here is ByVal, so a handler's change can never reach the caller; for that reason
    ''' Dispatch does not write back to args.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal value As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim value As Boolean = args(0)
        ' A negative index selects the plain VB6BooleanEventHandler; zero or above selects
        ' ArrayEventHandler.
        If index < 0 Then
            CType(handler, VB6BooleanEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If
    End Sub

    ''' <summary>
    ''' Passes the Boolean directly rather than packing an array, because nothing is read back.
    ''' </summary>
    Public Sub EventHandler(ByVal value As Boolean)
        Interceptor.DispatchEvent(value)
    End Sub

    ''' <summary>
    ''' Fire-and-forget counterpart of EventHandler, routed by sender and event name.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As Boolean)
        VB6Utils.DispatchEvent(sender, eventName, value)
    End Sub

End Class

''' <summary>
''' single short variable event dispatcher
''' </summary>
Public Class VB6ShortEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal value As Short)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' Checked conversion: a boxed Integer outside the Short range throws here before any
        ' handler runs.
        Dim value As Short = args(0)

        If index < 0 Then
            CType(handler, VB6ShortEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If
    End Sub

    ''' <summary>
    ''' The argument is ByVal, so no array is built and nothing is read back.
    ''' </summary>
    Public Sub EventHandler(ByVal value As Short)
        Interceptor.DispatchEvent(value)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As Short)
        VB6Utils.DispatchEvent(sender, eventName, value)
    End Sub

End Class

''' <summary>
''' single integer variable event dispatcher
''' </summary>
Public Class VB6IntegerEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal value As Integer)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' Element 0 must convert to Integer; an empty args array throws IndexOutOfRangeException
        ' here.
        Dim value As Integer = args(0)

        If index < 0 Then
            CType(handler, VB6IntegerEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the ByVal Integer unchanged.
    ''' </summary>
    Public Sub EventHandler(ByVal value As Integer)
        Interceptor.DispatchEvent(value)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As Integer)
        VB6Utils.DispatchEvent(sender, eventName, value)
    End Sub

End Class

''' <summary>
''' single string variable event dispatcher
''' </summary>
Public Class VB6StringEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' The parameter after the index is named name here, but Dispatch fills it by position from
    ''' args(0), so the name has no effect.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal name As String)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' A Nothing element stays Nothing; any other non-String element goes through the implicit
        ' Object-to-String conversion.
        Dim value As String = args(0)

        If index < 0 Then
            CType(handler, VB6StringEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If
    End Sub

    ''' <summary>
    ''' ByVal, so the string is passed through and nothing is copied back.
    ''' </summary>
    Public Sub EventHandler(ByVal name As String)
        Interceptor.DispatchEvent(name)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As String)
        VB6Utils.DispatchEvent(sender, eventName, value)
    End Sub

End Class

''' <summary>
''' provides support for events with one parameter passed by reference (VB6 keyword - byref).
''' variable will be always of type string
''' </summary>
Public Class VB6ByrefStringEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef value As String)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' The string is taken into a local so it can be passed ByRef, because the array slot
        ' cannot be passed ByRef.
        Dim value As String = args(0)

        If index < 0 Then
            CType(handler, VB6ByrefStringEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If

        ' Strings cannot be modified in place, so a handler's change is a new reference that
        ' exists only in the local until it is written back here.
        args(0) = value
    End Sub

    ''' <summary>
    ''' Wraps the string in a one-element array and reads element 0 back after DispatchEvent
    ''' returns.
    ''' </summary>
    Public Sub EventHandler(ByRef value As String)
        Dim args() As Object = { _
            value _
        }
        Interceptor.DispatchEvent(args)

        value = args(0)
    End Sub

    ''' <summary>
    ''' After the call, value holds whatever string ended up in args(0), which may be Nothing.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As String)
        Dim args() As Object = { _
            value _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        value = args(0)
    End Sub

End Class

''' <summary>
''' provides support for events with one parameter passed by reference (VB6 keyword - byref).
''' variable will be always of type boolean
''' </summary>
Public Class VB6ByrefBooleanEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef value As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' Has the same layout as the cancel dispatcher above: one Boolean in args(0), read and
        ' then written back.
        Dim value As Boolean = args(0)

        If index < 0 Then
            CType(handler, VB6ByrefBooleanEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If

        ' Without this write-back, the caller's ByRef Boolean would keep its old value.
        args(0) = value
    End Sub

    ''' <summary>
    ''' Element 0 is read back after the call.
    ''' </summary>
    Public Sub EventHandler(ByRef value As Boolean)
        Dim args() As Object = { _
            value _
        }
        Interceptor.DispatchEvent(args)

        value = args(0)
    End Sub

    ''' <summary>
    ''' Raise form with the same one-element layout.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As Boolean)
        Dim args() As Object = { _
            value _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        value = args(0)
    End Sub

End Class

Public Class VB6MouseEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' All four mouse arguments are ByRef after the index, and Dispatch writes each of them back.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)

    ''' <summary>
    ''' args must hold at least four elements in the order Button, Shift, X, Y; fewer elements cause
    ''' an IndexOutOfRangeException while unpacking.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim Button As Short = args(0)
        Dim Shift As Short = args(1)
        Dim X As Single = args(2)
        Dim Y As Single = args(3)

        If index < 0 Then
            CType(handler, VB6MouseEventHandler).Invoke(Button, Shift, X, Y)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Button, Shift, X, Y)
        End If

        ' Each value goes back to the slot it came from. For example, a handler that moves X from
        ' 12.5 to 0 leaves args(2) = 0.
        args(0) = Button
        args(1) = Shift
        args(2) = X
        args(3) = Y
    End Sub

    ''' <summary>
    ''' The array order must match the order Dispatch unpacks, because elements are matched only by
    ''' position.
    ''' </summary>
    Public Sub EventHandler(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        Dim args() As Object = { _
            Button, Shift, X, Y _
        }
        Interceptor.DispatchEvent(args)
        ' The readback uses the same positions as the array built above; swapping any pair would
        ' exchange the caller's values.
        Button = args(0)
        Shift = args(1)
        X = args(2)
        Y = args(3)
    End Sub

    ''' <summary>
    ''' Raise packs the same four-slot array, so it works with the same Dispatch.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
        Dim args() As Object = { _
            button, shift, x, y _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)
        button = args(0)
        shift = args(1)
        x = args(2)
        y = args(3)
    End Sub

End Class

Public Class VB6KeyPressEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef KeyAscii As Short)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' The single key value is unboxed as a Short; a boxed value outside the Short range throws
        ' here.
        Dim KeyAscii As Short = args(0)

        If index < 0 Then
            CType(handler, VB6KeyPressEventHandler).Invoke(KeyAscii)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, KeyAscii)
        End If

        ' For example, a handler that sets KeyAscii to 0 leaves args(0) = 0, and the caller's
        ' KeyAscii becomes 0 after the readback.
        args(0) = KeyAscii
    End Sub

    ''' <summary>
    ''' Packs the key value, dispatches it and copies element 0 back into the caller's ByRef
    ''' variable.
    ''' </summary>
    Public Sub EventHandler(ByRef KeyAscii As Short)
        Dim args() As Object = { _
            KeyAscii _
        }
        Interceptor.DispatchEvent(args)
        KeyAscii = args(0)
    End Sub

    ''' <summary>
    ''' Same one-element layout, fired by sender and event name.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef keyascii As Short)
        Dim args() As Object = { _
            keyascii _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)
        keyascii = args(0)
    End Sub

End Class

Public Class VB6KeyEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef keyCode As Short, ByRef shift As Short)

    ''' <summary>
    ''' Expects keyCode at position 0 and shift at position 1.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim keyCode As Short = args(0)
        Dim shift As Short = args(1)

        If index < 0 Then
            CType(handler, VB6KeyEventHandler).Invoke(keyCode, shift)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, keyCode, shift)
        End If

        ' Both values are written back, so a handler may change either one.
        args(0) = keyCode
        args(1) = shift
    End Sub

    ''' <summary>
    ''' Array order is KeyCode then Shift, matching the positions Dispatch reads.
    ''' </summary>
    Public Sub EventHandler(ByRef KeyCode As Short, ByRef Shift As Short)
        Dim args() As Object = { _
            KeyCode, Shift _
        }
        Interceptor.DispatchEvent(args)
        KeyCode = args(0)
        Shift = args(1)
    End Sub

    ''' <summary>
    ''' After the call, both ByRef arguments hold whatever dispatch left in the array.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef keyCode As Short, ByRef shift As Short)
        Dim args() As Object = { _
            keyCode, shift _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)
        keyCode = args(0)
        shift = args(1)
    End Sub

End Class

Public Class VB6DragDropEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Source As Control, ByRef X As Single, ByRef Y As Single)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' The element is converted to a Windows Forms Control: Nothing passes through, and an
        ' object that is not a Control throws here.
        Dim Source As Control = args(0)
        Dim X As Single = args(1)
        Dim Y As Single = args(2)

        If index < 0 Then
            CType(handler, VB6DragDropEventHandler).Invoke(Source, X, Y)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Source, X, Y)
        End If

        ' All three are written back, so even the Source reference can be replaced by a handler.
        args(0) = Source
        args(1) = X
        args(2) = Y
    End Sub

    ''' <summary>
    ''' Source, X and Y occupy positions 0 to 2, and the readback below uses the same positions.
    ''' </summary>
    Public Sub EventHandler(ByRef Source As Control, ByRef X As Single, ByRef Y As Single)
        Dim args() As Object = { _
            Source, X, Y _
        }
        Interceptor.DispatchEvent(args)

        Source = args(0)
        X = args(1)
        Y = args(2)
    End Sub

    ''' <summary>
    ''' Raise form with the same three-slot layout.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef Source As Control, ByRef X As Single, ByRef Y As Single)
        Dim args() As Object = { _
            Source, X, Y _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        Source = args(0)
        X = args(1)
        Y = args(2)
    End Sub

End Class

Public Class VB6DragOverEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Adds a ByRef state after the coordinates; the array form places the index first.
    ''' </summary>
    Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Source As Control, ByRef X As Single, ByRef Y As Single, ByRef state As Short)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim Source As Control = args(0)
        Dim X As Single = args(1)
        Dim Y As Single = args(2)
        ' State is the fourth element, so the array needs at least four entries.
        Dim State As Short = args(3)

        If index < 0 Then
            CType(handler, VB6DragOverEventHandler).Invoke(Source, X, Y, State)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Source, X, Y, State)
        End If

        ' All four locals are copied back to their original positions.
        args(0) = Source
        args(1) = X
        args(2) = Y
        args(3) = State
    End Sub

    ''' <summary>
    ''' Packs in the order Source, X, Y, state, which matches Dispatch.
    ''' </summary>
    Public Sub EventHandler(ByRef Source As Control, ByRef X As Single, ByRef Y As Single, ByRef state As Short)
        Dim args() As Object = { _
            Source, X, Y, state _
        }
        Interceptor.DispatchEvent(args)

        Source = args(0)
        X = args(1)
        Y = args(2)
        state = args(3)
    End Sub

    ''' <summary>
    ''' Raise form with the same four-slot layout and full copy-back.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef Source As Control, ByRef X As Single, ByRef Y As Single, ByRef state As Short)
        Dim args() As Object = { _
            Source, X, Y, state _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        Source = args(0)
        X = args(1)
        Y = args(2)
        state = args(3)
    End Sub

End Class

Public Class VB6OLECompleteDragEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef effect As Integer)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' The single effect value is unboxed as an Integer from position 0.
        Dim effect As Integer = args(0)

        If index < 0 Then
            CType(handler, VB6OLECompleteDragEventHandler).Invoke(effect)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, effect)
        End If

        ' Written back so the handler's effect value reaches the caller.
        args(0) = effect
    End Sub

    ''' <summary>
    ''' One-element array in, element 0 back out.
    ''' </summary>
    Public Sub EventHandler(ByRef effect As Integer)
        Dim args() As Object = { _
            effect _
        }
        Interceptor.DispatchEvent(args)

        effect = args(0)
    End Sub

    ''' <summary>
    ''' Same sequence, routed by sender and event name.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef effect As Integer)
        Dim args() As Object = { _
            effect _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        effect = args(0)
    End Sub

End Class

Public Class VB6OLEDragDropEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Six ByRef arguments follow the index: Data, Effect, Button, Shift, X and Y.
    ''' </summary>
    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Data As VB6DataObject, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)

    ''' <summary>
    ''' Expects six elements in the delegate's order; Data must convert to VB6DataObject or be
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim Data As VB6DataObject = args(0)
        Dim Effect As Integer = args(1)
        Dim Button As Short = args(2)
        Dim Shift As Short = args(3)
        Dim X As Single = args(4)
        Dim Y As Single = args(5)

        If index < 0 Then
            CType(handler, VB6OLEDragDropEventHandler).Invoke(Data, Effect, Button, Shift, X, Y)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Data, Effect, Button, Shift, X, Y)
        End If

        ' Only Effect goes back into the array. Changes a handler makes to Data, Button, Shift, X
        ' or Y stay in the locals, so the readback in EventHandler and Raise returns those slots
        ' as they were packed.
        args(1) = Effect
    End Sub

    ''' <summary>
    ''' Packs all six arguments and reads all six back, although Dispatch writes back only position
    ''' 1.
    ''' </summary>
    Public Sub EventHandler(ByRef Data As VB6DataObject, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        Dim args() As Object = { _
            Data, Effect, Button, Shift, X, Y _
        }
        Interceptor.DispatchEvent(args)

        Data = args(0)
        Effect = args(1)
        Button = args(2)
        Shift = args(3)
        X = args(4)
        Y = args(5)
    End Sub

    ''' <summary>
    ''' Raise copies back all six slots too; the same Dispatch behaviour decides which of them can
    ''' differ from the values passed in.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef Data As VB6DataObject, ByRef effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        Dim args() As Object = { _
            Data, effect, Button, Shift, X, Y _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)

        Data = args(0)
        effect = args(1)
        Button = args(2)
        Shift = args(3)
        X = args(4)
        Y = args(5)
    End Sub

End Class

End Namespace

''' <summary>
''' Declared after End Namespace, so this class and the next one are outside the Events namespace.
''' </summary>
Public Class VB6WinsockErrorEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Mixes ByVal and ByRef parameters; only Description and CancelDisplay are ByRef, and those
    ''' are the two slots Dispatch writes back.
    ''' </summary>
    Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal Number As Short, ByRef Description As String, ByVal Scode As Integer, ByVal Source As String, ByVal HelpFile As String, ByVal HelpContext As Integer, ByRef CancelDisplay As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' Expects seven elements in the order Number, Description, Scode, Source, HelpFile,
        ' HelpContext, CancelDisplay; Number goes through the checked Short conversion.
        Dim Number As Short = args(0)
        Dim Description As String = args(1)
        Dim Scode As Integer = args(2)
        Dim Source As String = args(3)
        Dim HelpFile As String = args(4)
        Dim HelpContext As Integer = args(5)
        Dim CancelDisplay As Boolean = args(6)
        If index < 0 Then
            CType(handler, VB6WinsockErrorEventHandler).Invoke(Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay)
        End If
        ' Only positions 1 and 6 are written back, matching the ByRef parameters of the delegate.
        args(1) = Description
        args(6) = CancelDisplay
    End Sub

    ''' <summary>
    ''' The ByVal values are packed only so Dispatch can read them; the readback touches only the
    ''' two ByRef slots.
    ''' </summary>
    Public Sub EventHandler(ByVal Number As Short, ByRef Description As String, ByVal Scode As Integer, ByVal Source As String, ByVal HelpFile As String, ByVal HelpContext As Integer, ByRef CancelDisplay As Boolean)
        Dim args() As Object = { _
            Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay _
        }
        Interceptor.DispatchEvent(args)
        Description = args(1)
        CancelDisplay = args(6)
    End Sub

    ''' <summary>
    ''' Raise form of the same seven-slot layout, with the same two slots copied back.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal Number As Short, ByRef Description As String, ByVal Scode As Integer, ByVal Source As String, ByVal HelpFile As String, ByVal HelpContext As Integer, ByRef CancelDisplay As Boolean)
        Dim args() As Object = { _
            Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay _
        }
        VB6Utils.DispatchEvent(sender, eventName, args)
        Description = args(1)
        CancelDisplay = args(6)
    End Sub

End Class

Public Class VB6WinsockSendProgressEventDispatcher
    Inherits VB6EventDispatcherBase

    ''' <summary>
    ''' Both counts are ByVal, so a handler cannot change what the caller sees.
    ''' </summary>
    Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal bytesSent As Integer, ByVal bytesRemaining As Integer)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' Two elements are required: bytesSent at position 0 and bytesRemaining at position 1.
        Dim bytesSent As Integer = args(0)
        Dim bytesRemaining As Integer = args(1)

        If index < 0 Then
            CType(handler, VB6WinsockSendProgressEventHandler).Invoke(bytesSent, bytesRemaining)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, bytesSent, bytesRemaining)
        End If
    End Sub

    ''' <summary>
    ''' Passes the two counts as separate arguments rather than as a built array, since neither is
    ''' read back.
    ''' </summary>
    Sub EventHandler(ByVal bytesSent As Integer, ByVal bytesRemaining As Integer)
        Interceptor.DispatchEvent(bytesSent, bytesRemaining)
    End Sub

    ''' <summary>
    ''' Fires the event by sender and name with the same two-value order that Dispatch reads.
    ''' </summary>
    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal bytesSent As Integer, ByVal bytesRemaining As Integer)
        VB6Utils.DispatchEvent(sender, eventName, bytesSent, bytesRemaining)
    End Sub

End Class
