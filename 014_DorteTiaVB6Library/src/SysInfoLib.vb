Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events

''' <summary>
''' VB6 compatibility component that emulates the SysInfo control: it exposes system
''' information properties and raises events for the system notifications received
''' by its parent form.
''' </summary>
''' <remarks>Notifications are received by subclassing the parent form's window once
''' the component's initialization ends.</remarks>
<ToolboxItem(True)>
<DefaultEvent("ConfigChangeCancelled")>
<VB6Object("SysInfoLib.SysInfo", IgnoreMembers:="Left|Top")>
Public Class VB6SysInfo
    Inherits VB6Component
    Implements ISupportInitialize

#Region "Events"
    ''' <summary>Raised when a requested configuration change has been canceled.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_CONFIGCHANGECANCELED.</remarks>
    Public Event ConfigChangeCancelled As VB6EventHandler
    ''' <summary>Raised when the current configuration has changed.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_CONFIGCHANGED.</remarks>
    Public Event ConfigChanged As VB6ConfigChangedEventHandler
    ''' <summary>Raised when a device or piece of media is inserted and becomes
    ''' available.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_DEVICEARRIVAL.</remarks>
    Public Event DeviceArrival As VB6DeviceEventHandler
    ''' <summary>Raised when an application-defined hardware event occurs.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_CUSTOMEVENT.</remarks>
    Public Event DeviceOtherEvent As VB6DeviceOtherEventHandler
    ''' <summary>Raised when a device or piece of media is requested to be removed.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_DEVICEQUERYREMOVE.
    ''' The value of the <i>Cancel</i> argument is not sent back to the system.</remarks>
    Public Event DeviceQueryRemove As VB6DeviceCancelEventHandler
    ''' <summary>Raised when a request to remove a device was canceled.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_DEVICEQUERYREMOVEFAILED.</remarks>
    Public Event DeviceQueryRemoveFailed As VB6DeviceEventHandler
    ''' <summary>Raised when a device or piece of media has been removed.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return codes DBT_DEVICEREMOVECOMPLETE
    ''' and DBT_DEVICETYPESPECIFIC.</remarks>
    Public Event DeviceRemoveComplete As VB6DeviceEventHandler
    ''' <summary>Raised when a device or piece of media is about to be removed.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_DEVICEREMOVEPENDING.</remarks>
    Public Event DeviceRemovePending As VB6DeviceEventHandler
    ''' <summary>Raised when the default device mode changes.</summary>
    ''' <remarks>This event translates the WM_DEVMODECHANGE window message.</remarks>
    Public Event DevModeChanged As VB6EventHandler
    ''' <summary>Raised when the display resolution changes.</summary>
    ''' <remarks>This event translates the WM_DISPLAYCHANGE window message.</remarks>
    Public Event DisplayChanged As VB6EventHandler
    ''' <summary>Raised before the system enters suspend mode; the application can
    ''' cancel the suspend mode.</summary>
    ''' <remarks>This event translates the WM_POWERBROADCAST window message.</remarks>
    Public Event PowerQuerySuspend As VB6CancelEventHandler
    ''' <summary>Raised at the end of the suspend operation (when the system wakes
    ''' up).</summary>
    ''' <remarks>This event translates the WM_POWERBROADCAST window message.</remarks>
    Public Event PowerResume As VB6EventHandler
    ''' <summary>Raised when the power status changes.</summary>
    ''' <remarks>This event translates the WM_POWERBROADCAST window message.</remarks>
    Public Event PowerStatusChanged As VB6EventHandler
    ''' <summary>Raised when the computer begins to suspend operation.</summary>
    ''' <remarks>This event translates the WM_POWERBROADCAST window message.</remarks>
    Public Event PowerSuspend As VB6EventHandler
    ''' <summary>Raised when permission to change the current configuration is requested.</summary>
    ''' <remarks>This event translates the WM_DEVICECHANGE return code DBT_QUERYCHANGECONFIG.
    ''' The value of the <i>Cancel</i> argument is not sent back to the system.</remarks>
    Public Event QueryChangeConfig As VB6CancelEventHandler
    ''' <summary>Raised when a Microsoft Windows(R) system setting changes.</summary>
    ''' <remarks>This event translates the WM_SETTINGCHANGE window message.</remarks>
    Public Event SettingChanged As VB6SettingChangedEventHandler
    ''' <summary>Raised when any system colors on the desktop are changed.</summary>
    ''' <remarks>This event translates the WM_SYSCOLORCHANGE window message.</remarks>
    Public Event SysColorsChanged As VB6EventHandler
    ''' <summary>Raised when the system time is changed.</summary>
    ''' <remarks>This event translates the WM_TIMECHANGE window message.</remarks>
    Public Event TimeChanged As VB6EventHandler
#End Region

    ''' <summary>
    ''' WithEvents lets the Handles clause on CallBackProc attach to whichever instance EndInit
    ''' assigns.
    ''' </summary>
    Private WithEvents Subclasser As WindowSubclasser

    ''' <summary>Starts the component's initialization.</summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>Ends the component's initialization and subclasses the parent form's
    ''' window if the component is placed on a form.</summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' TryCast yields Nothing both when ParentForm is Nothing and when it is not a Form.
        Dim frm As Form = TryCast(ParentForm, Form)
        ' Subclassing needs the form's window handle, and reading Handle creates it if it does
        ' not exist yet. Without a parent Form, Subclasser stays Nothing and none of the
        ' events are raised.
        If frm IsNot Nothing Then Subclasser = New WindowSubclasser(frm.Handle)
    End Sub

#Region "Public Properties"
    ''' <summary>Returns a value indicating whether the system is using AC power or is
    ''' running on battery power.</summary>
    ''' <remarks>Returns 255 if the status is unknown.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property ACStatus() As Short
        Get
            ' GetPowerInfo returns Nothing when the power status cannot be read, and each
            ' power property substitutes its own fallback.
            Dim pwrinfo As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If pwrinfo IsNot Nothing Then
                Return pwrinfo.ACLineStatus
            Else
                ' 255 is the same code the API itself reports for an unknown AC line status.
                Return 255 ' unknown status
            End If
        End Get
    End Property

    ''' <summary>Returns the number of seconds of battery life when the battery
    ''' is fully charged.</summary>
    ''' <remarks>This property returns -1 if the value is unknown.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property BatteryFullTime() As Integer
        Get
            Dim pwrinfo As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If pwrinfo IsNot Nothing Then
                Return pwrinfo.BatteryFullLifeTime
            Else
                Return -1 ' Not known.
            End If
        End Get
    End Property

    ''' <summary>Returns an approximation of the percentage of battery life remaining before
    ''' the battery is completely discharged.</summary>
    ''' <remarks>This property returns 100 if the power information cannot be read.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property BatteryLifePercent() As Short
        Get
            Dim pwrinfo As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If pwrinfo IsNot Nothing Then
                Return pwrinfo.BatteryLifePercent
            Else
                ' Unreadable power information reads as a full battery here, not as unknown.
                Return 100
            End If
        End Get
    End Property

    ''' <summary>Returns the approximate number of seconds of battery life remaining
    ''' before the battery is completely discharged.</summary>
    ''' <remarks>This property returns -1 if the remaining seconds of battery life is unknown.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property BatteryLifeTime() As Integer
        Get
            Dim pwrinfo As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If pwrinfo IsNot Nothing Then
                Return pwrinfo.BatteryLifeTime
            Else
                Return -1 ' Not known.
            End If
        End Get
    End Property

    ''' <summary>Returns a value indicating the current battery power status.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property BatteryStatus() As Short
        Get
            Dim pwrinfo As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If pwrinfo IsNot Nothing Then
                Return pwrinfo.BatteryFlag
            Else
                ' Unreadable power information gives -1, while a value read from the system
                ' passes through unchanged.
                Return -1 ' Unknown.
            End If
        End Get
    End Property

    ''' <summary>Returns the build number of the operating system.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property OSBuild() As Short
        Get
            ' Build numbers above 32767 do not fit a Short and make CShort throw
            ' OverflowException.
            Return CShort(Environment.OSVersion.Version.Build)
        End Get
    End Property

    ''' <summary>Returns the platform identifier of the operating system.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property OSPlatform() As Short
        Get
            ' This is the numeric PlatformID value; for example, Win32NT is 2.
            Return CShort(Environment.OSVersion.Platform)
        End Get
    End Property

    ''' <summary>Returns the version number of the operating system.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property OSVersion() As Single
        Get
            ' Minor is padded to two digits, so version 6.1 becomes "6.01" and 10.0 becomes
            ' "10.00", giving 6.01 and 10 as Single.
            Dim str As String = Environment.OSVersion.Version.Major.ToString() & "." & Environment.OSVersion.Version.Minor.ToString("00")
            ' Parsing with en-US keeps "." as the decimal separator whatever the current
            ' culture is.
            Return Single.Parse(str, System.Globalization.CultureInfo.CreateSpecificCulture("en-US"))
        End Get
    End Property

    ''' <summary>Returns the width of a standard vertical scroll bar.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property ScrollBarSize() As Single
        Get
            ' Pixels are converted to twips. If TwipsPerPixelY returns 15, a 17-pixel bar
            ' gives 255.
            Return CSng(SystemInformation.HorizontalScrollBarHeight * SupportMethods.TwipsPerPixelY())
        End Get
    End Property

    ''' <summary>Returns the height of the working area of the desktop.</summary>
    ''' <remarks>The working area is the desktop area not occupied by the system's taskbar.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property WorkAreaHeight() As Single
        Get
            ' Only the primary screen is measured. Vertical values use the Y factor and
            ' horizontal ones the X factor.
            Return CSng(Screen.PrimaryScreen.WorkingArea.Height * SupportMethods.TwipsPerPixelY())
        End Get
    End Property

    ''' <summary>Returns the horizontal location of the working area of the desktop.</summary>
    ''' <remarks>The working area is the desktop area not occupied by the system's taskbar.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property WorkAreaLeft() As Single
        Get
            ' Left and Top are nonzero when the taskbar sits on the left or top edge.
            Return CSng(Screen.PrimaryScreen.WorkingArea.Left * SupportMethods.TwipsPerPixelX())
        End Get
    End Property

    ''' <summary>Returns the vertical location of the working area of the desktop.</summary>
    ''' <remarks>The working area is the desktop area not occupied by the system's taskbar.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property WorkAreaTop() As Single
        Get
            Return CSng(Screen.PrimaryScreen.WorkingArea.Top * SupportMethods.TwipsPerPixelY())
        End Get
    End Property

    ''' <summary>Returns the width of the working area of the desktop.</summary>
    ''' <remarks>The working area is the desktop area not occupied by the system's taskbar.</remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property WorkAreaWidth() As Single
        Get
            Return CSng(Screen.PrimaryScreen.WorkingArea.Width * SupportMethods.TwipsPerPixelX())
        End Get
    End Property
#End Region

    ''' <summary>
    ''' m is passed ByRef so that a Result set here reaches the code that called this handler.
    ''' </summary>
    Private Sub m_Subclasser_CallBackProc(ByRef m As Message) Handles Subclasser.CallBackProc
        Select Case m.Msg
            Case &H7E ' WM_DISPLAYCHANGE
                VB6EventDispatcher.Raise(Me, "DisplayChanged")
            Case &H1E ' WM_TIMECHANGE
                VB6EventDispatcher.Raise(Me, "TimeChanged")
            Case &H1A ' WM_SETTINGCHANGE
                ' wParam is narrowed to Short. CShort throws OverflowException for values
                ' outside -32768 to 32767.
                VB6SettingChangedEventDispatcher.Raise(Me, "SettingChanged", CShort(m.WParam.ToInt32()))
            Case &H15 ' WM_SYSCOLORCHANGE
                VB6EventDispatcher.Raise(Me, "SysColorsChanged")
            Case &H1B ' WM_DEVMODECHANGE
                VB6EventDispatcher.Raise(Me, "DevModeChanged")
            Case &H218 ' WM_POWERBROADCAST
                ' For WM_POWERBROADCAST, wParam holds the power event code.
                Select Case m.WParam.ToInt32()
                    Case &HA ' PBT_APMPOWERSTATUSCHANGE
                        VB6EventDispatcher.Raise(Me, "PowerStatusChanged")
                    Case &H0 ' PBT_APMQUERYSUSPEND
                        ' q starts False, so the suspend goes ahead unless a handler sets
                        ' Cancel.
                        Dim q As Boolean = False
                        VB6Utils.DispatchCancelableEvent(Of Boolean)(Me, "PowerQuerySuspend", q)
                        ' Returning BROADCAST_QUERY_DENY from WM_POWERBROADCAST asks the
                        ' system to refuse the suspend. Leaving Result untouched allows it.
                        If q Then m.Result = New IntPtr(&H424D5144) ' BROADCAST_QUERY_DENY
                    ' All three resume codes raise the same event, so handlers cannot tell an
                    ' automatic resume from a user resume, and one wake can raise it more than
                    ' once.
                    Case &H6, &H7, &H12 ' PBT_APMRESUMECRITICAL, PBT_APMRESUMESUSPEND, PBT_APMRESUMEAUTOMATIC
                        VB6EventDispatcher.Raise(Me, "PowerResume")
                    Case &H4 ' PBT_APMSUSPEND
                        VB6EventDispatcher.Raise(Me, "PowerSuspend")
                End Select
            Case &H219 ' WM_DEVICECHANGE
                ' The header is read first because its dbcc_devicetype decides which full
                ' structure LParam points to.
                Dim hdr As New DEV_BROADCAST_HDR()
                ' Some device change codes carry no structure, so LParam is zero. hdr then
                ' stays all zeros, neither branch below reads LParam, and the device type
                ' passed on is 0.
                If m.LParam <> IntPtr.Zero Then Marshal.PtrToStructure(m.LParam, hdr)
                Dim devName As String = ""
                Dim devMask As Integer = 0

                ' Any failure while reading the device structures is swallowed. devName then
                ' stays "" and devMask stays 0, and the event below is still raised.
                Try
                    If hdr.dbcc_devicetype = 5 Then ' DBT_DEVTYP_DEVICEINTERFACE
                        Dim dbd As New DEV_BROADCAST_DEVICEINTERFACE()
                        ' The interface name starts at byte 28 (12 header bytes plus the
                        ' 16-byte class GUID), and the rest of dbcc_size holds UTF-16
                        ' characters at 2 bytes each. For example, a dbcc_size of 92 gives (92
                        ' - 28) / 2 = 32 characters. "/" is floating division, so CInt rounds
                        ' an odd byte count to the nearest even integer.
                        Dim nStrSize As Integer = CInt((hdr.dbcc_size - 28) / 2)
                        dbd.dbcc_name = New Char(nStrSize) {}
                        Marshal.PtrToStructure(m.LParam, dbd)
                        ' Only the first nStrSize characters are kept. If nStrSize is larger
                        ' than the array, the String constructor throws and the Catch leaves
                        ' devName empty.
                        devName = New String(dbd.dbcc_name, 0, nStrSize).TrimEnd(ChrW(0))
                    ElseIf hdr.dbcc_devicetype = 2 Then ' DBT_DEVTYP_VOLUME
                        Dim dbv As New DEV_BROADCAST_VOLUME()
                        Marshal.PtrToStructure(m.LParam, dbv)
                        devMask = dbv.dbcv_unitmask
                    End If
                Catch ex As Exception
                End Try

                ' For WM_DEVICECHANGE, wParam holds the DBT_* event code. The device data was
                ' read above, before this dispatch, so every case below shares it.
                Select Case m.WParam.ToInt32()
                    Case &H19 ' DBT_CONFIGCHANGECANCELED
                        VB6EventDispatcher.Raise(Me, "ConfigChangeCancelled")
                    Case &H18 ' DBT_CONFIGCHANGED
                        ' Both configuration numbers are always reported as 0.
                        VB6ConfigChangedEventDispatcher.Raise(Me, "ConfigChanged", 0, 0)
                    Case &H17 ' DBT_QUERYCHANGECONFIG
                        Dim q As Boolean = False
                        VB6Utils.DispatchCancelableEvent(Of Boolean)(Me, "QueryChangeConfig", q)
                    Case &H8000 ' DBT_DEVICEARRIVAL
                        ' For volumes, deviceID carries the unit mask, one bit per drive
                        ' letter with A at bit 0. A mask of &H10 (bit 4) means drive E. For
                        ' interface devices it is 0 and deviceName holds the interface name.
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceArrival", hdr.dbcc_devicetype, devMask, devName, 0)
                    Case &H8004, &H8005 ' DBT_DEVICEREMOVECOMPLETE, DBT_DEVICETYPESPECIFIC
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceRemoveComplete", hdr.dbcc_devicetype, devMask, devName, 0)
                    Case &H8001 ' DBT_DEVICEQUERYREMOVE
                        Dim q As Boolean = False
                        VB6DeviceCancelEventDispatcher.Raise(Me, "DeviceQueryRemove", hdr.dbcc_devicetype, devMask, devName, 0, q)
                    Case &H8002 ' DBT_DEVICEQUERYREMOVEFAILED
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceQueryRemoveFailed", hdr.dbcc_devicetype, devMask, devName, 0)
                    Case &H8003 ' DBT_DEVICEREMOVEPENDING
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceRemovePending", hdr.dbcc_devicetype, devMask, devName, 0)
                    Case &H8006 ' DBT_CUSTOMEVENT
                        ' No device name or data is passed for custom events, whatever LParam
                        ' holds.
                        VB6DeviceOtherEventDispatcher.Raise(Me, "DeviceOtherEvent", hdr.dbcc_devicetype, "", 0)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' These are classes, not structures, so PtrToStructure fills the given instance in place.
    ''' Sequential layout must keep the native field order. These 12 bytes are the header shared
    ''' by every DEV_BROADCAST structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Class DEV_BROADCAST_HDR
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
    End Class

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Class DEV_BROADCAST_DEVICEINTERFACE
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
        ''' <summary>
        ''' 16 bytes for the class GUID. Together with the 12-byte header this puts dbcc_name at
        ''' offset 28, the constant used in CallBackProc.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.U1, SizeConst:=16)>
        Public dbcc_classguid As Byte()
        ''' <summary>
        ''' The marshaller reads a fixed 128 characters for the name.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)>
        Public dbcc_name As Char()
    End Class

    <StructLayout(LayoutKind.Sequential)>
    Private Class DEV_BROADCAST_VOLUME
        Public dbcv_size As Integer
        Public dbcv_devicetype As Integer
        Public dbcv_reserved As Integer
        ''' <summary>
        ''' Bit n set means drive letter n is affected, counting from A at bit 0.
        ''' </summary>
        Public dbcv_unitmask As Integer
        Public dbcv_flags As Integer
    End Class

#Region "Dispose"
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Release all resources used by this object.
    ''' </summary>
    Protected Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes repeated Dispose calls release the subclass and the base only once.
        If Not disposedValue Then
            If Subclasser IsNot Nothing Then Subclasser.Dispose()
            MyBase.Dispose()
        End If
        disposedValue = True
    End Sub
