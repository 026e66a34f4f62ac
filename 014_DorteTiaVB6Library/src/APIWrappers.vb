Imports DorteTia.VB6Library.VBRUN
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Interface to Win32 API
''' </summary>
''' <remarks>
''' this class exposes static constants and nested public classes
''' </remarks>
Friend Module APIWrappers

#Region "PInvokes"

    ' System accelertors
    Public Const WM_SETREDRAW As Int32 = 11
    Private Const WM_CHANGEUISTATE As Int32 = &H127
    Private Const WM_QUERYUISTATE As Int32 = &H129
    Private Const UIS_SET As Int32 = 1
    Private Const UIS_CLEAR As Int32 = 2
    Private Const UISF_HIDEACCEL As Short = &H2
    Private Const UIS_INITIALIZE As Int32 = 3
    Private Const UISF_HIDEFOCUS As Short = &H1

    ' Animation constants
    Private Const ICC_ANIMATE_CLASS As Int16 = &H80
    Private Const WM_USER As Int32 = &H400         ' // User constants
    Private Const ACM_PLAY As Int32 = WM_USER + 101
    Private Const ACM_STOP As Int32 = WM_USER + 102
    ''' <summary>
    ''' ACM_OPEN is a field rather than a constant because the module constructor chooses its value
    ''' at run time.
    ''' </summary>
    Private ACM_OPEN As Int32 = WM_USER + 103

    ' PlaySound function flags
    Private Const SND_SYNC As Int32 = &H0   ' Play synchronously (default).
    Private Const SND_ASYNC As Int32 = &H1 ' Play asynchronously
    Private Const SND_NODEFAULT As Int32 = &H2 ' Don't use default sound.
    Private Const SND_MEMORY As Int32 = &H4 ' lpszSoundName points to a memory file.
    Private Const SND_FILENAME As Int32 = &H20000    ' name is a file name
    Private Const SND_RESOURCE As Int32 = &H40004  ' name is a resource name.
    Private Const SND_ALIAS As Int32 = &H10000   ' name is a system alias.

    ' WinHelp constants
    Private Const HELP_COMMAND As Int32 = &H102 '  Execute a windows help macro
    Private Const HELP_CONTENTS As Int32 = 3 'Undocumented Win3.x - See HELP_FINDER
    Private Const HELP_CONTEXT As Int32 = &H1 'Display Topic for Specific Context
    Private Const HELP_CONTEXTMENU As Int32 = &HA 'Display Context Menu with Links to Topics
    Private Const HELP_CONTEXTPOPUP As Int32 = &H8 'Undocumented - Do not Use.
    Private Const HELP_FINDER As Int32 = &HB 'Display Finder Tab of Help Viewer
    Private Const HELP_FORCEFILE As Int32 = 9 'Ensure that WinHelp is Displaying Proper Helpfile
    Private Const HELP_HELPONHELP As Int32 = 4 'Display Windows Help on How to Use Help
    Private Const HELP_INDEX As Int32 = 3 'Undocument Win3.x Call - use HELP_CONTENTS
    Private Const HELP_KEY As Int32 = &H101 'Display Topic in Keyword List
    Private Const HELP_MULTIKEY As Int32 = &H201 'Display Topic Using Alternate Keyword Table
    Private Const HELP_PARTIALKEY As Int32 = &H105 'Undocumented - Bring Up Boolean Search Dialog
    Private Const HELP_QUIT As Int32 = 2 'Terminate Help
    Private Const HELP_SETCONTENTS As Int32 = 5 'Undocumented
    Private Const HELP_SETINDEX As Int32 = 5 'Set index for a Specific Keyword Table
    Private Const HELP_SETPOPUP_POS As Int32 = 13 'Undocumented - Set Popup Position
    Private Const HELP_SETWINPOS As Int32 = &H203 'Bring Up Help Explorer Tab

    ' custom command constants
    Private Const WM_SYSCOMMAND As Int32 = &H112
    Private Const SC_CONTEXTHELP As Int32 = 61824

    ' HTML Help commands
    Private Const HH_DISPLAY_TOPIC As Int32 = &H0 'Display specified topic
    Private Const HH_DISPLAY_TOC As Int32 = &H1 'Display in Contents mode
    Private Const HH_DISPLAY_INDEX As Int32 = &H2 'Display in Index mode
    Private Const HH_DISPLAY_SEARCH As Int32 = &H3 'Display in Search mode
    Private Const HH_HELP_CONTEXT As Int32 = &HF
    Private Const HH_DISPLAY_TEXT_POPUP As Int32 = &HE
    Private Const HH_HELP_CONTEXTMENU As Int32 = &H10
    Private Const HH_CLOSE_ALL As Int32 = &H12

    Private Const LB_SETCARETINDEX As Int32 = &H19E
    Private GW_OWNER As Int32 = 4
    Private Const SW_SHOW As Int32 = 5
    Private Const SW_RESTORE As Int32 = 9
    Private Const SRCCOPY As Int32 = &HCC0020

#End Region

