' Stand-in for FTDI's FTD2XX_NET driver wrapper (FTD2XX_NET.dll over ftd2xx.dll), which cannot be had
' here. Only the members that 005 usbLockServ and 019 LockServ call.
'
' Setting: the environment variable FTD2XX_DEVICES lists the adapters this machine "has", separated
' by ";", each as  ID:port[:serial[:description]]  with ID in hex (e.g. 1C411004) and port a serial
' port or pseudo-terminal of this machine (e.g. /dev/pts/5, or COM3 on Windows). GetCOMPort hands
' back that port, and Read/Write/GetRxBytesAvailable/SetEventNotification work on it through
' System.IO.Ports.SerialPort. Unset, the device list is empty. Mono's SerialPort opens a
' pseudo-terminal only with ptyfix/libptytiocm.so loaded (LD_PRELOAD); see ptyfix/ptytiocm.c.
'   FTD2XX_DEVICES=1C411004:/dev/pts/5:FT12AB:USB lock
Public Class FTDI

    Public Enum FT_STATUS
        FT_OK = 0
        FT_INVALID_HANDLE
        FT_DEVICE_NOT_FOUND
        FT_DEVICE_NOT_OPENED
        FT_IO_ERROR
        FT_INSUFFICIENT_RESOURCES
    End Enum

    Public Enum FT_DEVICE
        FT_DEVICE_UNKNOWN = 3
    End Enum

    Public Class FT_EVENTS
        Public Const FT_EVENT_RXCHAR As UInteger = 1
    End Class

    Public Class FT_DEVICE_INFO_NODE
        Public Flags As UInteger
        Public Type As FT_DEVICE
        Public ID As UInteger
        Public LocId As UInteger
        Public SerialNumber As String
        Public Description As String
        Public ftHandle As IntPtr
        Friend Port As String
    End Class

    Private opened As FT_DEVICE_INFO_NODE
    Private port As SerialPort
    Private rxEvent As EventWaitHandle

    ''' <summary>Reads FTD2XX_DEVICES; LocId is the entry's position from 1.</summary>
    Private Shared Function devices() As List(Of FT_DEVICE_INFO_NODE)
        Dim list As New List(Of FT_DEVICE_INFO_NODE)
        Dim setting As String = Environment.GetEnvironmentVariable("FTD2XX_DEVICES")
        If String.IsNullOrEmpty(setting) Then Return list
        For Each entry As String In setting.Split(";"c)
            Dim f() As String = entry.Split(":"c)
            If f.Length < 2 Then Continue For
            Dim n As New FT_DEVICE_INFO_NODE
            n.ID = Convert.ToUInt32(f(0), 16)
            n.Port = f(1)
            n.LocId = CUInt(list.Count + 1)
            n.SerialNumber = If(f.Length > 2, f(2), "")
            n.Description = If(f.Length > 3, f(3), "")
            n.Type = FT_DEVICE.FT_DEVICE_UNKNOWN
            list.Add(n)
        Next
        Return list
    End Function

    Public Function GetNumberOfDevices(ByRef devcount As UInteger) As FT_STATUS
        devcount = CUInt(devices().Count)
        Return FT_STATUS.FT_OK
    End Function

    Public Function GetDeviceList(devicelist() As FT_DEVICE_INFO_NODE) As FT_STATUS
        Dim list = devices()
        If devicelist.Length < list.Count Then Return FT_STATUS.FT_INSUFFICIENT_RESOURCES
        For i = 0 To list.Count - 1
            devicelist(i) = list(i)
        Next
        Return FT_STATUS.FT_OK
    End Function

    ''' <summary>Opens the adapter's port, so a missing or busy port fails here as a pulled device would.</summary>
    Public Function OpenByLocation(location As UInteger) As FT_STATUS
        Close()
        Dim node = devices().Find(Function(d) d.LocId = location)
        If node Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_FOUND
        Try
            port = New SerialPort(node.Port)
            port.Open()
        Catch ex As Exception
            port = Nothing
            Return FT_STATUS.FT_DEVICE_NOT_OPENED
        End Try
        opened = node
        Return FT_STATUS.FT_OK
    End Function

    Public Function GetCOMPort(ByRef ComPortName As String) As FT_STATUS
        ComPortName = ""
        If opened Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        ComPortName = opened.Port
        Return FT_STATUS.FT_OK
    End Function

    Public Function Close() As FT_STATUS
        If port Is Nothing Then Return FT_STATUS.FT_OK
        RemoveHandler port.DataReceived, AddressOf dataReceived
        port.Close()
        port = Nothing
        opened = Nothing
        Return FT_STATUS.FT_OK
    End Function

    Public Function SetEventNotification(eventmask As UInteger, eventhandle As EventWaitHandle) As FT_STATUS
        If port Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        rxEvent = If((eventmask And FT_EVENTS.FT_EVENT_RXCHAR) <> 0, eventhandle, Nothing)
        RemoveHandler port.DataReceived, AddressOf dataReceived
        AddHandler port.DataReceived, AddressOf dataReceived
        Return FT_STATUS.FT_OK
    End Function

    Private Sub dataReceived(sender As Object, e As SerialDataReceivedEventArgs)
        Dim ev = rxEvent
        If ev IsNot Nothing Then ev.Set()
    End Sub

    Public Function GetRxBytesAvailable(ByRef RxQueue As UInteger) As FT_STATUS
        RxQueue = 0
        If port Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        RxQueue = CUInt(port.BytesToRead)
        Return FT_STATUS.FT_OK
    End Function

    Public Function Read(dataBuffer() As Byte, numBytesToRead As UInteger, ByRef numBytesRead As UInteger) As FT_STATUS
        numBytesRead = 0
        If port Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Try
            numBytesRead = CUInt(port.Read(dataBuffer, 0, CInt(Math.Min(numBytesToRead, CUInt(dataBuffer.Length)))))
        Catch ex As TimeoutException
        Catch ex As IO.IOException
            Return FT_STATUS.FT_IO_ERROR
        End Try
        Return FT_STATUS.FT_OK
    End Function

    Public Function Write(dataBuffer() As Byte, numBytesToWrite As Integer, ByRef numBytesWritten As UInteger) As FT_STATUS
        numBytesWritten = 0
        If port Is Nothing Then Return FT_STATUS.FT_DEVICE_NOT_OPENED
        Try
            port.Write(dataBuffer, 0, numBytesToWrite)
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is TimeoutException
            Return FT_STATUS.FT_IO_ERROR
        End Try
        numBytesWritten = CUInt(numBytesToWrite)
        Return FT_STATUS.FT_OK
    End Function
End Class
