Imports System
Imports System.Runtime.InteropServices
Imports System.Threading

Friend Class jpUSB
	Implements IDisposable
#Region "G. Instance stuff"
	' Listed without strict heirarchy, have to be a bit messy..
	Private myLock As New Object
	Private myUsbHandle As Integer ' Zero is invalid handle
	''' <summary>
	''' Slot index into slotList, -1 when none is held.
	''' </summary>
	Private mySlot As Integer = -1 ' & 1F has an obvious meaning, the USB port number #. Values 20-27 mean ephemeral slot 0-7 (myUsbHandle is still valid, even without a slot number.) We will consider 20-7F as invalid-but-passable slot numbers, to handle a dead device that's still open so some functions work - for data collection and such.
	Public Structure SECURITY_ATTRIBUTES
		Dim nLength As Integer
		Dim lpSecurityDescriptor As Integer ' actually pointer
		Dim bInheritHandle As Boolean
	End Structure
	Public Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
	Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

	Public Declare Function DeviceIoControl Lib "kernel32" (ByVal hDevice As Integer, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As Byte, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As Byte, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As Integer) As Integer
	Public Declare Function DeviceIoControl_ShSh Lib "kernel32" Alias "DeviceIoControl" (ByVal hDevice As Integer, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As Short, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As Short, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As Integer) As Integer
	Public Declare Function GetLastError Lib "kernel32" () As Integer

#End Region
#Region "Pub Declares - control codes, flags..."

	Private Const Ezusb_IOCTL_INDEX As Short = &H800%
	Public Const IOCTL_Ezusb_GET_PIPE_INFO As Integer = 2236416 'CTL_CODE (FILE_DEVICE_UNKNOWN, Ezusb_IOCTL_INDEX + 16, METHOD_BUFFERED, FILE_ANY_ACCESS)
	Private Const IOCTL_Ezusb_GET_DEVICE_DESCRIPTOR As Integer = 2236420 ' CTL_CODE (FILE_DEVICE_UNKNOWN, Ezusb_IOCTL_INDEX + 20, METHOD_BUFFERED, FILE_ANY_ACCESS)
	Public Const IOCTL_EZUSB_BULK_READ As Integer = 2236494 ' CTL_CODE (FILE_DEVICE_UNKNOWN, Ezusb_IOCTL_INDEX + 30, METHOD_OUT_DIRECT, FILE_ANY_ACCESS)
	Public Const IOCTL_EZUSB_BULK_WRITE As Integer = 2236497 ' CTL_CODE (FILE_DEVICE_UNKNOWN, Ezusb_IOCTL_INDEX + 31, METHOD_IN_DIRECT, FILE_ANY_ACCESS)

	Public Const GENERIC_READ As Integer = &H80000000%
	Public Const GENERIC_WRITE As Integer = &H40000000%
	Public Const FILE_SHARE_READ As Short = 1%
	Public Const FILE_SHARE_WRITE As Short = 2%
	Public Const OPEN_EXISTING As Short = 3%
	Public Const METHOD_BUFFERED As Short = 0%
	Public Const METHOD_IN_DIRECT As Short = 1%
	Public Const METHOD_OUT_DIRECT As Short = 2%
	Public Const MAX_PIPES As Short = 16%
	Public Const MAX_USB_DEV_NUMBER As Short = 32%

	''' <summary>
	''' One owner per USB slot, claimed and released only through Interlocked.CompareExchange.
	''' </summary>
	Private Shared slotList(MAX_USB_DEV_NUMBER - 1) As jpUSB

