' Adapts device events and setting-change events between typed handler signatures and an untyped
' positional argument array. In each of the three classes, Dispatch unpacks the array and invokes
' either the non-array handler or its ArrayEventHandler, which also receives the index.
' EventHandler forwards an incoming event to Interceptor, and the shared Raise forwards it to
' VB6Utils.DispatchEvent with the sender and event name. The cancel dispatcher carries its ByRef
' flag through slot 4 of the array, so a handler's choice reaches the caller.
Namespace Events

Partial Public Class VB6DeviceOtherEventDispatcher
   Inherits VB6EventDispatcherBase

   Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal deviceType As Int32, ByVal eventName As String, ByVal dataPointer As Int32)

   ''' <summary>
   ''' Expects args in the order device type, event name, data pointer. CInt or CStr throws if a
   ''' slot can't be converted.
   ''' </summary>
   Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
      Dim deviceType As Int32 = CInt(args(0))
      Dim deviceEventName As String = CStr(args(1))
      Dim dataPointer As Int32 = CInt(args(2))
      ' A negative index selects the non-array handler type. An index of 0 or more selects
      ' ArrayEventHandler, which is passed the index as well.
      If index < 0 Then
         CType(handler, VB6DeviceOtherEventHandler).Invoke(deviceType, deviceEventName, dataPointer)
      Else
         CType(handler, ArrayEventHandler).Invoke(index, deviceType, deviceEventName, dataPointer)
      End If
   End Sub

   Public Sub EventHandler(ByVal deviceType As Int32, ByVal eventName As String, ByVal dataPointer As Int32)
      Interceptor.DispatchEvent(deviceType, eventName, dataPointer)
   End Sub

   Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal deviceType As Int32, ByVal deviceEventName As String, ByVal dataPointer As Int32)
      VB6Utils.DispatchEvent(sender, eventName, deviceType, deviceEventName, dataPointer)
   End Sub

End Class

Partial Public Class VB6DeviceCancelEventDispatcher
   Inherits VB6EventDispatcherBase

   Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32, ByRef cancel As Boolean)

   ''' <summary>
   ''' Expects five slots in args. Slot 4 is the cancel flag, which is read in here and written back
   ''' out.
   ''' </summary>
   Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
      Dim deviceType As Int32 = CInt(args(0))
      Dim deviceID As Int32 = CInt(args(1))
      Dim deviceName As String = CStr(args(2))
      Dim deviceData As Int32 = CInt(args(3))
      Dim cancel As Boolean = CBool(args(4))
      If index < 0 Then
         CType(handler, VB6DeviceCancelEventHandler).Invoke(deviceType, deviceID, deviceName, deviceData, cancel)
      Else
         CType(handler, ArrayEventHandler).Invoke(index, deviceType, deviceID, deviceName, deviceData, cancel)
      End If
      ' Storing cancel back into slot 4 lets whoever built the array see a handler setting it.
      ' Without this line, the change stays in the local variable.
      args(4) = cancel
   End Sub

   Public Sub EventHandler(ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32, ByRef cancel As Boolean)
      ' Boxing cancel into slot 4 and reading it back after DispatchEvent is how the ByRef flag
      ' survives the untyped call.
      Dim args() As Object = New Object() {deviceType, deviceID, deviceName, deviceData, cancel}
      Interceptor.DispatchEvent(args)
      cancel = CBool(args(4))
   End Sub

   Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32, ByRef cancel As Boolean)
      ' Raise uses the same slot-4 round trip, so cancel reflects the value that is left in args
      ' after dispatch.
      Dim args() As Object = New Object() {deviceType, deviceID, deviceName, deviceData, cancel}
      VB6Utils.DispatchEvent(sender, eventName, args)
      cancel = CBool(args(4))
   End Sub

End Class

Partial Public Class VB6SettingChangedEventDispatcher
   Inherits VB6EventDispatcherBase

   Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal item As Int16)

   Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
      ' CShort throws if args(0) lies outside the Int16 range, for example 40000.
      Dim item As Int16 = CShort(args(0))
      If index < 0 Then
         CType(handler, VB6SettingChangedEventHandler).Invoke(item)
      Else
         CType(handler, ArrayEventHandler).Invoke(index, item)
      End If
   End Sub

   Public Sub EventHandler(ByVal item As Int16)
      Interceptor.DispatchEvent(item)
   End Sub

   Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal item As Int16)
      VB6Utils.DispatchEvent(sender, eventName, item)
   End Sub

End Class

End Namespace
