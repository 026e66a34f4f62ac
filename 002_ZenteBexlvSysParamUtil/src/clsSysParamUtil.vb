' Reads and writes application settings in two stores: a key=value Config.ini file in the per-user
' app data folder, and registry values reached through the advapi32-shaped functions in
' modRegistry. GetIni and SetIni scan the file's lines for a key matched without regard to case.
' The registry getters and setters all funnel into GetRegistryValue and SetRegistryValue, which
' open a key, read or write one value and close it while holding RegLock. Current settings live
' under MyRegKey in HKEY_CURRENT_USER, and TransferUserRegistry copies older ones there from
' OldRegKey in HKEY_LOCAL_MACHINE. ODBC data source settings are read from HKEY_LOCAL_MACHINE,
' while the DSN name and its password are kept in the ini file.
Imports System.IO
Imports Microsoft.Win32
Imports BrasaLorAppCommonData

Public Class clsSysParamUtil
    ''' <summary>
    ''' Returns the text after the first "=" on the first line whose key matches without regard to
    ''' case, for example key "dsn" on line "DSN=Main" gives iEq 4, Left gives "DSN" and Mid gives
    ''' "Main"; a missing file, no match or any exception returns [default].
    ''' </summary>
    Public Shared Function GetIni(key As String, Optional [default] As String = "") As String
        Try
            Dim fPath = GetIniFilePath()
            If File.Exists(fPath) Then
                Dim lines = File.ReadAllLines(fPath)
                If lines.Count > 0 Then
                    For Each l In lines
                        Dim iEq As Integer = InStr(l, "=")
                        ' iEq > 1 skips lines with no "=" and lines starting with "=", so an empty
                        ' key never matches.
                        If iEq > 1 Then
                            If UCase(Left(l, iEq - 1)) = UCase(key) Then
                                Return Mid(l, iEq + 1)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        Return [default]
    End Function
    Public Shared Function GetMachineValue(key As String, Optional [default] As String = "") As String
        Return GetIni(key, [default])
    End Function

    ''' <summary>
    ''' Replaces the first line whose key matches without regard to case, or adds the line after the
    ''' existing ones; there is no Try, so file errors reach the caller.
    ''' </summary>
    Public Shared Sub SetIni(key As String, val As String)
        Dim fPath = GetIniFilePath()
        Dim newline = $"{key}={val}" ' replace existing line or add a new one to the end.
        If File.Exists(fPath) Then
            Dim replaced As Boolean = False
            Dim lines = File.ReadAllLines(fPath)
            Dim ln As Integer = lines.Length
            If ln > 0 Then
                Dim index As Integer = 0
                While index < ln And Not replaced
                    Dim iEq As Integer = InStr(lines(index), "=")
                    If iEq > 1 Then
                        Dim existKey As String = Left(lines(index), iEq - 1)
                        If existKey.ToUpper = key.ToUpper Then
                            lines(index) = newline
                            replaced = True
                        End If
                    End If
                    index += 1
                End While
            End If
            If replaced Then
                File.WriteAllLines(fPath, lines)
            Else
                ln = lines.Length + 1
                ReDim Preserve lines(ln)
                lines(ln - 1) = newline
                File.WriteAllLines(fPath, lines)
            End If
        Else
            ' A new file gets the single line with no trailing line break.
            File.AppendAllText(fPath, newline)
        End If
    End Sub
    Public Shared Sub SetMachineValue(key As String, val As String)
        SetIni(key, val)
    End Sub

    <Obsolete()>
    Public Shared Function GetUserValue(key As String, [default] As String) As String
        Return GetRegistry(key, [default])
    End Function

    ''' <summary>
    ''' As Integer these predefined root handle numbers are negative, which keeps them apart from
    ''' the positive handles KeepHandle issues; RootKey maps them to LocalMachine and CurrentUser.
    ''' </summary>
    Public Const Hklm As Integer = &H80000002
    Public Const Hkcu As Integer = &H80000001
    ''' <summary>
    ''' Reads a string value from MyRegKey under HKEY_CURRENT_USER; failures are logged and give
    ''' [default].
    ''' </summary>
    Public Shared Function GetRegistry(key As String, Optional [default] As String = "") As String
        Try
            Return GetRegistryValue(Hkcu, MyRegKey, key, RegSz, [default])
        Catch ex As Exception
            NewLogThis(ex.ToString, "SysParam")
        End Try
        Return [default]
    End Function


    ''' <summary>
    ''' Sentinel default that lets callers tell a missing value from a stored one; a value stored as
    ''' exactly "NoExist" is also treated as missing.
    ''' </summary>
    Public Const NoExists As String = "NoExist"
    <Obsolete("Since v5.6.7 use GetRegistry()")>
    Public Shared Function GetRegistryNoExists(key As String, [default] As String) As String
        Try
            Dim regVal As String = GetRegistry(key, NoExists)
            ' A missing value is written back as [default], so the next read finds it stored.
            If regVal = NoExists Then
                regVal = [default]
                SetRegistry(key, regVal)
            End If
            Return regVal
        Catch ex As Exception
            Dim regVal As String = [default]
            NewLogThis(ex.ToString, "SysParam")
            Return regVal
        End Try
    End Function

    Private Shared Function ObsoleteKey(key As String) As Boolean
        ' Matched case-insensitively, so value names differing only in case are also skipped
        ' during transfer.
        Dim obsoleteKeys = {
                RegDsn, RegInstalledOn, RegManufPath, RegPresetPath, RegSuppressUSB,
                RegBackgroundPath}
        Return obsoleteKeys.Contains(key, StringComparer.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Copies each non-obsolete value from the old HKEY_LOCAL_MACHINE key into the current
    ''' HKEY_CURRENT_USER key as a string. It returns True when the old key is absent, and False on
    ''' any exception, leaving values copied before it in place.
    ''' </summary>
    Public Shared Function TransferUserRegistry() As Boolean
        Try
            Using old = My.Computer.Registry.LocalMachine.OpenSubKey(OldRegKey)
                If old IsNot Nothing Then
                    For Each k In old.GetValueNames
                        If Not ObsoleteKey(k) Then
                            Dim oldv = GetPreUpgradeLvRegSetting(k, NoExists)
                            ' Values that cannot be read come back as NoExists, including DWORD
                            ' reads, because the non-empty default passes through
                            ' GetRegistryValue, so they are not copied.
                            If oldv <> NoExists Then
                                SetRegistry(k, oldv)
                            End If
                        End If
                    Next
                    old.Close()
                End If
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function
    Private Shared Sub CreateUserKey()
        If Registry.CurrentUser.OpenSubKey(MyRegKey) Is Nothing Then
            Registry.CurrentUser.CreateSubKey(MyRegKey)
        End If
    End Sub

    ''' <summary>
    ''' Writes a string value under MyRegKey in HKEY_CURRENT_USER; SetRegistryValue creates the key
    ''' when it is missing, and exceptions are only logged.
    ''' </summary>
    Public Shared Sub SetRegistry(key As String, val As String)
        Try
            SetRegistryValue(Hkcu, MyRegKey, key, RegSz, val)
        Catch ex As Exception
            NewLogThis(ex.ToString, "SysParam")
        End Try
    End Sub

    ''' <summary>
    ''' Mono's registry loses the values of a key opened twice once either opening is closed, so
    ''' one thread at a time opens, reads or writes, and closes a key here.
    ''' </summary>
    Private Shared ReadOnly RegLock As New Object

    ''' <summary>
    ''' Returns [default] when the key cannot be opened or the value is missing. A string value has
    ''' its terminator removed. A DWORD value is returned as a decimal string, or as "0" on a failed
    ''' read when [default] is empty. An unsupported type returns [default].
    ''' </summary>
    Public Shared Function GetRegistryValue(key As Integer, name As String, val As String, type As Short, Optional [default] As String = "") As String
        Dim rc As Integer
        ' Handle stays 0 unless RegOpenKeyEx succeeds, which is what the Finally block tests
        ' before closing.
        Dim handle = New Integer
        Dim result = [default]
        Dim sizeWins = handle
        SyncLock RegLock
            Try
                'Open the open key (cannot WRITE to HKEY_LOCAL_MACHINE - may not have admin rights)
                rc = RegOpenKeyEx(key, name, 0, KeyRead, handle)
                ' This Return still passes through Finally and releases RegLock.
                If rc <> ErrorSuccess Then Return result

                Select Case type
                    Case RegSz '1024-character strings
                        Const maxBuffSize As Integer = 1024
                        sizeWins = maxBuffSize
                        result = Space(maxBuffSize)
                        Dim retCode = RegQueryValueEx(handle, val, 0, RegSz, result, sizeWins)

                        If retCode = ErrorSuccess Then
                            ' retCode = 0 means last call to regQueryValueExString was successful, 
                            ' so sizeWins now contains actual string length. Trim string and return.
                            If sizeWins > 0 Then
                                If Not Asc(Mid(result, sizeWins, 1)) = 0 Then  'sanity check for un-terminated string
                                    result = Left(result, sizeWins)
                                    NewLogThis($"Registry entry was not null terminated. Fixing: {name}\{val} = {result}", "SysParam")
                                    ' SetRegistryValue takes RegLock again on this same thread,
                                    ' which SyncLock allows, so the rewrite does not block.
                                    SetRegistryValue(key, name, val, RegSz, result)
                                Else
                                    Return Left(result, sizeWins - 1)
                                End If
                                Return result 'Windows maintians null string at the end, trim it out before returning to calling proc
                            Else
                                Return ""
                            End If

                        ElseIf retCode = ErrorKeyNotFound Then
                            Return [default]
                        Else
                            Throw New Exception($"Failed to RegQueryValueEx on {name}\{val}")
                        End If
                    Case RegDword '4
                        ' rc is reused as the DWORD buffer; its value comes back through the ByRef
                        ' Object parameter.
                        Dim errLong = RegQueryValueEx(handle, val, 0, RegDword, rc, 4)
                        If errLong = ErrorSuccess Then
                            NewLogThis("REG_DWORD errLong = 0 (good)", "SysParam")
                            Return CStr(rc)
                        ElseIf [default] = "" Then
                            NewLogThis("REG_DWORD errLong <> 0 (bad)", "SysParam")
                            Return "0"
                        End If
                    Case Else
                End Select

            Catch ex As Exception
                NewLogThis(ex.ToString, "SysParam")
            Finally
                If handle <> 0 Then
                    RegCloseKey(handle)
                End If
            End Try
        End SyncLock
        Return result
    End Function

    ''' <summary>
    ''' Opens the key for writing, creating it once if it is missing, then stores a string or a
    ''' DWORD. Open failures return silently; other errors, such as a non-numeric val for a DWORD,
    ''' are logged and not thrown.
    ''' </summary>
    Private Shared Sub SetRegistryValue(key As Integer, name As String, keyVal As String, type As Short, val As String)
        Dim retVal As Integer
        Dim oKey As Integer
        Dim sKey = ""

        SyncLock RegLock
            Try
                retVal = RegOpenKeyEx(key, name, 0, KeyWrite, oKey)
                If retVal <> ErrorSuccess Then
                    If retVal = ErrorKeyNotFound Then
                        CreateRegistryKey(key, name)

                        retVal = RegOpenKeyEx(key, name, 0, KeyWrite, oKey)
                        ' Exit Sub inside the Try still runs Finally, so the close is attempted on
                        ' every path.
                        If retVal <> ErrorSuccess Then Exit Sub
                    Else
                        Exit Sub
                    End If
                End If

                Select Case type
                    Case RegSz
                        ' The null terminator is added so the length passed counts it, as with the
                        ' native call; RegSetValueEx strips it again before storing.
                        sKey = (val + vbNullChar)
                        '1024-character strings
                        RegSetValueEx(oKey, keyVal, 0, type, sKey, sKey.Length)
                    Case RegDword
                        Dim lKey = CInt(val)
                        RegSetValueEx(oKey, keyVal, 0, type, lKey, 4)
                    Case Else
                        Throw New Exception("Unsupported value type")
                End Select
            Catch ex As Exception
                NewLogThis(ex.ToString, "SysParam")
            Finally
                ' oKey is 0 when no open succeeded, and RegCloseKey ignores handles it does not
                ' hold.
                RegCloseKey(oKey)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' With an empty dsn, GetDsnSubKey uses the DSN named in Config.ini, and the value is read from
    ''' HKEY_LOCAL_MACHINE under ODBC.INI.
    ''' </summary>
    Public Shared Function GetDatabaseUser(Optional dsn As String = "") As String
        Return GetDsnRegValue(dsn, SqlDatabaseUser)
    End Function


    Public Shared Function GetDatabaseServer(Optional dsn As String = "") As String
        Return GetDsnRegValue(dsn, LvDatabaseServer)
    End Function

    Public Shared Function GetDatabaseType(dsn As String) As String
        ' Reads the value named by the DSN under the "ODBC Data Sources" key; an empty result
        ' means the key or value was not found.
        Return GetRegistryValue(Hklm, OdbcIniKey & "ODBC Data Sources", dsn, RegSz)
    End Function

    Public Shared Function GetDatabaseTrust(Optional name As String = "") As String
        Return GetDsnRegValue(name, LvDatabaseTrustName)
    End Function

    Public Shared Function GetDatabaseName(Optional name As String = "") As String
        Return GetDsnRegValue(name, LvDatabaseName)
    End Function

    ''' <summary>
    ''' The password is stored in Config.ini under a key equal to the DSN name, so an empty name
    ''' first looks up the "DSN" entry and then reads the entry named by it.
    ''' </summary>
    Public Shared Function GetDatabasePassword(Optional name As String = "") As String
        If name = "" Then
            name = GetIni(IniDsn)
        End If
        Return GetIni(name)
    End Function

    Public Shared Sub SetDatabasePassword(name As String, pass As String)
        SetIni(name, pass)
    End Sub

    ''' <summary>
    ''' MaxConn and TcpPort are stored as DWORDs under the old key and every other name as a string,
    ''' so the read type is chosen by name; both come back as strings.
    ''' </summary>
    Public Shared Function GetPreUpgradeLvRegSetting(val As String, Optional [default] As String = "") As String
        Dim num As String
        If String.Equals(val, RegMaxConn, StringComparison.OrdinalIgnoreCase) Or
            String.Equals(val, RegTcpPort, StringComparison.OrdinalIgnoreCase) Then
            num = GetRegistryValue(Hklm, OldRegKey, val, RegDword, [default])
        Else
            num = GetRegistryValue(Hklm, OldRegKey, val, RegSz, [default])
        End If
        Return num
    End Function


    Public Shared Function GetMinutesTzBias() As Integer
        ' The DWORD comes back as a decimal string and CInt converts it; "300" is used when the
        ' value is absent.
        Return CInt(GetRegistryValue(Hklm, "SYSTEM\CurrentControlSet\Control\TimeZoneInformation", "Bias", RegDword, "300"))
    End Function

    Public Shared Function GetTzNameFromRegKey(key As String, subkey As Object) As String
        ' subkey is converted with CStr, so any value that converts to a string can name the zone
        ' subkey.
        Return GetRegistryValue(Hklm, key & "\" & CStr(subkey), "Display", RegSz, "")
    End Function

    Public Shared Function GetBrowserPathFromRegistry(browserName As String) As String
        ' The empty value name reads the key's default value.
        Return GetRegistryValue(Hklm,
            "SOFTWARE\Clients\StartMenuInternet\" & browserName & "\shell\open\command",
            "", RegSz, "")
    End Function
    Public Shared Function GetDsnRegValue(name As String, param As String) As String
        Return GetRegistryValue(Hklm, GetDsnSubKey(name), param, RegSz, "")
    End Function


    ''' <summary>
    ''' Value names under MyRegKey in HKEY_CURRENT_USER; the names listed in ObsoleteKey are not
    ''' transferred from the old key.
    ''' </summary>
    Public Const RegActiveOnly As String = "ActiveOnly"
    Public Const RegAutoRefresh As String = "AutoRefresh"
    Public Const RegBackgroundPath As String = "Background Path"
    Public Const RegBcpPrinter As String = "BCPPrinter"
    Public Const RegBcpUnlock As String = "BCPUnlock"
    Public Const RegCoeSleep As String = "COESleep"
    Public Const RegDateFormat As String = "Date Format"
    Public Const RegDsn As String = "DSN"
    Public Const RegInstalledOn As String = "InstalledOn"
    Public Const RegInstalledOnly As String = "InstalledOnly"
    Public Const RegManufPath As String = "ManufPath"
    Public Const RegMaxConn As String = "MaxConn"
    Public Const RegNotifyUnsync As String = "NotifyUnsync"
    Public Const RegPresetPath As String = "PresetPath"
    Public Const RegProxBits As String = "proxBits"
    Public Const RegProxFacility As String = "proxFacility"
    Public Const RegRpJoinWait As String = "RPJOINWAITSECS"
    Public Const RegRpResponseWait As String = "RPRESPONSEWAITSECS"
    Public Const RegShowBackground As String = "Show Background"
    Public Const RegShowShortcutBar As String = "Show Shortcut Bar"
    Public Const RegShowStatusBar As String = "Show Status Bar"
    Public Const RegSnPrefix As String = "SNPRE"
    Public Const RegSortBy As String = "Sort By"
    Public Const RegSsnDelay As String = "SSNDELAY"
    Public Const RegSuppressUSB As String = "SuppressUSB"
    Public Const RegPriralix As String = "PRIRALIX"
    Public Const RegTcpPort As String = "TcpPort"
    Public Const RegWizardMode As String = "Wizard Mode"
    Public Const RegXLog As String = "XLog"
    Public Const RegTrue As String = "True"
    Public Const RegFalse As String = "False"

    ''' <summary>
    ''' Keys used in Config.ini through GetIni and SetIni.
    ''' </summary>
    Public Const Ini2Gg As String = "2GG"
    Public Const Ini5Gg As String = "5GG"
    Public Const IniBcp As String = "BCP"
    Public Const IniDsn As String = "DSN"
    Public Const IniFalse As String = "False"
    Public Const IniInstalledAs As String = "InstalledAs"
    Public Const IniLockStyle As String = "LOCKSTYLE"
    Public Const IniLrap As String = "LRAP"
    Public Const IniMfName As String = "MFNAME"
    Public Const IniPrinterDpiX As String = "PRINTERDPI_X"
    Public Const IniPrinterDpiY As String = "PRINTERDPI_Y"
    Public Const IniRpBootWaitSecs As String = "RP_BOOT_WAIT_SECS"
    Public Const IniRpBaud As String = "RP_BAUD"
    Public Const IniTrue As String = "True"

    ''' <summary>
    ''' Pre-upgrade settings location under HKEY_LOCAL_MACHINE, read only by TransferUserRegistry
    ''' and GetPreUpgradeLvRegSetting.
    ''' </summary>
    Private Const OldRegKey As String = "Software\Lockview4\Settings"
End Class