#Region "structures"

    ' structure for POINTAPI
    Private Structure POINTAPI
        Dim X As Int32
        Dim Y As Int32
    End Structure

    ' structure for RECT
    Private Structure RECT
        Dim Left As Int32
        Dim Top As Int32
        ''' <summary>
        ''' The layout is sequential, so these third and fourth fields receive the right and bottom
        ''' edges that Win32 writes, whatever their names.
        ''' </summary>
        Dim Width As Int32
        Dim Height As Int32
    End Structure

    ''' <summary>
    ''' Contains information that represents the current power state of the computer.
    ''' </summary>
    ''' <remarks>http://msdn.microsoft.com/en-us/library/windows/desktop/aa373232(v=vs.85).aspx</remarks>
    <StructLayout(LayoutKind.Sequential)>
    Public Class SYSTEM_POWER_STATUS
        ''' <summary>
        ''' The AC power status.
        ''' </summary>
        Public ACLineStatus As Byte
        ''' <summary>
        ''' The battery charge status.
        ''' </summary>
        Public BatteryFlag As Byte
        ''' <summary>
        ''' The percentage of full battery charge remaining.
        ''' </summary>
        Public BatteryLifePercent As Byte
        ''' <summary>
        ''' This member is reserved and must be zero.
        ''' </summary>
        Public Reserved1 As Byte
        ''' <summary>
        ''' The number of seconds of battery life remaining, or -1 if remaining seconds are unknown.
        ''' </summary>
        Public BatteryLifeTime As Int32
        ''' <summary>
        ''' The number of seconds of battery life when at full charge, or -1 if full battery lifetime is unknown.
        ''' </summary>
        Public BatteryFullLifeTime As Int32
    End Class

    ''' <summary>
    ''' Contains global information about the combo box. 
    ''' </summary>
    ''' <remarks>https://msdn.microsoft.com/en-us/library/windows/desktop/ms646925(v=vs.85).aspx</remarks>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure COMBOBOXINFO
        ''' <summary>
        ''' The size of the structure, in bytes. This member must be set to the size of the structure before calling GetComboBoxInfo. 
        ''' </summary>
        Dim cbSize As Int32
        ''' <summary>
        ''' Contains the screen coordinates of the edit control portion of a combo box or rcItem is zero if the combo box does not exist. 
        ''' </summary>
        Dim rcItem As RECT
        ''' <summary>
        ''' Contains the screen coordinates of the drop-down button portion of the combo box. 
        ''' </summary>
        Dim rcButton As RECT
        ''' <summary>
        ''' The state of the dropdown button. It can be a combination of the following values. 
        ''' </summary>
        Dim stateButton As Int32
        ''' <summary>
        ''' The handle of the combo box. 
        ''' </summary>
        Dim hWndCombo As Int32
        ''' <summary>
        ''' The handle of the edit box. 
        ''' </summary>
        Dim hWndItem As Int32
        ''' <summary>
        ''' The handle of the drop-down list. 
        ''' </summary>
        Dim hWndList As Int32
    End Structure

    ''' <summary>
    ''' Contains information for a popup window displayed by HtmlHelp
    ''' </summary>
    Private Structure HH_POPUP
        Public cbStruct As Int32
        Public hinst As Int32
        Public idString As Int32
        Public pszText As String
        Public pt As POINTAPI
        Public clrForeground As ColorConstants
        Public clrBackground As ColorConstants
        Public rcMargins As RECT
        Public pszFont As String
    End Structure

    Public Structure InitCommonControlsEx
        ''' <summary>
        ''' The field order is part of the native layout: size, then class flags.
        ''' </summary>
        Public AnimSize As Int32
        Public AnimICC As Int32
    End Structure

#End Region

#Region "Private Declarations"

    Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As System.Windows.Forms.Keys) As Int16

    Private Declare Function GetPixel Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer

    Private Declare Function BitBlt Lib "gdi32.dll" (
        ByVal hDestDC As Int32,
        ByVal x As Int32,
        ByVal y As Int32,
        ByVal nWidth As Int32,
        ByVal nHeight As Int32,
        ByVal hSrcDC As Int32,
        ByVal xSrc As Int32,
        ByVal ySrc As Int32,
        ByVal dwRop As Int32) As Int32

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal handle As System.IntPtr) As Boolean

    Private Declare Function GetComboBoxInfo Lib "user32.dll" (ByVal hwndCombo As System.IntPtr, ByRef pcbi As COMBOBOXINFO) As Int32

    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32

    Private Declare Function GetShortPathName Lib "kernel32.dll" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As StringBuilder, ByVal cchBuffer As Integer) As Integer
    Private Declare Function GetVolumeInformation Lib "kernel32.dll" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As StringBuilder, ByVal nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As StringBuilder, ByVal nFileSystemNameSize As Integer) As Boolean
    Private Declare Function GetActiveWindow Lib "user32.dll" () As Int32
    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hwnd As Int32, ByRef lpdwProcessId As Int32) As Int32
    Private Declare Function GetForegroundWindow Lib "user32.dll" () As Int32
    ' restoring and activating the form is done with ShowWindow
    ' (undocumented) setting the foreground form is done with SetForegroundWindow
    Private Declare Function SetForegroundWindow Lib "user32.dll" (ByVal hwnd As Int32) As Int32
    ''' <summary>
    ''' SYSTEM_POWER_STATUS is a class, so it is passed by reference even though it is declared
    ''' ByVal.
    ''' </summary>
    Private Declare Function GetSystemPowerStatus Lib "kernel32.dll" (ByVal systemPowerStatus As SYSTEM_POWER_STATUS) As Boolean

    Private Declare Sub InitCommonControls Lib "comctl32.dll" Alias "InitCommonControlsEx" (ByRef iccex As InitCommonControlsEx)

    Private Declare Function SendMessageA Lib "user32.dll" (ByVal hWnd As HandleRef,
                                  ByVal wMsg As Int32,
                                  ByVal wParam As Int32,
                                  ByVal lParam As String) As Int32

    ''' <summary>
    ''' Declaring Unicode marshals lParam as a UTF-16 string, whatever the system default character
    ''' size.
    ''' </summary>
    Private Declare Unicode Function SendMessageW Lib "user32.dll" (ByVal hWnd As HandleRef,
                                  ByVal wMsg As Int32,
                                  ByVal wParam As Int32,
                                  ByVal lParam As String) As Int32

    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As HandleRef, ByVal msg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32

    Private Declare Auto Function PlaySound Lib "winmm.dll" (ByVal name As String, ByVal hmod As Int32, ByVal flags As Int32) As Int32

    Private Declare Auto Function PlaySound Lib "winmm.dll" (ByVal name() As Byte, ByVal hmod As Int32, ByVal flags As Int32) As Int32

    Private Declare Function WindowFromPoint Lib "user32.dll" (ByVal xPoint As Int32, ByVal yPoint As Int32) As IntPtr
    Private Declare Function WindowFromPhysicalPoint Lib "user32.dll" (ByVal lpPoint As POINTAPI) As IntPtr

    <DllImportAttribute("user32.dll", CharSet:=CharSet.Auto)>
    Private Function WinHelp(ByVal handle As IntPtr, ByVal lpszHelp As String, ByVal uCommand As Int32, ByVal dwData As Int32) As Boolean
    End Function

    <DllImportAttribute("user32.dll", CharSet:=CharSet.Auto)>
    Private Function WinHelp(ByVal handle As IntPtr, ByVal lpszHelp As String, ByVal uCommand As Int32, ByVal dwData As StringBuilder) As Boolean
    End Function

    <DllImportAttribute("user32.dll", CharSet:=CharSet.Auto)>
    Private Function PostMessage(ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Boolean
    End Function

    <DllImportAttribute("hhctrl.ocx", EntryPoint:="HtmlHelp", CharSet:=CharSet.Auto)>
    Private Function HTMLHelp(ByVal hWndCaller As IntPtr, ByVal pszFile As String, ByVal uCommand As Int32, ByVal dwData As Int32) As Int32
    End Function

    <DllImportAttribute("hhctrl.ocx", EntryPoint:="HtmlHelp", CharSet:=CharSet.Auto)>
    Private Function HTMLHelpPopUp(ByVal hWndCaller As IntPtr, ByVal pszFile As String, ByVal uCommand As Int32, ByRef dwData As HH_POPUP) As Int32
    End Function

#End Region

#Region "Private Class declarations"

    <DllImportAttribute("user32.dll", CharSet:=CharSet.Auto)>
    Private Function GetWindowRect(ByVal hWndCaller As IntPtr, ByRef lpRect As RECT) As Boolean
    End Function

    Private Declare Function IsDBCSLeadByte Lib "kernel32" (ByVal TestChar As Byte) As Boolean

    Private Declare Function GetWindow Lib "user32.dll" (ByVal hWnd As Int32, ByVal uCmd As Int32) As Int32
    Private Declare Function AttachThreadInput Lib "user32" (ByVal idAttach As Int32, ByVal idAttachTo As Int32, ByVal fAttach As Int32) As Int32
    Private Declare Function IsIconic Lib "user32" (ByVal hWnd As Int32) As Int32
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As Int32, ByVal nCmdShow As Int32) As Int32

    ' function for DrawLine
    Private Declare Function SetROP2 Lib "gdi32" (ByVal hdc As IntPtr, ByVal enDrawMode As Int32) As Int32
    Private Declare Function CreatePen Lib "gdi32" (ByVal enPenStyle As Int32, ByVal nWidth As Int32, ByVal crColor As Int32) As IntPtr
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean
    Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Private Declare Sub Rectangle Lib "gdi32" (ByVal hdc As IntPtr, ByVal X1 As Int32, ByVal Y1 As Int32, ByVal X2 As Int32, ByVal Y2 As Int32)
    Private Declare Function MoveToEx Lib "gdi32" (ByVal hdc As IntPtr, ByVal X As Int32, ByVal Y As Int32, ByVal oldp As Int32) As Boolean
    Private Declare Function LineTo Lib "gdi32" (ByVal hdc As IntPtr, ByVal nXEnd As Int32, ByVal nYEnd As Int32) As Boolean
    Private Declare Function GetStockObject Lib "gdi32" (ByVal brStyle As Int32) As IntPtr

    ' function for draw fill rect
    Private Declare Function CreateSolidBrush Lib "gdi32.dll" (ByVal crColor As Int32) As IntPtr

    Private Declare Function FillRect Lib "user32.dll" (ByVal hdc As IntPtr, ByRef lpRect As RECT, ByVal hBrush As IntPtr) As Int32

    Private Declare Function CreateRectRgn Lib "gdi32.dll" (ByVal X1 As Int32, ByVal Y1 As Int32, ByVal X2 As Int32, ByVal Y2 As Int32) As IntPtr

    Private Declare Function FillRgn Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal hRgn As IntPtr, ByVal hBrush As IntPtr) As Int32

    <DllImport("gdi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Private Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Int32, ByVal nYDest As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal hdcSrc As IntPtr, ByVal nXSrc As Int32, ByVal nYSrc As Int32, ByVal dwRop As Int32) As Boolean
    End Function

#End Region

    ''' <summary>
    ''' Any nonzero result counts as pressed, including only the low bit, which means the key went
    ''' down at some point since the previous query.
    ''' </summary>
    Public Function GetInsKeyState() As Boolean
        Return GetAsyncKeyState(Keys.Insert) <> 0
    End Function

    Public Function GetMouseLeftKeyState() As Boolean
        Return GetAsyncKeyState(Keys.LButton) <> 0
    End Function

    Public Function GetF4KeyState() As Boolean
        GetF4KeyState = GetAsyncKeyState(Keys.F4) <> 0
    End Function

    Public Function GetPixelColor(ByVal hdc As IntPtr, ByVal x As Int32, ByVal y As Int32) As Int32
        ' A point outside the clipping region returns -1 (CLR_INVALID).
        GetPixelColor = GetPixel(hdc, x, y)
    End Function

    Public Sub CopyGraphics(ByVal source As Graphics, ByVal dest As Graphics, ByVal rect As Rectangle)
        Dim hSrcDC As IntPtr = IntPtr.Zero
        Dim hDestDC As IntPtr = IntPtr.Zero
        Try
            hSrcDC = source.GetHdc
            hDestDC = dest.GetHdc
            ' The same rect position is used in source and destination, so the area is copied in
            ' place rather than moved.
            BitBlt(hDestDC.ToInt32, rect.X, rect.Y, rect.Width, rect.Height, hSrcDC.ToInt32, rect.X, rect.Y, SRCCOPY)
        Catch ex As Exception
            ' The first handle still at zero shows which GetHdc failed. Any other exception is
            ' swallowed without logging.
            If hSrcDC.Equals(IntPtr.Zero) Then
                Trace.WriteLine("APIWrappers.CopyGraphics: error while acquiring source hDC")
            ElseIf hDestDC.Equals(IntPtr.Zero) Then
                Trace.WriteLine("APIWrappers.CopyGraphics: error while acquiring destination hDC")
            End If
        Finally
            ' Only DCs that were actually acquired are released. The Graphics objects stay
            ' unusable for drawing while their DC is held.
            If Not hSrcDC.Equals(IntPtr.Zero) Then
                source.ReleaseHdc(hSrcDC)
            End If
            If Not hDestDC.Equals(IntPtr.Zero) Then
                dest.ReleaseHdc(hDestDC)
            End If
        End Try
    End Sub

    Public Sub DestroyIconHandle(ByVal handle As IntPtr)
        ' After this call the handle is invalid. The caller must own the icon and must not destroy
        ' it twice.
        DestroyIcon(handle)
    End Sub

    ''' <summary>
    ''' Supress redraw of the control
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <remarks>http://msdn.microsoft.com/en-us/library/ms534901.aspx</remarks>
    Public Sub RedrawControl(ByVal ctrl As Control, ByVal redraw As Boolean)
        ' CInt(True) is -1 in VB. Any nonzero wParam turns redraw on, and 0 suspends it.
        SendMessage(ctrl.Handle, APIWrappers.WM_SETREDRAW, CInt(redraw), 0)
    End Sub

    Public Function GetComboBoxListAreaHandle(ByVal comboboxHwnd As IntPtr) As IntPtr
        Dim info As COMBOBOXINFO
        ' cbSize must hold the structure size before GetComboBoxInfo is called. If the call fails,
        ' hWndList stays 0 and IntPtr.Zero is returned.
        info.cbSize = Len(info)
        GetComboBoxInfo(comboboxHwnd, info)
        Return New IntPtr(info.hWndList)
    End Function

    ''' <summary>
    ''' Returns whether the keyboard accelerators is activated
    ''' </summary>
    ''' <param name="handle">handle of the window whose state</param>
    Public Function AcceleratorsAreVisible(ByVal handle As IntPtr) As Boolean
        Dim result As Int32 = SendMessage(handle, WM_QUERYUISTATE, 0, 0)
        ' This compares the whole flag word, not a single bit. Only 0 (no flags) and 1 (focus
        ' hidden) count as visible. Any higher value, including one with flags above
        ' UISF_HIDEACCEL, counts as hidden.
        Return result < 2 ' (2 hides accelerators, 3 hides both accelerators and focus)
    End Function

    ''' <summary>
    ''' Display or hide keyboard accelerators
    ''' </summary>
    ''' <param name="handle">handle of the window whose state</param>
    Public Sub ShowAccelerators(ByVal handle As IntPtr, ByVal show As Boolean)
        ' if accelerators aren't active in the window then Paint ignore the WM_CHANGUISTATE message, so:
        ' locally activate accelerators
        Dim wParam As Int32 = UIS_CLEAR << 16 Or UISF_HIDEACCEL
        ' Action goes in the high word and flags in the low word; << binds tighter than Or. The
        ' first message is always &H20002. The second message below is &H20002 when show is
        ' True and &H10002 when it is False.
        SendMessage(handle, WM_CHANGEUISTATE, wParam, 0)
        wParam = IIF(show, UIS_CLEAR, UIS_SET) << 16 Or UISF_HIDEACCEL
        SendMessage(handle, WM_CHANGEUISTATE, wParam, 0)
    End Sub

    Public Function GetShortFileName(ByVal fileName As String) As String
        Dim builder As New StringBuilder(512)
        Dim shortLen As Int32 = GetShortPathName(fileName, builder, builder.Capacity)
        ' A zero return (failure) yields an empty string. A short path longer than the
        ' 512-character buffer returns a length the builder does not hold.
        Return builder.ToString.Substring(0, shortLen)
    End Function

    Public Function GetSerialNumber(ByVal path As String) As Int32
        ' A bare drive such as "C:" becomes "C:\", since a volume root path must end in a
        ' backslash.
        If System.Text.RegularExpressions.Regex.IsMatch(path, "^\w:$") Then path &= "\"
        Dim serial As Int32 = 0
        Dim max As Int32 = 0
        Dim flags As Int32 = 0
        ' serial starts at 0, and that is what is returned if the call leaves it untouched.
        GetVolumeInformation(path, Nothing, 256, serial, max, flags, Nothing, 256)
        Return serial
    End Function

    Public Sub WaitUntilInputFocus()
        ' This blocks the calling thread, polling every 500 ms, with no timeout. It keeps looping
        ' while this thread's active window differs from the system foreground window.
        Do While GetActiveWindow() <> GetForegroundWindow()
            System.Threading.Thread.Sleep(500)
        Loop
    End Sub

    Public Function GetForegroundProcessID() As Int32
        Dim currentPID As Int32 = 0
        Dim wHandle As Int32

        wHandle = GetForegroundWindow()
        ' If there is no foreground window, the call finds no process and currentPID stays 0.
        GetWindowThreadProcessId(wHandle, currentPID)
        Return currentPID
    End Function

    ''' <summary>
    ''' Retrieves the power status of the system.
    ''' </summary>
    ''' <returns></returns>
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Interoperability", "CA1401", Justification:="System power status should be available to caller (C#)")>
    Public Function GetPowerInfo() As SYSTEM_POWER_STATUS
        Dim pwstatus As New SYSTEM_POWER_STATUS()
        Dim result As Boolean = GetSystemPowerStatus(pwstatus)
        ' Callers must check for Nothing, which is returned when the system call fails.
        If result Then Return pwstatus Else Return Nothing
    End Function

    ' ************************************************ Animation ****************************************************
    Private lastCallTime As Date = Date.MinValue

    Sub New()
        ' A module constructor runs once, before any member of the module is first used. ACM_OPEN
        ' therefore holds its final value before any animation call. With one-byte default
        ' characters it takes the ANSI message number (WM_USER + 100); otherwise it takes the wide
        ' one (WM_USER + 103).
        If Marshal.SystemDefaultCharSize = 1 Then
            ACM_OPEN = WM_USER + 100
        Else
            ACM_OPEN = WM_USER + 103
        End If
    End Sub

    ' ************************************************ Animation methods ************************************
    Public Sub LoadCommonControlsLib()
        ' The Static flag makes the initialisation run at most once per process.
        Static commonControlsLoaded As Boolean
        If Not commonControlsLoaded Then
            Dim ex As APIWrappers.InitCommonControlsEx
            ' The value 8 is the two Int32 fields of InitCommonControlsEx. The field order must
            ' stay size first, then class flags.
            ex.AnimSize = 8 ' length of the structure INITCOMMONCONTROLSEX
            ex.AnimICC = ICC_ANIMATE_CLASS ' value needed to load Animation controls
            InitCommonControls(ex)
            commonControlsLoaded = True
        End If
    End Sub

    Public Sub UnloadAnimation(ByVal hWnd As HandleRef)
        StopPlay(hWnd)
        ' An ACM_OPEN with a zero lParam closes the current clip. Playback is stopped first so the
        ' control is idle when the clip goes away.
        Dim lres As Int32 = SendMessage(hWnd, ACM_OPEN, 0, 0)
    End Sub

    ''' <summary>
    ''' SendMessageW is declared Unicode, so fileName reaches the control as a UTF-16 string.
    ''' </summary>
    Public Sub LoadAnimation(ByVal hWnd As HandleRef, ByVal fileName As String)
        ' lparam must be a Unicode string
        'the ACM_OPEN message should be sent before setting other animation properties
        Dim lres As Int32 = SendMessageW(hWnd, ACM_OPEN, 0, fileName)
    End Sub

    ''' <summary>
    ''' lParam packs startPos into the low word and endPos into the high word. For example, startPos
    ''' 2 and endPos 10 give 10 * &amp;H10000 + 2 = 655362. The defaults 0 and -1 give
    ''' &amp;HFFFF0000, and a high word of -1 means play to the last frame. An endPos above 32767
    ''' does not fit the signed high word.
    ''' </summary>
    Public Sub StartPlay(ByVal hWnd As HandleRef, Optional ByVal repeat As Int32 = -1, Optional ByVal startPos As Int32 = 0, Optional ByVal endPos As Int32 = -1)
        ' This function starts playing an AVI clip
        ' Parameters
        '    hWnd - handle of the animation control
        '    repeat - repeat count, 1 to n playing, -1 plays indefinately
        '    startPos - start frame (lower order word of lParam)
        '    endPos - stop frame (higher order word of lParam)
        Dim lres As Int32 = SendMessage(hWnd, ACM_PLAY, repeat, (endPos * &H10000) + startPos) ' start playing the video
    End Sub

    Public Sub StopPlay(ByVal hWnd As HandleRef)
        Dim lres As Int32 = SendMessage(hWnd, ACM_STOP, 0, 0)
    End Sub

    ''' <summary>
    ''' Plays specified sound file, it can be either local or in a shared location
    ''' </summary>
    ''' <param name="fileWaveFullPath">Path to wav file</param>
    Public Sub PlayWaveFile(ByVal fileWaveFullPath As String)
        ' No SND_ASYNC flag means synchronous play: the call returns only when the file finishes.
        PlaySound(fileWaveFullPath, 0, SND_FILENAME)
    End Sub

    ''' <summary>
    ''' The wave that PlayWaveResource last started. PlaySound reads it while the sound plays, after
    ''' the call has returned, so it stays pinned until the next wave starts.
    ''' </summary>
    Private PlayingWave As GCHandle

    ''' <summary>
    ''' Plays given resource as a wav file (from My.Resources)
    ''' </summary>
    ''' <param name="WaveResourceName">Resource Wav name to play</param>
    Public Sub PlayWaveResource(ByVal WaveResourceName As String)
        Dim lockedRS As IO.Stream
        ' The manifest name is the assembly name, a dot and the given name. For example, assembly
        ' "Asm" and "ding.wav" give "Asm.ding.wav". A missing resource returns silently.
        Dim ResWaveName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name.ToString()
        lockedRS = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResWaveName & "." & WaveResourceName)
        If lockedRS Is Nothing Then Exit Sub
        ' A VB array bound is an upper index, so this array is one byte longer than the stream.
        ' The extra byte stays zero.
        Dim memRS As Byte() = New Byte(CType(lockedRS.Length, Int32)) {}
        lockedRS.Read(memRS, 0, CType(lockedRS.Length, Int32))
        Dim lastWave As GCHandle = PlayingWave
        PlayingWave = GCHandle.Alloc(memRS, GCHandleType.Pinned)
        PlaySound(memRS, 0, SND_MEMORY Or SND_ASYNC)
        ' Starting this wave has stopped the last one, so its bytes may now move or go.
        If lastWave.IsAllocated Then lastWave.Free()
    End Sub

    ' ************************************************ wav Constants ********************************************************
    ' Return sounds available ver. 6.3.9600.18951
    ' C:\Windows\Media          "Chimes.wav"            "chimes.wav"
    '                           "Windows Ding!.wav"     "Windows XP Ding.wav"
    '                           "Windows Logoff Sound.wav"
    '                           "Windows Logon Sound.wav"
    '                           "Windows Notify Calendar.wav"
    '                           "Windows Notify Email.wav"
    Public Sub PlayWaveSystem(ByVal SystemWaveName As String)
        ' With SND_NODEFAULT, an unknown alias plays nothing instead of the default sound.
        ' SND_ASYNC returns at once.
        PlaySound(SystemWaveName, 0, SND_ALIAS Or SND_NODEFAULT Or SND_ASYNC)
    End Sub

    Friend Function ControlFromPoint(ByVal x As Integer, ByVal y As Integer) As Control
        Dim handle As IntPtr
        ' WindowFromPhysicalPoint exists only from major version 6. The Declare binds on first
        ' call, so this branch keeps older systems from calling it.
        If Environment.OSVersion.Version.Major >= 6 Then
            ' vista and over
            Dim pt As POINTAPI
            pt.X = x
            pt.Y = y
            handle = WindowFromPhysicalPoint(pt)
        Else
            ' XP and lower
            handle = WindowFromPoint(x, y)
        End If
        ' Returns Nothing when the window under the point is not a control in this process.
        Return Control.FromHandle(handle)
    End Function

    ''' <summary>
    ''' Simulates the pressing of the WhatsThisHelp button by activating the form
    ''' </summary>
    ''' <param name="handle"></param>
    Public Sub WhatsThisMode(ByVal handle As IntPtr)
        ' PostMessage queues the command and returns without waiting for the form to enter help
        ' mode.
        PostMessage(handle, WM_SYSCOMMAND, SC_CONTEXTHELP, 0)
    End Sub

    ''' <summary>
    ''' Shows tooltip and whathis help
    ''' </summary>
    ''' <param name="helpFile">help file</param>
    ''' <param name="helpContextID">context string or integer of help file</param>
    ''' <param name="whatsThisHelpID"></param>
    ''' <param name="showWhatsThisHelp">show tooltip or whathat is help</param>
    Public Sub ShowHelp(ByVal handle As IntPtr, ByVal helpFile As String,
                        ByVal helpContextID As Int32, ByVal whatsThisHelpID As Int32,
                        ByVal showWhatsThisHelp As Boolean)

        ' some component also show help when not needed, so, ignore calls different from human
        If DateTime.Now.Subtract(lastCallTime).TotalMilliseconds < 250 Then Exit Sub
        ' Calls within 250 ms of the previous one are dropped. lastCallTime starts at
        ' Date.MinValue, so the first call always passes. The time is stored before the file
        ' checks, so rejected calls also restart the window.
        lastCallTime = DateTime.Now

        ' A Nothing helpFile throws here. An empty one just returns.
        If helpFile.Length = 0 Then Exit Sub

        ' The .chm test accepts an optional "::/topic" suffix in any case, such as
        ' "app.chm::/intro.htm". Any other extension throws.
        If EndsWithAnyOf(helpFile, New String() {".hlp"}) Then
            If showWhatsThisHelp Then
                If whatsThisHelpID <> 0 Then WinHelpShow(handle, HELP_CONTEXTPOPUP, helpFile, whatsThisHelpID)
            Else
                If helpContextID = 0 Then
                    WinHelpShow(handle, HELP_FINDER, helpFile, 0)
                Else
                    WinHelpShow(handle, HELP_CONTEXT, helpFile, helpContextID)
                End If
            End If
        ElseIf System.Text.RegularExpressions.Regex.IsMatch(helpFile, "\.chm(\s*::/.+)?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            If showWhatsThisHelp Then
                If whatsThisHelpID <> 0 Then
                    Dim textPopupMargins As Int32 = 5
                    Dim popup As New HH_POPUP()
                    popup.rcMargins.Top = textPopupMargins
                    popup.rcMargins.Left = textPopupMargins
                    ' These third and fourth fields are what the native side reads as the right
                    ' and bottom margins, so all four margins are 5 pixels.
                    popup.rcMargins.Width = textPopupMargins
                    popup.rcMargins.Height = textPopupMargins
                    ' -1 takes the default text and background colours; 0 would be black on black.
                    popup.clrForeground = -1
                    popup.clrBackground = -1
                    popup.idString = whatsThisHelpID
                    popup.pt = GetPopupPosition(handle)
                    ' cbStruct must be the marshalled size, which counts the string fields as
                    ' pointers.
                    popup.cbStruct = Marshal.SizeOf(popup)
                    HTMLHelpPopUp(handle, helpFile, HH_DISPLAY_TEXT_POPUP, popup)
                End If
            Else
                If helpContextID = 0 Then
                    HtmlHelpShow(handle, HH_DISPLAY_TOC, helpFile, 0)
                Else
                    HtmlHelpShow(handle, HH_HELP_CONTEXT, helpFile, helpContextID)
                End If
            End If
        Else
            Throw New Exception("Unsupported help file extension")
        End If
    End Sub

    ''' <summary>
    ''' shows a help topic in .hlp file
    ''' </summary>
    ''' <param name="handle"></param>
    ''' <param name="helpCommand"></param>
    ''' <param name="helpFile"></param>
    ''' <param name="contextID">ID or Key of topic</param>
    ''' <remarks>WinHelp does not access web locations</remarks>
    Public Sub WinHelpShow(ByVal handle As IntPtr, ByVal helpCommand As Int32, ByVal helpFile As String, ByVal contextID As Int32)
        Try
            WinHelp(handle, helpFile, helpCommand, contextID)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub WinHelpShow(ByVal handle As IntPtr, ByVal helpCommand As Int32, ByVal helpFile As String, ByVal key As String)
        Try
            WinHelp(handle, helpFile, helpCommand, New StringBuilder(key))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' show HTML Compiled Helpfiles (chm)
    ''' </summary>
    ''' <param name="handle"></param>
    ''' <param name="helpCommand"></param>
    ''' <param name="helpFile"></param>
    ''' <param name="contextID">ID or Key of topic to display</param>
    Public Sub HtmlHelpShow(ByVal handle As IntPtr, ByVal helpCommand As Int32, ByVal helpFile As String, ByVal contextID As Int32)
        HTMLHelp(handle, helpFile, helpCommand, contextID)
    End Sub

    Private Function GetPopupPosition(ByVal hWndCaller As IntPtr) As POINTAPI
        Dim rectCaller As New RECT
        Dim rectPopup As New POINTAPI
        If GetWindowRect(hWndCaller, rectCaller) Then
            rectPopup.X = rectCaller.Left
            ' The RECT fields hold right and bottom here, so (Height - Top) is the window height.
            ' For Top 100 and bottom 300, Y = 100 + 5 + 100 = 205, which is 5 pixels below the
            ' middle. If GetWindowRect fails, the point stays 0,0.
            rectPopup.Y = rectCaller.Top + 5 + (rectCaller.Height - rectCaller.Top) \ 2
        End If
        Return rectPopup
    End Function

    ''' <summary>
    ''' Checks whether the 'testChar' indicates the leading byte in a two-byte character
    ''' </summary>
    ''' <param name="testChar">The character to be tested</param>
    ''' <returns>true if the 'testChar' is a lead byte; false otherwise</returns>
    Public Function IsDBCSLeadingByte(ByVal testChar As Byte) As Boolean
        Return APIWrappers.IsDBCSLeadByte(testChar)
    End Function

    ''' <summary>
    ''' Checks whether the 'value' string contains a double-byte character
    ''' </summary>
    Public Function IsDBCSString(ByVal value As String) As Boolean
        For Each testChar As Char In value
            ' Encoding.Default is the system ANSI code page, and only the first byte of each
            ' character is tested. A single-byte code page never reports a lead byte. An empty
            ' string returns False, and Nothing throws.
            Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(CStr(testChar))
            If IsDBCSLeadingByte(bytes(0)) Then Return True
        Next
        Return False
    End Function

    Public Function DBCSCharCount(ByVal value As String) As Integer
        Dim result As Integer = 0
        For Each testChar As Char In value
            Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(CStr(testChar))
            ' This counts characters whose ANSI form starts with a lead byte, not bytes. For
            ' example, two double-byte characters among ASCII letters give 2.
            If IsDBCSLeadingByte(bytes(0)) Then result += 1
        Next
        Return result
    End Function

    Friend Sub SetListBoxFocusedIndex(ByVal listboxHwnd As IntPtr, ByVal index As Int32)
        ' An lParam of 1 scrolls only until the item is at least partially visible.
        SendMessage(listboxHwnd, LB_SETCARETINDEX, index, 1)
    End Sub


    'Form manipulation
    Public Function GetForegroundForm() As Integer
        Return GetForegroundWindow()
    End Function

    Public Sub SetForegroundForm(ByVal handle As Integer)
        SetForegroundWindow(handle)
    End Sub


    Friend Function ForceForegroundWindow(ByVal hWnd As Int32) As Boolean
        'This function forces a form to be the foreground window by
        'attaching to the input of the thread that owns the current
        'foreground window before calling SetForegroundWindow.
        If (hWnd = GetForegroundWindow) Then Return True
        ' A window that is already in the foreground returns True without the ShowWindow calls
        ' below.
        Dim retval As Int32, foreThread As Int32, appThread As Int32
        ' GetWindowThreadProcessId returns the thread id. The process id argument is a discarded
        ' literal.
        foreThread = APIWrappers.GetWindowThreadProcessId(APIWrappers.GetForegroundWindow, 0)
        appThread = APIWrappers.GetWindowThreadProcessId(hWnd, 0)
        If foreThread <> appThread Then
            ' Attaching the input queues lets SetForegroundWindow succeed across threads. -1 is
            ' nonzero, meaning attach, and the 0 call below must always undo it.
            Call APIWrappers.AttachThreadInput(foreThread, appThread, -1)
            retval = APIWrappers.SetForegroundWindow(hWnd)
            Call APIWrappers.AttachThreadInput(foreThread, appThread, 0)
        Else
            retval = APIWrappers.SetForegroundWindow(hWnd)
        End If

        ' A minimized window is restored; any other window is just shown.
        If APIWrappers.IsIconic(hWnd) <> 0 Then
            APIWrappers.ShowWindow(hWnd, APIWrappers.SW_RESTORE)
        Else
            APIWrappers.ShowWindow(hWnd, APIWrappers.SW_SHOW)
        End If
        ' The result reflects only SetForegroundWindow, not ShowWindow.
        Return retval <> 0
    End Function

    Friend Function GetOwnerWindowHandle(ByVal hWnd As Int32) As Int32
        ' Returns 0 for a window with no owner.
        Return APIWrappers.GetWindow(hWnd, APIWrappers.GW_OWNER)
    End Function

    ''' <summary>
    ''' Draws a line on a form or other object for high speed
    ''' </summary>
    ''' <param name="handle">A handle to a form, PictureBox, Other type controls</param>
    ''' <param name="p1">Start point</param>
    ''' <param name="p2">End point</param>
    ''' <param name="netColor">System.Drawing.Color system object</param>
    ''' <param name="drawMode">Drawing style VB6 - DrawMode Property.VBRUN.DrawModeConstants</param>
    ''' <param name="penStyle">Pen style VB6 - DrawStyle Property.</param>
    ''' <param name="options"> It is optional graphics options.VBRUN.GraphicsOptions</param>
    ''' <param name="penSize">Pen size in pixels.</param>
    Public Sub DrawLine(ByVal handle As IntPtr, ByVal p1 As Point, ByVal p2 As Point, _
                        ByVal netColor As System.Drawing.Color, ByVal drawMode As Int32, _
                        ByVal penStyle As Int32, ByVal options As GraphicsOptions, _
                        Optional ByVal penSize As Int32 = 1)
        Dim grp As Graphics = Graphics.FromHwnd(handle)
        DrawLine(grp, p1, p2, netColor, drawMode, penStyle, options, penSize)
    End Sub

    ''' <summary>
    ''' Draws a line on a form or other object for high speed
    ''' </summary>
    ''' <param name="grp">A Graphics object</param>
    ''' <param name="p1">Start point</param>
    ''' <param name="p2">End point</param>
    ''' <param name="netColor">System.Drawing.Color system object</param>
    ''' <param name="drawMode">Drawing style VB6 - DrawMode Property.VBRUN.DrawModeConstants</param>
    ''' <param name="penStyle">Pen style VB6 - DrawStyle Property</param>
    ''' <param name="options">Graphics options</param>
    Public Sub DrawLine(ByVal grp As Graphics, ByVal p1 As Point, ByVal p2 As Point, _
                        ByVal netColor As System.Drawing.Color, ByVal drawMode As Int32, _
                        ByVal penStyle As Int32, ByVal options As GraphicsOptions, _
                        Optional ByVal penSize As Int32 = 1)
        Dim hDC As IntPtr = grp.GetHdc
        ' The converted colour feeds both the pen and the fill brush.
        Dim oldColor As Int32 = VB6Support.ToOleColor6(netColor)
        ' SetROP2 returns the previous mix mode, which is restored before the DC is released.
        Dim oldP As Int32 = SetROP2(hDC, drawMode)
        Dim p As IntPtr = CreatePen(penStyle, penSize, oldColor)
        ' The previous pen is kept because a pen cannot be deleted while it is selected. It is
        ' reselected before DeleteObject.
        Dim oldPen As IntPtr = SelectObject(hDC, p)

        ' BoxFilled is tested first, so when both flags are set the box is filled.
        If (options And GraphicsOptions.BoxFilled) <> 0 Then
            ' filled box
            Dim hBrush As IntPtr = CreateSolidBrush(oldColor)
            ' The filled box uses only the brush and region, so the pen draws no outline.
            Dim hPrevBrush As IntPtr = SelectObject(hDC, hBrush)
            Dim hRgn As IntPtr = CreateRectRgn(p1.X, p1.Y, p2.X, p2.Y)
            FillRgn(hDC, hRgn, hBrush)
            DeleteObject(hRgn)
            SelectObject(hDC, hPrevBrush)
            DeleteObject(hBrush)
        ElseIf (options And GraphicsOptions.Box) <> 0 Then
            ' empty box
            Const NULL_BRUSH As Int32 = 5
            ' NULL_BRUSH is stock number 5, so Rectangle draws only the outline. Stock objects are
            ' never deleted.
            Dim hPrevBrush As IntPtr = SelectObject(hDC, GetStockObject(NULL_BRUSH))
            Rectangle(hDC, p1.X, p1.Y, p2.X, p2.Y)
            SelectObject(hDC, hPrevBrush)

        Else
            ' just lines
            MoveToEx(hDC, p1.X, p1.Y, 0)
            ' A value of 0 for the last MoveToEx argument means the old position is not returned.
            ' LineTo stops short of the end point.
            LineTo(hDC, p2.X, p2.Y)
        End If

        ' restore previous state
        SelectObject(hDC, oldPen)
        ' Order matters: the old pen is reselected above before the new one is deleted.
        DeleteObject(p)
        SetROP2(hDC, oldP)
        ' The DC is released last, after every GDI object is restored, so the Graphics object
        ' becomes usable again.
        grp.ReleaseHdc(hDC)
    End Sub

    Public Function GetFormImage(ByVal frm As Form) As Bitmap
        Using g As Graphics = frm.CreateGraphics()
            ' Passing the form's Graphics gives the bitmap the form's resolution. The caller owns
            ' and must dispose the returned bitmap.
            Dim retImg As New Bitmap(frm.ClientSize.Width, frm.ClientSize.Height, g)
            Using bmpG As Graphics = Graphics.FromImage(retImg)
                Dim hBMPDC As IntPtr = bmpG.GetHdc()
                Dim hFormDC As IntPtr = g.GetHdc()
                ' Only the client area is copied. Both DCs are released before their Graphics
                ' objects are disposed.
                BitBlt(hBMPDC, 0, 0, frm.ClientSize.Width, frm.ClientSize.Height, hFormDC, 0, 0, APIWrappers.SRCCOPY)
                g.ReleaseHdc(hFormDC)
                bmpG.ReleaseHdc(hBMPDC)
            End Using
            Return retImg
        End Using
    End Function

End Module
