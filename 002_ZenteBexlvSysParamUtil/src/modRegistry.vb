''' <summary>
''' These declarations use the ANSI (A) entry points, so strings pass through the system code page
''' and data sizes are counted in bytes.
''' </summary>
Module modRegistry

    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (
        ByVal hKey As Integer,
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpSubkey As String,
        ByVal ulOptions As Integer,
        ByVal samDesired As Integer,
        ByRef phkResult As Integer) As Integer

    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer

    ''' <summary>
    ''' The two RegQueryValueEx overloads differ only in lpData: an Integer buffer for DWORD values
    ''' and a String buffer for text. The compiler picks one from the argument passed.
    ''' </summary>
    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (
            ByVal hKey As Integer,
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpValueName As String,
            ByVal lpReserved As Integer,
            ByRef lpType As Integer,
            ByRef lpData As Integer,
            ByRef lpcbData As Integer) As Integer

    'this overload reads String type registry entries
    Public Declare Function RegQueryValueEx Lib "advapi32.dll" Alias "RegQueryValueExA" (
            ByVal hKey As Integer,
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpValueName As String,
            ByVal lpReserved As Integer,
            ByRef lpType As Integer,
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpData As String,
            ByRef lpcbData As Integer) As Integer

    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (
        ByVal hKey As Integer,
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpSubkey As String,
        ByVal Reserved As Integer,
        ByVal lpClass As Integer,
        ByVal dwOptions As Integer,
        ByVal samDesired As Integer,
        ByVal lpSecurityAttributes As Integer,
        ByRef phkResult As Integer,
        ByRef lpdwDisposition As Integer) As Integer


    'this overload ist used if constructing a new registry entry that is of DWORD integer type
    Public Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (
            ByVal hKey As Integer,
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpValueName As String,
            ByVal Reserved As Integer,
            ByVal dwType As Integer,
            ByRef lpData As Integer,
            ByVal cbData As Integer) As Integer

    'this overload ist used if constructing a new registry entry that is of String type
    Public Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (
            ByVal hKey As Integer,
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpValueName As String,
            ByVal Reserved As Integer,
            ByVal dwType As Integer,
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpData As String,
            ByVal cbData As Integer) As Integer

    ''' <summary>
    ''' The created handle is only closed here. SetRegistryValue reopens the key with KeyWrite to
    ''' store values.
    ''' </summary>
    Public Sub CreateRegistryKey(key As Integer, name As String)
        Dim lhSys = New Integer
        Dim lDisp = New Integer

        If (RegCreateKeyEx(key, name, 0, 0, 0, 0, 0, lhSys, lDisp) = 0) Then
            NewLogThis("RegCreateKeyEx returned 0 for keyname: " & name, "SysParam")
        End If
        RegCloseKey(lhSys)
    End Sub

    ''' <summary>
    ''' Per-user settings key of this version. OldRegKey in clsSysParamUtil holds the older
    ''' version's key.
    ''' </summary>
    Public Const MyRegKey As String = "Software\Lockview5\Settings"

    Public Const StandardRightsWrite As Integer = &H20000
    ''' <summary>
    ''' Read control 0x20000 + query value 0x1 + enumerate subkeys 0x8 + notify 0x10 = 0x20019.
    ''' </summary>
    Public Const KeyRead As Int32 = &H20019
    Public Const ReadControl As Int32 = &H20000
    Public Const KeyQueryValue As Short = &H1
    Public Const KeyEnumerateSubKeys As Short = &H8
    Public Const KeyNotify As Short = &H10
    Public Const Synchronize As Int32 = &H100000
    Public Const KeySetValue As Short = &H2
    Public Const KeyCreateSubKey As Short = &H4
    ''' <summary>
    ''' Read control 0x20000 + set value 0x2 + create subkey 0x4 = 0x20006.
    ''' </summary>
    Public Const KeyWrite As Int32 = &H20006

    Public Const KeyAllAccess As Short = &H3F
    Public Const ErrorSuccess As Integer = 0
    ''' <summary>
    ''' Returned when the key or value name does not exist.
    ''' </summary>
    Public Const ErrorKeyNotFound As Short = 2
    Public Const ErrMoreData As Short = 234

    Public Const RegSz As Short = 1 ' Unicode nul terminated String
    Public Const RegDword As Short = 4 ' 32 Bit
    Public Const RegOpenedExistingKey As Short = 2

End Module