#End Region

#Region "Conversion operators"
    ''' <summary>Converts a given <see cref="VB6Variant"/> to a <see cref="VB6SysInfo"/> instance.</summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SysInfo
        Return VB6Variant.ConvertToType(Of VB6SysInfo)(var)
    End Operator

    ''' <summary>Converts a <see cref="VB6SysInfo"/> instance to a <see cref="VB6Variant"/>.</summary>
    Public Shared Widening Operator CType(ByVal obj As VB6SysInfo) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SysInfo)(obj)
    End Operator
#End Region
End Class

Namespace Events

    ''' <summary>A <see cref="VB6EventDispatcherBase"/> implementation that dispatches
    ''' <b>ConfigChanged</b> events.</summary>
    Public Class VB6ConfigChangedEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>Handler type used for events of control arrays.</summary>
        Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal oldConfigNum As Integer, ByVal newConfigNum As Integer)

        ''' <inheritdoc/>
        Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args As Object())
            ' args arrive in the order Raise passed them: the old number first, then the new one.
            Dim oldConfigNum As Integer = CInt(args(0))
            Dim newConfigNum As Integer = CInt(args(1))
            ' A negative index marks a component outside a control array, whose handler takes no
            ' index.
            If index < 0 Then
                DirectCast(handler, VB6ConfigChangedEventHandler).Invoke(oldConfigNum, newConfigNum)
            Else
                ' index is ByRef in the delegate, but a change made by the handler is not passed
                ' back to the caller of Dispatch.
                DirectCast(handler, ArrayEventHandler).Invoke(index, oldConfigNum, newConfigNum)
            End If
        End Sub

        ''' <summary>Forwards a <b>ConfigChanged</b> event to the event interceptor.</summary>
        Public Sub EventHandler(ByVal oldConfigNum As Integer, ByVal newConfigNum As Integer)
            Interceptor.DispatchEvent(oldConfigNum, newConfigNum)
        End Sub

        ''' <summary>Raises a <b>ConfigChanged</b> event on the given sender object.</summary>
        Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal oldConfigNum As Integer, ByVal newConfigNum As Integer)
            VB6Utils.DispatchEvent(sender, eventName, oldConfigNum, newConfigNum)
        End Sub
    End Class

    ''' <summary>A <see cref="VB6EventDispatcherBase"/> implementation that dispatches
    ''' device events such as <b>DeviceArrival</b> and <b>DeviceRemoveComplete</b>.</summary>
    Public Class VB6DeviceEventDispatcher
        Inherits VB6EventDispatcherBase

        ''' <summary>Handler type used for events of control arrays.</summary>
        Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal deviceType As Integer, ByVal deviceID As Integer, ByVal deviceName As String, ByVal deviceData As Integer)

        ''' <inheritdoc/>
        Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args As Object())
            ' The order must match Raise: type, ID, name, then data.
            Dim deviceType As Integer = CInt(args(0))
            Dim deviceID As Integer = CInt(args(1))
            Dim deviceName As String = CStr(args(2))
            Dim deviceData As Integer = CInt(args(3))
            If index < 0 Then
                DirectCast(handler, VB6DeviceEventHandler).Invoke(deviceType, deviceID, deviceName, deviceData)
            Else
                DirectCast(handler, ArrayEventHandler).Invoke(index, deviceType, deviceID, deviceName, deviceData)
            End If
        End Sub

        ''' <summary>Forwards a device event to the event interceptor.</summary>
        Public Sub EventHandler(ByVal deviceType As Integer, ByVal deviceID As Integer, ByVal deviceName As String, ByVal deviceData As Integer)
            Interceptor.DispatchEvent(deviceType, deviceID, deviceName, deviceData)
        End Sub

        ''' <summary>Raises a device event on the given sender object.</summary>
        Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal deviceType As Integer, ByVal deviceID As Integer, ByVal deviceName As String, ByVal deviceData As Integer)
            VB6Utils.DispatchEvent(sender, eventName, deviceType, deviceID, deviceName, deviceData)
        End Sub
    End Class

End Namespace
