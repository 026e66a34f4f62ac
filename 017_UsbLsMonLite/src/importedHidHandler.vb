Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading

Public Class importedHidHandler

End Class


Partial Public Class impH
    ''' <summary>
    ''' Shared instance behind findHID and SendTest.
    ''' </summary>
    Public Shared defaultInst As New impH

#Region "variables"


    ' used to indicate if USB devices are attached and configured correctly
    Private myDeviceDetected As Boolean

    ' used to write
    Private hidHandle As SafeFileHandle
    Private myDevicePathName As String

    ' A filestream to read and write to the device.
    Public fileStreamDeviceData As FileStream

    ' Storage for the the HID Input and Output Report information for the
    ' connected device.  The information consists of report IDs and
    ' corresponding lengths.  The lengths include one element for the
    ' Report ID.

    Private MyHid As New Hid
    Private hidUsage As String
#End Region


    Public Sub scrollToBottomOfListBox()
        Debug.Print("<*>")
    End Sub

    Public Sub ListItemAdd(st As String)
        Debug.Print(">>{0}", st)
    End Sub

    ''' <summary>
    ''' Drop an apples-to-oranges function into this system
    ''' </summary>
    Public Shared Sub SendTest(dat() As Byte, ofs As Integer, length As Integer)
        defaultInst.doSendTest(dat, ofs, length)
    End Sub

    ''' <summary>
    ''' Completion callback for BeginWrite on fileStreamDeviceData. Waiters are pulsed before
    ''' EndWrite runs, so a waiter may resume before a write error is printed; such errors are only
    ''' printed, never rethrown.
    ''' </summary>
    Public Sub endWrite(res As IAsyncResult)
        SyncLock waitObj
            writeDone = True
            Monitor.Pulse(waitObj)
        End SyncLock
        Try
            fileStreamDeviceData.EndWrite(res)
        Catch ex As Exception
            Debug.Print("endWrite: " & ex.ToString)
        End Try
    End Sub
    Private waitObj As New Object
    ''' <summary>
    ''' True means no write is outstanding.
    ''' </summary>
    Private writeDone As Boolean = True
    Public Shared Function findHID() As Boolean
        Return defaultInst.FindTheHid()
    End Function
    ''' <summary>
    ''' Scans attached HIDs for vendor 1C41, product 2001, and on a match reopens the device for
    ''' overlapped reading and writing. True only means the device matched; fileStreamDeviceData is
    ''' set only when the reopen succeeds and the device reports an input report length.
    ''' </summary>
    Private Function FindTheHid() As Boolean
        Dim deviceFound As Boolean

        ' Holds up to 128 device paths; the scan below stops after the last slot.
        Dim devicePathName(0 To 127) As String

        Dim hidGuid As New Guid

        Dim myProductID As Integer
        Dim myVendorID As Integer
        Dim success As Boolean

        Dim inputReportBuffer() As Byte = Nothing

        Dim outputReportBuffer() As Byte = Nothing
        Try
            myDeviceDetected = False
            ' A closed stream is dropped, so SendTest does nothing until a device is open again.
            If fileStreamDeviceData IsNot Nothing Then fileStreamDeviceData.Close()
            fileStreamDeviceData = Nothing
            If hidHandle IsNot Nothing Then hidHandle.Close()
            myVendorID = &H1C41
            myProductID = &H2001

            ' Get the GUID for the System HID class.
            Hid.HidD_GetHidGuid(hidGuid)
            ''
            ''-----------------------------------------------------------------------------------------------
            ''  Display the GUID.
            ''------------------------------------------------------------------------------------------------

            Debug.WriteLine(MyDebugging.ResultOfAPICall("GetHidGuid"))
            Debug.WriteLine("  GUID for system HIDs: " + hidGuid.ToString())

            ''
            ''-----------------------------------------------------------------------------------------------
            ' Fill the array with the device path name of all attached HIDs.
            ''-----------------------------------------------------------------------------------------------

            deviceFound = MyDeviceManagement.FindDeviceFromGuid(hidGuid, devicePathName)


            If deviceFound Then

                Dim i As Integer = 0
                ' Each path is first opened with no read or write access, which is enough to query
                ' its attributes without opening it for I/O.
                Do
                    ''
                    ''-----------------------------------------------------------------------------------------------
                    '' Open the handle to the device you're connecting to.
                    ''-----------------------------------------------------------------------------------------------

                    ' To enable working with both overlapped and nonoverlapped, 
                    ' include the Overlapped flag in the call to CreateFile, and then
                    ' specify True in the call to the Hid.DeviceManagment class's 
                    ' CreateFile method.

                    hidHandle = FileIO.CreateFile(devicePathName(i), 0, FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, _
                    IntPtr.Zero, FileIO.OPEN_EXISTING, 0, 0)

                    ' Read right after CreateFile, since later API calls overwrite the last Win32
                    ' error.
                    Debug.WriteLine(MyDebugging.ResultOfAPICall("CreateFile"))
                    Debug.WriteLine("  Returned handle: " + hidHandle.ToString())

                    ' If handle is valid perhaps it's my device.


                    If Not (hidHandle.IsInvalid) Then

                        '--------------------------------------------------------------------------------------------------''T
                        ' Don't just assume you have the correct device by finding the first HID or the first device with the
                        'correct usage code.  
                        ' There can be many other types of HID-class devices out there and some that spoof your VID and PID.
                        ' You can't absolutely be sure this is the correct device so be prepared to try the next device
                        ' if this part fails.

                        ' See who we've got.
                        ' Set the Size property of DeviceAttributes to the number of bytes in the structure.
                        ' Call the DLL's HidD_GetAttributes function.

                        MyHid.DeviceAttributes.Size = Marshal.SizeOf(MyHid.DeviceAttributes)

                        success = Hid.HidD_GetAttributes(hidHandle, MyHid.DeviceAttributes)

                        If success Then

                            Debug.WriteLine("  HIDD_ATTRIBUTES structure filled without error.")
                            Debug.WriteLine("  Structure size: " & MyHid.DeviceAttributes.Size)
                            Debug.WriteLine("  Vendor ID: " + Hex(MyHid.DeviceAttributes.VendorID))
                            Debug.WriteLine("  Product ID: " + Hex(MyHid.DeviceAttributes.ProductID))
                            Debug.WriteLine("  Version Number: " + Hex(MyHid.DeviceAttributes.VersionNumber))

                            ' Find out if the device matches the one we're looking for.

                            If ((MyHid.DeviceAttributes.VendorID = myVendorID) And (MyHid.DeviceAttributes.ProductID = myProductID)) Or _
                                ((MyHid.DeviceAttributes.VendorID = &H1C41) And (MyHid.DeviceAttributes.ProductID = &H2001)) Then
                                Debug.WriteLine("  My device detected")

                                ' Indicate device detected.

                                ListItemAdd("Device detected:")

                                ListItemAdd("  Vendor ID= " + Hex(MyHid.DeviceAttributes.VendorID))
                                ListItemAdd("  Product ID = " + Hex(MyHid.DeviceAttributes.ProductID))

                                scrollToBottomOfListBox()

                                myDeviceDetected = True

                                ' Save the DevicePathName for OnDeviceChange().
                                myDevicePathName = devicePathName(i)


                            Else   ' VendorID and ProductID didn't match.

                                myDeviceDetected = False
                                ' Each non-matching handle is closed before the next path is
                                ' tried, so only the matched device's handle stays open.
                                hidHandle.Close()

                            End If


                        Else ' Call to HidD_GetAttributes failed.

                            Debug.WriteLine("  Error in filling HIDD_ATTRIBUTES structure.")
                            myDeviceDetected = False
                            hidHandle.Close()

                        End If ' If success


                    End If   ' If Not (hidHandle.IsInvalid)

                    ' Keep looking until we find the device or there are no devices left to examine.


                    i += 1
                Loop Until (myDeviceDetected Or (i = devicePathName.Length))
            End If   ' If deviceFound Then

            If myDeviceDetected Then
                ' Device detected.

                ' Get the device's capabilities and set the lengths of the InputReport buffers.

                MyHid.Capabilities = MyHid.GetDeviceCapabilities(hidHandle)

                ' success still holds the HidD_GetAttributes result for the matched device.
                If success Then


                    '--------------------------------------------------------------------------------------------------
                    ' This code initializes the FileStreams.
                    '--------------------------------------------------------------------------------------------------

                    hidHandle.Close()


                    ' Reopened with read/write access and the overlapped flag, because the
                    ' FileStream below is created with isAsync True and that must match how the
                    ' handle was opened.
                    hidHandle = FileIO.CreateFile(myDevicePathName, FileIO.GENERIC_READ Or FileIO.GENERIC_WRITE, FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, _
                                               IntPtr.Zero, FileIO.OPEN_EXISTING, FileIO.FILE_FLAG_OVERLAPPED, 0)
                    If hidHandle.IsInvalid Then
                        Debug.Print("Handle was invalid")
                    Else

                        ' The stream's buffer size is the input report length; with no input
                        ' reports no stream is created.
                        If (MyHid.Capabilities.InputReportByteLength > 0) Then
                            Array.Resize(inputReportBuffer, CInt(MyHid.Capabilities.InputReportByteLength))
                            ' Set the size of the Input report buffer. 

                            ' Assign a file stream to the device data buffer and allow reading and writing with BeginRead and BeginWrite.

                            fileStreamDeviceData = New FileStream(hidHandle, FileAccess.ReadWrite, inputReportBuffer.Length, True)
                        End If


                        ' After the buffers are sized, the device's pending input queue is flushed
                        ' so stale reports are not read first.
                        If (MyHid.Capabilities.OutputReportByteLength > 0) Then
                            ' Set the size of the Output report buffer. 
                            Array.Resize(outputReportBuffer, CInt(MyHid.Capabilities.OutputReportByteLength))
                        End If


                        ' Flush the queue

                        MyHid.FlushQueue(hidHandle)

                        '  Now you can read and/or write to the device.

                    End If ' If hidHandle.IsInvalid


                End If ' If success

            Else
                ListItemAdd("Device not found.")
                Debug.WriteLine(" Device not found.")
                scrollToBottomOfListBox()

            End If   ' If myDeviceDetected
            Return myDeviceDetected
        Catch ex As Exception
            ' Shows the error, then rethrows it so the caller still sees the failure.
            Hid.DisplayException("OH NOES!", ex)
            Throw
        End Try
    End Function

End Class

''' <summary>
''' Formats the calling thread's last Win32 error for debug output; only meaningful when called
''' right after the API call it names.
''' </summary>
Public Class MyDebugging
    ''' <summary>
    ''' Tells FormatMessage to look the error code up in the system message table.
    ''' </summary>
    Public Const FORMAT_MESSAGE_FROM_SYSTEM As Short = &H1000S
    ' Convert Win32 error codes to readable text.
    <DllImport("kernel32.dll", EntryPoint:="FormatMessage", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function FormatMessage(ByVal dwFlags As Int32, ByRef lpSource As Int64, ByVal dwMessageId As Int32, ByVal dwLanguageZId As Int32, _
        ByVal lpBuffer As String, ByVal nSize As Int32, ByVal Arguments As Int32) As Int32
    End Function

    ''' <summary>
    ''' Use in Debug.Writeline calls to provide additional information about 
    ''' the success or failure of an API call.
    ''' </summary>
    ''' <param name="functionName">Use to identify the API function called.</param>
    ''' <returns>A string containing information about the result of the call to the API.</returns>
    ''' <remarks>
    ''' Usage example:
    ''' Debug.WriteLine(MyDebugging.ResultOfAPICall("MyDeviceDetect"))
    ''' </remarks>

    Friend Shared Function ResultOfAPICall(ByRef functionName As String) As String

        ' Start with an empty string.

        Dim resultMessage As String = ""

        ' Set up resultMessage
        resultMessage = New String(Chr(0), 129)

        ' Store the result of the API call.

        Dim apiError As Integer = Marshal.GetLastWin32Error()

        ' Get the result of the API call

        ' FormatMessage (kernel32) is not there under Mono; Win32Exception gives the same system text.
        resultMessage = New System.ComponentModel.Win32Exception(apiError).Message
        Dim errFmt As Integer = 0
        ' errFmt is the count of characters written; system messages end in a CR LF pair, which
        ' removing these two characters strips.
        If errFmt > 2 Then
            resultMessage = resultMessage.Remove(errFmt - 2, 2)
        End If

        ' Build the complete display string.
        resultMessage = vbCrLf + functionName + vbCrLf + "Result = " + resultMessage + vbCrLf

        Return resultMessage

    End Function 'ResultOfAPICall
End Class
