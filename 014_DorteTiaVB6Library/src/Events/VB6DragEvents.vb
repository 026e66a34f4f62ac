' Four dispatcher classes carry the drag-over, give-feedback, set-data and start-drag events by
' packing their ByRef arguments into an object array and unpacking them again. Raise packs the
' caller's values, passes the array to VB6Utils.DispatchEvent, then copies elements back into the
' ByRef parameters. Dispatch unpacks the array into typed locals, invokes either the plain handler
' delegate or ArrayEventHandler, and writes selected locals back into the array so the holder of
' the array sees the handler's changes. EventHandler makes the same round trip through
' Interceptor.DispatchEvent. Within each class, Raise, Dispatch and EventHandler must all use the
' same element order.
Namespace Events

   Public Class VB6OLEDragOverEventDispatcher : Inherits VB6EventDispatcherBase

      Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef Data As VB6DataObject, ByRef effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single, ByRef state As Short)
         ' Positions 0 to 6 hold Data, effect, Button, Shift, X, Y and state, and Dispatch reads
         ' them by these same indices.
         Dim args As Object() = New Object() {Data, effect, Button, Shift, X, Y, state}
         VB6Utils.DispatchEvent(sender, eventName, args)
         ' All seven elements are read back, so any value left in the array after dispatch
         ' replaces the caller's variable.
         Data = CType(args(0), VB6DataObject) : effect = CType(args(1), Integer) : Button = CType(args(2), Short) : Shift = CType(args(3), Short) : X = CType(args(4), Single) : Y = CType(args(5), Single) : state = CType(args(6), Short)
      End Sub

      ' Delegate declaration for event handlers with array index.
      Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Data As VB6DataObject, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single, ByRef state As Short)

      ''' <summary>
      ''' A negative index selects the plain handler. For example, -1 invokes
      ''' VB6OLEDragOverEventHandler with seven arguments, while 2 invokes ArrayEventHandler with 2
      ''' prepended as the first argument.
      ''' </summary>
      Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
         Dim Data As VB6DataObject = CType(args(0), VB6DataObject)
         Dim Effect As Integer = CType(args(1), Integer)
         Dim Button As Short = CType(args(2), Short)
         Dim Shift As Short = CType(args(3), Short)
         Dim X As Single = CType(args(4), Single)
         Dim Y As Single = CType(args(5), Single)
         Dim state As Short = CType(args(6), Short)
         If index < 0 Then
            CType(handler, VB6OLEDragOverEventHandler).Invoke(Data, Effect, Button, Shift, X, Y, state)
         Else
            CType(handler, ArrayEventHandler).Invoke(index, Data, Effect, Button, Shift, X, Y, state)
         End If
         ' Only Effect and state are stored back into the array. Changes a handler makes to Data,
         ' Button, Shift, X or Y stay in these locals and do not reach the array.
         args(1) = Effect
         args(6) = state
      End Sub

      ''' <summary>
      ''' This is the instance counterpart of Raise. It sends the array through Interceptor instead
      ''' of VB6Utils and then copies all seven elements back into the parameters.
      ''' </summary>
      Sub EventHandler(ByRef Data As VB6DataObject, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single, ByRef state As Short)
         Dim args As Object() = New Object() {Data, Effect, Button, Shift, X, Y, state}
         Interceptor.DispatchEvent(args)
         Data = CType(args(0), VB6DataObject) : Effect = CType(args(1), Integer) : Button = CType(args(2), Short) : Shift = CType(args(3), Short) : X = CType(args(4), Single) : Y = CType(args(5), Single) : state = CType(args(6), Short)
      End Sub

   End Class

   Public Class VB6OLEGiveFeedbackEventDispatcher : Inherits VB6EventDispatcherBase

      Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef effect As Integer, ByRef defaultCursors As Boolean)
         ' Index 0 holds effect and index 1 holds defaultCursors, matching the order that Dispatch
         ' reads.
         Dim args As Object() = New Object() {effect, defaultCursors}
         VB6Utils.DispatchEvent(sender, eventName, args)
         effect = CType(args(0), Integer) : defaultCursors = CType(args(1), Boolean)
      End Sub

      ' Delegate declaration for event handlers with array index.
      Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Effect As Integer, ByRef DefaultCursors As Boolean)

      Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
         Dim Effect As Integer = CType(args(0), Integer)
         Dim DefaultCursors As Boolean = CType(args(1), Boolean)
         If index < 0 Then
            CType(handler, VB6OLEGiveFeedbackEventHandler).Invoke(Effect, DefaultCursors)
         Else
            CType(handler, ArrayEventHandler).Invoke(index, Effect, DefaultCursors)
         End If
         ' Both locals are written back because a handler may change either the effect or the
         ' cursor choice.
         args(0) = Effect
         args(1) = DefaultCursors
      End Sub

      Sub EventHandler(ByRef Effect As Integer, ByRef DefaultCursors As Boolean)
         Dim args As Object() = New Object() {Effect, DefaultCursors}
         Interceptor.DispatchEvent(args)
         Effect = CType(args(0), Integer) : DefaultCursors = CType(args(1), Boolean)
      End Sub

   End Class

   Public Class VB6OLESetDataEventDispatcher : Inherits VB6EventDispatcherBase

      Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef data As VB6DataObject, ByRef dataFormat As Short)
         ' Index 0 holds data and index 1 holds dataFormat.
         Dim args As Object() = New Object() {data, dataFormat}
         VB6Utils.DispatchEvent(sender, eventName, args)
         data = CType(args(0), VB6DataObject) : dataFormat = CType(args(1), Short)
      End Sub

      ' Delegate declaration for event handlers with array index.
      Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Data As VB6DataObject, ByRef DataFormat As Short)

      Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
         Dim Data As VB6DataObject = CType(args(0), VB6DataObject)
         Dim DataFormat As Short = CType(args(1), Short)
         If index < 0 Then
            CType(handler, VB6OLESetDataEventHandler).Invoke(Data, DataFormat)
         Else
            CType(handler, ArrayEventHandler).Invoke(index, Data, DataFormat)
         End If
         ' Only DataFormat returns to the array, so replacing Data inside a handler has no effect
         ' beyond this method.
         args(1) = DataFormat
      End Sub

      Sub EventHandler(ByRef Data As VB6DataObject, ByRef DataFormat As Short)
         Dim args As Object() = New Object() {Data, DataFormat}
         Interceptor.DispatchEvent(args)
         ' Both elements are read back, matching the reads in Raise.
         Data = CType(args(0), VB6DataObject) : DataFormat = CType(args(1), Short)
      End Sub

   End Class

   Public Class VB6OLEStartDragEventDispatcher : Inherits VB6EventDispatcherBase

      Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef data As VB6DataObject, ByRef AllowedEffects As Integer)
         Dim args As Object() = New Object() {data, AllowedEffects}
         VB6Utils.DispatchEvent(sender, eventName, args)
         ' Only AllowedEffects is taken from the array. The self-assignment leaves data at the
         ' value the caller passed in.
         data = data : AllowedEffects = CType(args(1), Integer)
      End Sub

      ' Delegate declaration for event handlers with array index.
      Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef Data As VB6DataObject, ByRef AllowedEffects As Integer)

      Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
         Dim Data As VB6DataObject = CType(args(0), VB6DataObject)
         Dim AllowedEffects As Integer = CType(args(1), Integer)
         If index < 0 Then
            CType(handler, VB6OLEStartDragEventHandler).Invoke(Data, AllowedEffects)
         Else
            CType(handler, ArrayEventHandler).Invoke(index, Data, AllowedEffects)
         End If
         ' AllowedEffects is the only value written back, which matches the single value that
         ' Raise and EventHandler read.
         args(1) = AllowedEffects
      End Sub

      Sub EventHandler(ByRef Data As VB6DataObject, ByRef AllowedEffects As Integer)
         Dim args As Object() = New Object() {Data, AllowedEffects}
         Interceptor.DispatchEvent(args)
         ' As in Raise, Data keeps the value it was passed in with and only AllowedEffects is
         ' refreshed from args(1).
         Data = Data : AllowedEffects = CType(args(1), Integer)
      End Sub

   End Class

End Namespace