#End Region
#Region "H. Sending/Receiving"
	Public Function Send(ByVal dat() As Byte, ByVal ofs As Integer, ByVal ct As Integer) As Boolean
		Dim w As Integer, hdr(3) As Byte
		hdr(0) = 1
		SyncLock myLock
			' True only when the driver reports success and every requested byte was written.
			Send = (DeviceIoControl(myUsbHandle, IOCTL_EZUSB_BULK_WRITE, hdr(0), 4, dat(ofs), ct, w, 0%) > 0 AndAlso w = ct)
		End SyncLock

	End Function
	Public Function Send(ByVal dat() As Byte) As Boolean
		Return Send(dat, 0, dat.Length)
	End Function
	''' <summary>
	''' maxLen must be at least 1, since buf(0) is passed to the driver. A zero-byte read returns an
	''' empty array; a driver failure throws.
	''' </summary>
	Public Function Receive(ByVal maxLen As Integer) As Byte()
		Dim w As Integer, hdr(3) As Byte, buf() As Byte
		Dim res As Integer
		ReDim buf(maxLen - 1)
		hdr(0) = 0
		SyncLock myLock
			res = DeviceIoControl(myUsbHandle, IOCTL_EZUSB_BULK_READ, hdr(0), 4, buf(0), maxLen, w, 0%)
		End SyncLock
		If res > 0 And w <= maxLen Then
			ReDim Preserve buf(w - 1)
			Return buf
		Else
			res = GetLastError()
			Throw New modExceptions.jxErr("USB went bye-bye!")
		End If
		' returns zero-length buffer if temp failed (expect immediate retry)
		' returns buffer of the received length if success
		' Throws if communication problem, expect loss of connection
	End Function
	Public Function Receive() As Byte()
		Return Receive(256)
	End Function
#End Region
#Region "I. Connecting, opening, closing, disposing."
	Public Function liveSlot() As Integer
		' -1 once the handle is closed, even if mySlot still holds a number.
		If myUsbHandle <= 0 Then Return -1 Else Return mySlot
	End Function
	Public Function Alive() As Boolean
		Return (myUsbHandle > 0)
	End Function
	Public Function tryOpen(ByVal preferredSlot As Integer) As Boolean
		' don't try the preferredSlot if that slot is already occupied by something.

		Dim buf(127) As Short, junk As Integer

		' preferredSlot must be 0-31 or slotList indexing throws.
		If slotList(preferredSlot) IsNot Nothing Then Return False ' code verified without checking USB directly: Slot is occupied by another cleverlock, we didn't close it first.

		Try

			' REAL allocation will go here, reserving our spot before we do USB stuff..
			If Interlocked.CompareExchange(slotList(preferredSlot), Me, Nothing) IsNot Nothing Then Return False ' conflict: Someone hooked into this slot just as we considered it!

			If mySlot >= 0 Then Interlocked.CompareExchange(slotList(mySlot), Nothing, Me)
			mySlot = -1
			If myUsbHandle > 0 Then CloseHandle(myUsbHandle)
			myUsbHandle = 0

			' CreateFile returns -1 (INVALID_HANDLE_VALUE) on failure, so the > 0 test rejects
			' both that and 0.
			myUsbHandle = CreateFile("\\.\Ezusb-" & preferredSlot, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, Nothing, OPEN_EXISTING, 0, 0)
			If myUsbHandle > 0 Then
				' Check if this is truly the cleverlock.
				If DeviceIoControl_ShSh(myUsbHandle, IOCTL_Ezusb_GET_DEVICE_DESCRIPTOR, buf(0), 256, buf(0), 256, junk, 0) <= 0 Then
					CloseHandle(myUsbHandle) : myUsbHandle = 0
					Return False
				End If
				' buf(4) holds bytes 8-9 of the standard USB device descriptor, the idVendor
				' field. A device with another vendor is closed and the slot released.
				If buf(4) <> &H1C41S Then
					CloseHandle(myUsbHandle) : myUsbHandle = 0
					Return False
				End If
				mySlot = preferredSlot
				Return True
			End If
			Return False
		Finally
			' Somewhere in there, we completely failed. Reset the public storage for failed USB.
			If myUsbHandle <= 0 Then Interlocked.CompareExchange(slotList(preferredSlot), Nothing, Me)

		End Try

	End Function
	Public Sub Close()

		' The slot is cleared only if this instance owns it, so closing never frees another
		' device's slot.
		If mySlot >= 0 Then Interlocked.CompareExchange(slotList(mySlot), Nothing, Me) : mySlot = -1
		If myUsbHandle > 0 Then CloseHandle(myUsbHandle)
		myUsbHandle = 0
		' alive = handle = 0 and we use lock as needed.
	End Sub
#End Region

#Region "IDisposable Support"
	Private disposedValue As Boolean = False        ' To detect redundant calls
	Sub New()

	End Sub

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				If mySlot >= 0 Then
					Interlocked.CompareExchange(slotList(mySlot), Nothing, Me)
					mySlot = -1
				End If
				If myUsbHandle > 0 Then
					CloseHandle(myUsbHandle) : myUsbHandle = 0
				End If

			End If

		End If
		Me.disposedValue = True
	End Sub



	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region
End Class
