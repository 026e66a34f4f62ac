''' <summary>
''' Registry access in the shape of the advapi32 calls: Integer handles, error codes, and string
''' data whose size counts its terminator.
''' </summary>
Module modRegistry

    ' The advapi32 entry points are not there under Mono: these twins keep the same calls, handles,
    ' error codes and stored string terminator over Microsoft.Win32.Registry.
    Private ReadOnly OpenKeys As New Dictionary(Of Integer, RegistryKey)
    ''' <summary>
    ''' Incremented under the OpenKeys lock, so the first handle is 1 and 0 keeps meaning "nothing
    ''' opened" for callers that check it before closing.
    ''' </summary>
    Private LastHandle As Integer

    ''' <summary>
    ''' Any number other than the two root constants must be a handle still held in OpenKeys; an
    ''' unknown one makes the dictionary lookup throw. Root keys are never placed in OpenKeys.
    ''' </summary>
    Private Function RootKey(hKey As Integer) As RegistryKey
        If hKey = clsSysParamUtil.Hklm Then Return Registry.LocalMachine
        If hKey = clsSysParamUtil.Hkcu Then Return Registry.CurrentUser
        Return OpenKeys(hKey)
    End Function

    ''' <summary>
    ''' A null key from OpenSubKey or CreateSubKey is reported as ErrorKeyNotFound and leaves the
    ''' handle unchanged.
    ''' </summary>
    Private Function KeepHandle(k As RegistryKey, ByRef handle As Integer) As Integer
        If k Is Nothing Then Return ErrorKeyNotFound
        SyncLock OpenKeys
            LastHandle += 1
            OpenKeys(LastHandle) = k
            handle = LastHandle
        End SyncLock
        Return ErrorSuccess
    End Function

    Public Function RegOpenKeyEx(hKey As Integer, lpSubkey As String, ulOptions As Integer, samDesired As Integer, ByRef phkResult As Integer) As Integer
        ' Writability comes from the KeySetValue bit: KeyWrite &H20006 And &H2 gives 2, so
        ' writable; KeyRead &H20019 And &H2 gives 0, so read-only.
        Return KeepHandle(RootKey(hKey).OpenSubKey(lpSubkey, (samDesired And KeySetValue) <> 0), phkResult)
    End Function

    Public Function RegCloseKey(hKey As Integer) As Integer
        Dim k As RegistryKey = Nothing
        SyncLock OpenKeys
            ' Unknown handles, 0 included, are ignored and still report success.
            If OpenKeys.TryGetValue(hKey, k) Then OpenKeys.Remove(hKey) : k.Close()
        End SyncLock
        Return ErrorSuccess
    End Function

    ''' <summary>
    ''' A String lpData reads text values (terminator included, as lpcbData counts it); an Integer
    ''' one reads DWORD values.
    ''' </summary>
    Public Function RegQueryValueEx(hKey As Integer, lpValueName As String, lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Object, ByRef lpcbData As Integer) As Integer
        Dim v = OpenKeys(hKey).GetValue(lpValueName)
        ' A missing value reports the same code as a missing key, and callers treat both as "use
        ' the default".
        If v Is Nothing Then Return ErrorKeyNotFound
        If TypeOf lpData Is String Then
            Dim s = CStr(v) & vbNullChar
            ' When the value plus terminator does not fit in lpcbData, ErrMoreData is returned
            ' with lpData and lpcbData unchanged.
            If s.Length > lpcbData Then Return ErrMoreData
            lpData = s
            lpcbData = s.Length
        Else
            ' Any non-string lpData takes the DWORD path, and CInt throws on a stored value that
            ' is not numeric.
            lpData = CInt(v)
        End If
        Return ErrorSuccess
    End Function

    Public Function RegCreateKeyEx(hKey As Integer, lpSubkey As String, Reserved As Integer, lpClass As Integer, dwOptions As Integer, samDesired As Integer, lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
        Return KeepHandle(RootKey(hKey).CreateSubKey(lpSubkey), phkResult)
    End Function

    Public Function RegSetValueEx(hKey As Integer, lpValueName As String, Reserved As Integer, dwType As Integer, ByRef lpData As Object, cbData As Integer) As Integer
        If dwType = RegSz Then
            ' Left then TrimEnd removes the terminator the caller counted: "x" plus a null with
            ' cbData 2 stores "x".
            OpenKeys(hKey).SetValue(lpValueName, Left(CStr(lpData), cbData).TrimEnd(vbNullChar))
        Else
            OpenKeys(hKey).SetValue(lpValueName, CInt(lpData), RegistryValueKind.DWord)
        End If
        Return ErrorSuccess
    End Function

    Public Sub CreateRegistryKey(key As Integer, name As String)
        Dim lhSys = New Integer
        Dim lDisp = New Integer

        ' lhSys stays 0 if creation fails, so the close below is then a no-op.
        If (RegCreateKeyEx(key, name, 0, 0, 0, 0, 0, lhSys, lDisp) = ErrorSuccess) Then
            NewLogThis("RegCreateKeyEx returned 0 for keyname: " & name, "SysParam")
        End If
        RegCloseKey(lhSys)
    End Sub

    Public Const MyRegKey As String = "Software\Lockview5\Settings"

    Public Const StandardRightsWrite As Integer = &H20000
    Public Const KeyRead As Int32 = &H20019
    Public Const ReadControl As Int32 = &H20000
    Public Const KeyQueryValue As Short = &H1
    Public Const KeyEnumerateSubKeys As Short = &H8
    Public Const KeyNotify As Short = &H10
    Public Const Synchronize As Int32 = &H100000
    Public Const KeySetValue As Short = &H2
    Public Const KeyCreateSubKey As Short = &H4
    Public Const KeyWrite As Int32 = &H20006

    Public Const KeyAllAccess As Short = &H3F
    Public Const ErrorSuccess As Integer = 0
    Public Const ErrorKeyNotFound As Short = 2
    Public Const ErrMoreData As Short = 234

    Public Const RegSz As Short = 1 ' Unicode nul terminated String
    Public Const RegDword As Short = 4 ' 32 Bit
    Public Const RegOpenedExistingKey As Short = 2

End Module
