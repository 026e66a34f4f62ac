' Stand-in for the Windows HID classes Hid, FileIO and DeviceManagement (hid.dll, setupapi.dll and
' kernel32 CreateFile) that 017 UsbLsMonLite calls. Only the members it calls.
'
' Devices come from two places:
'  - HidSharp, where a HID device is present (on Linux its /dev/hidrawN path, read and written as a
'    file);
'  - the environment variable HID_DEVICES, for tries without the device: entries separated by ";",
'    each  path,VID,PID[,inputReportLength,outputReportLength]  with VID/PID in hex, the path a
'    pseudo-terminal (or other file) of this machine standing for the device, e.g.
'      HID_DEVICES=/dev/pts/4,1C41,2001
'    Report lengths count the leading report ID byte as on Windows; they default to 64 and 63.
'    Reports cross it as raw bytes: each input report is written to the other end of the
'    pseudo-terminal as inputReportLength bytes, each output report comes out as outputReportLength.
Public Class HidDeviceEntry
    Public Path As String
    Public VendorID As Integer
    Public ProductID As Integer
    Public Version As Integer
    Public InputLength As Integer
    Public OutputLength As Integer
End Class

Public Class MyDeviceManagement
    ''' <summary>All HID devices known here, setting entries first.</summary>
    Friend Shared Function Devices() As List(Of HidDeviceEntry)
        Dim list As New List(Of HidDeviceEntry)
        Dim setting = Environment.GetEnvironmentVariable("HID_DEVICES")
        If Not String.IsNullOrEmpty(setting) Then
            For Each entry In setting.Split(";"c)
                Dim f = entry.Split(","c)
                If f.Length < 3 Then Continue For
                list.Add(New HidDeviceEntry With {.Path = f(0), .VendorID = Convert.ToInt32(f(1), 16),
                    .ProductID = Convert.ToInt32(f(2), 16),
                    .InputLength = If(f.Length > 3, CInt(f(3)), 64), .OutputLength = If(f.Length > 4, CInt(f(4)), 63)})
            Next
        End If
        Try
            For Each d In HidSharp.DeviceList.Local.GetHidDevices()
                list.Add(New HidDeviceEntry With {.Path = d.DevicePath, .VendorID = d.VendorID, .ProductID = d.ProductID,
                    .Version = d.ReleaseNumberBcd, .InputLength = d.GetMaxInputReportLength(), .OutputLength = d.GetMaxOutputReportLength()})
            Next
        Catch ex As Exception
            ' No HID support on this machine (no hidraw/udev): only the setting's devices.
        End Try
        Return list
    End Function

    ''' <summary>Fills devicePathName with the path of every HID; False when there is none.</summary>
    Public Shared Function FindDeviceFromGuid(myGuid As Guid, ByRef devicePathName As String()) As Boolean
        Dim paths = Devices().ConvertAll(Function(d) d.Path)
        If paths.Count = 0 Then Return False
        devicePathName = paths.ToArray()
        Return True
    End Function
End Class

Public Class FileIO
    Public Const FILE_FLAG_OVERLAPPED As Int32 = &H40000000
    Public Const FILE_SHARE_READ As Int32 = 1
    Public Const FILE_SHARE_WRITE As Int32 = 2
    Public Const GENERIC_READ As Int32 = &H80000000
    Public Const GENERIC_WRITE As Int32 = &H40000000
    Public Const OPEN_EXISTING As Int32 = 3

    Friend Shared ReadOnly Opened As New Dictionary(Of IntPtr, String)

    ''' <summary>
    ''' Opens the device path as a file; access 0 (attributes only) opens it for reading. A path that
    ''' does not open gives an invalid handle, as CreateFile does.
    ''' </summary>
    Public Shared Function CreateFile(lpFileName As String, dwDesiredAccess As Int32, dwShareMode As Int32, lpSecurityAttributes As IntPtr,
                                      dwCreationDisposition As Int32, dwFlagsAndAttributes As Int32, hTemplateFile As Int32) As SafeFileHandle
        Dim access As FileAccess = FileAccess.Read
        If (dwDesiredAccess And GENERIC_WRITE) <> 0 Then
            access = If((dwDesiredAccess And GENERIC_READ) <> 0, FileAccess.ReadWrite, FileAccess.Write)
        End If
        Try
            Dim fs As New FileStream(lpFileName, FileMode.Open, access, CType(dwShareMode, FileShare), 1)
            ' The caller owns the handle now; this FileStream must not close it when collected.
            GC.SuppressFinalize(fs)
            SyncLock Opened
                Opened(fs.SafeFileHandle.DangerousGetHandle()) = lpFileName
            End SyncLock
            Return fs.SafeFileHandle
        Catch ex As Exception
            Return New SafeFileHandle(New IntPtr(-1), True)
        End Try
    End Function

    Friend Shared Function DeviceOf(handle As SafeFileHandle) As HidDeviceEntry
        Dim path As String = Nothing
        If handle Is Nothing OrElse handle.IsInvalid OrElse handle.IsClosed Then Return Nothing
        SyncLock Opened
            If Not Opened.TryGetValue(handle.DangerousGetHandle(), path) Then Return Nothing
        End SyncLock
        Return MyDeviceManagement.Devices().Find(Function(d) d.Path = path)
    End Function
End Class

Public Class Hid
    Public Structure HIDD_ATTRIBUTES
        Public Size As Int32
        Public VendorID As UInt16
        Public ProductID As UInt16
        Public VersionNumber As UInt16
    End Structure

    Public Structure HIDP_CAPS
        Public InputReportByteLength As Int16
        Public OutputReportByteLength As Int16
    End Structure

    Public DeviceAttributes As HIDD_ATTRIBUTES
    Public Capabilities As HIDP_CAPS

    ''' <summary>The system's HID interface class.</summary>
    Public Shared Sub HidD_GetHidGuid(ByRef HidGuid As Guid)
        HidGuid = New Guid("4d1e55b2-f16f-11cf-88cb-001111000030")
    End Sub

    Public Shared Function HidD_GetAttributes(HidDeviceObject As SafeFileHandle, ByRef Attributes As HIDD_ATTRIBUTES) As Boolean
        Dim d = FileIO.DeviceOf(HidDeviceObject)
        If d Is Nothing Then Return False
        Attributes.VendorID = CUShort(d.VendorID)
        Attributes.ProductID = CUShort(d.ProductID)
        Attributes.VersionNumber = CUShort(d.Version)
        Return True
    End Function

    Public Function GetDeviceCapabilities(hidHandle As SafeFileHandle) As HIDP_CAPS
        Dim caps As New HIDP_CAPS
        Dim d = FileIO.DeviceOf(hidHandle)
        If d IsNot Nothing Then
            caps.InputReportByteLength = CShort(d.InputLength)
            caps.OutputReportByteLength = CShort(d.OutputLength)
        End If
        Return caps
    End Function

    ''' <summary>A file or pseudo-terminal keeps no report queue of its own, so there is nothing to drop.</summary>
    Public Function FlushQueue(hidHandle As SafeFileHandle) As Boolean
        Return FileIO.DeviceOf(hidHandle) IsNot Nothing
    End Function

    Public Shared Sub DisplayException(moduleName As String, e As Exception)
        Console.Error.WriteLine("{0}: {1}", moduleName, e)
    End Sub
End Class
