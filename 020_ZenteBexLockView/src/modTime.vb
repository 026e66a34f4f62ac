' Builds and looks up display names of time zones for the lock view. GetTzNameArray gathers names
' from the Windows registry time zone keys, or from the runtime's own zone list when those keys
' are absent. It sorts them by the bias that the lvupdate module reports for each name.
' GetTzNameFromBias searches that list for an hour offset and falls back to MakeTzNameFromBias,
' which formats a bare "(UTC±hh:00)" name. The obsolete members only forward to the same-named
' members in lvupdate.modTime.
Imports Microsoft.Win32
Imports ZenteBex.lvSysParamUtil
Imports DorteTia.VB6Library
Imports ZenteBex.lvupdate

Public Module modTime
    Private Const WindowsTimezonesSubkey As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Time Zones"
    ''' <summary>
    ''' Returns the same fixed date on each call, built fresh by DateSerial.
    ''' </summary>
    Function lvMinDate() As Date
        lvMinDate = DateSerial(2006, 6, 6)
    End Function
    <Obsolete("Since 5.6.8")>
    Private Sub SetAllLocksToDefaultTz(ByVal name As String, ByVal bias As Short)
        ZenteBex.lvupdate.modTime.SetAllLocksToDefaultTz(name, bias)
    End Sub
    <Obsolete("Since 5.6.8")>
    Public Function GetDefaultTzName() As String
        GetDefaultTzName = ZenteBex.lvupdate.modTime.GetDefaultTZname
    End Function
    <Obsolete("Since 5.6.8")>
    Public Function GetTZbiasFromName(ByVal name As String) As Short
        GetTZbiasFromName = ZenteBex.lvupdate.modTime.GetTzBiasFromName(name)
    End Function
    Function GetTzNameArray() As String()
        ' Using disposes the key on both return paths. OpenSubKey returns Nothing when the key
        ' does not exist, which selects the fallback below.
        Using regKey = Registry.LocalMachine.OpenSubKey(WindowsTimezonesSubkey)
            If regKey Is Nothing Then
                ' No Windows time zone keys (Mono): this system's zones, named as Windows names its own,
                ' e.g. "(UTC-05:00) America/New_York".
                Return TimeZoneInfo.GetSystemTimeZones().Select(Function(z) $"(UTC{If(z.BaseUtcOffset = TimeSpan.Zero, "", If(z.BaseUtcOffset < TimeSpan.Zero, "-", "+") & z.BaseUtcOffset.ToString("hh\:mm"))}) {z.Id}").
                    OrderBy(Function(tzName) GetTZbiasFromName(tzName)).ToArray()
            End If
            Dim subKeyNames = regKey.GetSubKeyNames()
            ' Each subkey yields a name from clsSysParamUtil. Blank results are dropped and
            ' apostrophes become underscores, so sorting by GetTZbiasFromName sees the edited
            ' names.
            Return subKeyNames.Select(Function(key) clsSysParamUtil.GetTzNameFromRegKey(WindowsTimezonesSubkey, key)). _
                Where(Function(tzName) Not String.IsNullOrWhiteSpace(tzName)). _
                Select(Function(tzName) tzName.Replace("'", "_")). _
                OrderBy(Function(tzName) GetTZbiasFromName(tzName)).ToArray()
        End Using
    End Function
    <Obsolete("Since 5.6.8")>
    Public Sub SetDefaultTimeZone()
        ZenteBex.lvupdate.modTime.SetDefaultTimeZone()
    End Sub
    Function GetTzNameFromBias(ByVal zone As Short) As String
        Dim TzName() As String
        Dim i As Short
        Dim gotUS As Boolean
        Dim gtName As String = ""
        Dim LookName As String = ""
        Dim NamePrefix As String = ""
        Dim lsthit As Integer = 0

        Try
            TzName = GetTzNameArray()
            lsthit = lsthit + 1
            ' Characters 2 to 4 of the first sorted name, e.g. "UTC" from "(UTC-12:00) ...", form
            ' the zero-offset pattern "(UTC)".
            NamePrefix = Mid(TzName(0), 2, 3)

            lsthit = lsthit + 1
            If zone = 0 Then
                LookName = "(" & NamePrefix & ")"
            ElseIf zone < 0 Then
                ' The bias is read as whole hours with the minutes always ":00", so -5 gives
                ' "-05:00" and 3 gives "+03:00".
                LookName = "-" & Right("00" & VB6Methods.Abs6(zone), 2) & ":00"
            Else
                LookName = "+" & Right("00" & VB6Methods.Abs6(zone), 2) & ":00"
            End If

            i = 0
            gtName = ""
            lsthit = lsthit + 10
            ' The first name containing LookName is kept, but a later match with "US" at or after
            ' character 11 replaces it and ends the loop.
            While i < TzName.Length And gotUS = False
                If InStr(1, TzName(i), LookName) > 0 Then
                    If InStr(11, TzName(i), "US") > 0 Then
                        gotUS = True
                        gtName = TzName(i)
                    Else
                        If gtName = "" Then
                            gtName = TzName(i)
                        End If
                    End If
                End If
                i = i + 1
            End While
            lsthit = lsthit + i

            ' When nothing matched, the result is the formatted "(UTC±hh:00)" name, the same
            ' fallback any exception below takes.
            If gtName = "" Then
                gtName = MakeTzNameFromBias(zone)
            End If

            GetTzNameFromBias = gtName
        Catch ex As Exception
            LogThisIDE(ex)
            GetTzNameFromBias = MakeTzNameFromBias(zone)
        End Try
    End Function
    Function MakeTzNameFromBias(ByVal bias As Short) As String
        Dim tName As String = ""

        If bias < 0 Then
            tName = "(UTC-"
        Else
            tName = "(UTC+"
        End If

        ' Right keeps only the last two digits, so -7 gives "(UTC-07:00)" and 0 gives
        ' "(UTC+00:00)". A three-digit value would lose its leading digit.
        MakeTzNameFromBias = tName & Right("00" & VB6Methods.Abs6(bias), 2) & ":00)"
    End Function
End Module
