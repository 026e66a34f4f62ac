' Works out lock-local time and time-zone data from a default zone name kept in settings and from
' per-lock Time settings or SV07 state. Zone names are read from the Windows registry Time Zones
' key and sorted by the whole-hour bias parsed from their "(UTC±hh:mm)" prefix. SetDefaultTimeZone
' picks a name matching the machine's bias, stores it and writes it into every lock's jcObject,
' and GetDefaultTZname triggers this on first use. DortaTroTimeFromUTC and GetLockTzInfo fall back
' to the default zone's bias when a lock carries none. Offsets are whole hours, with DST counted
' as one extra hour.
Option Explicit On

Imports Microsoft.Win32
Imports ZenteBex.lvAppLogging
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvSysParamUtil
Imports System.Runtime.InteropServices
Imports ZenteBex.JColDLL
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library

''' <summary>
''' Managed layout of the Win32 TIME_ZONE_INFORMATION record; the name arrays marshal as 32 16-bit
''' units each, so InitializeUDT (through New(True)) must size them before the structure is passed
''' out.
''' </summary>
Public Structure TIME_ZONE_INFORMATION
  Implements ICloneable
  Public Bias As Integer 'Long
  <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32, ArraySubType:=UnmanagedType.I2)> _
  Public StandardName() As Short 'Char 64
  Public StandardDate As SYSTEMTIME
  Public StandardBias As Integer
  <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32, ArraySubType:=UnmanagedType.I2)> _
  Public DaylightName() As Short 'Char 64
  Public DaylightDate As SYSTEMTIME
  Public DaylightBias As Integer
  Public Sub New(dummyArg As Boolean)
    Me.New
    InitializeUDT
  End Sub
  Public Sub InitializeUDT

    ReDim StandardName(31)
    ReDim DaylightName(31)
  End Sub
  ''' <summary>
  ''' Assigning Me copies the value fields but leaves both arrays referenced, so each one is
  ''' replaced with the result of CloneArray6.
  ''' </summary>
  Public Function Clone() As TIME_ZONE_INFORMATION
    Clone = Me
    Clone.StandardName = CloneArray6(StandardName)
    Clone.DaylightName = CloneArray6(DaylightName)
  End Function
  Private Function System_ICloneable_Clone() As Object Implements ICloneable.Clone
    Return Clone()
  End Function
End Structure

Public Module modTime
  ''' <summary>
  ''' Hive handle, access mask, return code and value-type codes for the ANSI advapi32 calls below;
  ''' ERR_MORE_DATA is treated as success while enumerating.
  ''' </summary>
  Public Const HKLM As Int32 = &H80000002
  Public Const KEY_ALL_ACCESS As Int16 = &H3F  '63
  Public Const ERR_MORE_DATA As Int16 = &HEA '234
  Public Const REG_SZ As Int16 = 1
  Public Const REG_DWORD As Int16 = 4
  Public Declare Function RegOpenKeyEx Lib "advapi32.dll" _
    Alias "RegOpenKeyExA" ( _
       ByVal hKey As Int32, _
       ByVal lpSubkey As String, _
       ByVal ulOptions As Int32, _
       ByVal samDesired As Int32, _
       ByRef phkResult As Int32) As Int32

  Public Declare Function RegCloseKey Lib "advapi32.dll" _
    ( _
       ByVal hKey As Int32) As Int32
  Public Declare Function RegEnumKeyEx Lib "advapi32.dll" _
    Alias "RegEnumKeyExA" ( _
       ByVal hKey As Int32, _
       ByVal dwIndex As Int32, _
       ByVal lpName As String, _
       ByRef lpcbName As Int32, _
       ByVal lpReserved As Int32, _
       ByVal lpClass As String, _
       ByRef lpcbClass As Int32, _
       ByRef lpftLastWriteTime As FILETIME) As Int32

  Function InDST([date] As Date) As Boolean
  InDST = TimeZoneInfo.Local.IsDaylightSavingTime([date])
  End Function

  ''' <summary>
  ''' Overwrites, or creates, the Time sub-collection in every lock's jcObject with the given zone,
  ''' DST on and the fixed FirstSpring and LastFall values, then writes each row back by LockSN.
  ''' </summary>
  Sub SetAllLocksToDefaultTz(name As String, bias As Short)
  Try
    Dim jc As New jCollection
    Dim rds As ADORecordset
    rds = Db.ExecuteSqlRS("SELECT LockSN, jcObject FROM Locks")
    Do While Not rds.EOF
      jc.ZAP
      jc.importString(CStr(rds("JCObject").Value))
      If jc.Contains("Time") Then
        jc.qi("Time").qi("Timezone").i = CInt(bias)
        jc.qi("Time").qi("TimezoneName").st = name
        jc.qi("Time").qi("UseDST").i = 1
        jc.qi("Time").qi("FirstSpring").i = 7
        jc.qi("Time").qi("LastFall").i = 124
      Else
        jc.AddList("Time",New jCollection)
        jc.qi("Time").AddInt("Timezone", CInt(bias))
        jc.qi("Time").AddString("TimezoneName", name)
        jc.qi("Time").AddInt("UseDST", 1)
        jc.qi("Time").AddInt("FirstSpring", 7)
        jc.qi("Time").AddInt("LastFall", 124)
      End If
      Db.ExecuteSqlNonQuery("UPDATE Locks SET jcObject = '" & Replace(jc.DumpString, "'", "''") & "' WHERE LockSN = '" & Replace(CStr(rds("LockSN").Value & ""), "'", "''") & "'")
      RefreshDbLockLVU(MyDbOwner)
      rds.MoveNext
    Loop
  Catch ex As Exception
    LogThisIDE_LVU(ex)
  End Try
  End Sub

  ''' <summary>
  ''' An empty setting means first use: SetDefaultTimeZone derives and stores a name, and the
  ''' setting is then read again.
  ''' </summary>
  Function GetDefaultTZname() As String
  Dim name As String
  name = SettingsHelper.DbGet("DefaultTZname","")
  If name = "" Then
    SetDefaultTimeZone
    name = SettingsHelper.DbGet("DefaultTZname","")
  End If
  GetDefaultTZname = name
  End Function

  ''' <summary>
  ''' Example: "(UTC-06:00) Central" drops its first four characters to "-06:00) Central", is cut at
  ''' ")" to "-06:00", keeps "-06" and yields -6; "(UTC) X" leaves an empty string and yields 0.
  ''' </summary>
  Function GetTzBiasFromName(name As String) As Short
  Try
    Dim str As String
    Dim i As Integer
    str = name
    str = Mid(str,5)
    i = InStr(1, str, ")", CompareMethod.Binary)
    str = Left(str, i-1)
    If str="" Then str = "+00" Else str = Left(str,3)
    GetTzBiasFromName = CShort(val(str))
    Exit Function
  Catch ex As Exception
    LogThisIDE_LVU(ex)
  End Try
  ' Reached only when parsing throws, for example when a name has no ")" and Left receives a
  ' negative length.
  GetTzBiasFromName = -6
  End Function

  ''' <summary>
  ''' For example, -6 gives "(UTC-06:00)" and 5 gives "(UTC+05:00)"; the sign comes from the prefix,
  ''' so only the magnitude is padded.
  ''' </summary>
  Function MakeTzNameFromBias(bias As Short) As String
  Dim retVal As String = ""
  If bias < 0 Then
    retVal = "(UTC-"
  Else
    retVal = "(UTC+"
  End If
  Return retVal & Right("00" & CStr(DorteTia.VB6Library.Abs6(bias)),2) & ":00)"
  End Function

  ''' <summary>
  ''' Fills tzs with the display names of the registry zones in ascending bias order and sets idx to
  ''' the last filled index, or -1 when none qualify; the array keeps one spare slot past idx.
  ''' </summary>
  Sub FillAryTzNames(ByRef tzs() As String, ByRef idx As Short)
  Try
    Dim tzKeyPath As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Time Zones"
    Dim tzName  As String = ""
    Dim i As Short
    Dim lTmp As Integer
    Dim lngHkey As Int32
    Dim tzColl As New Microsoft.VisualBasic.Collection
    Dim ccName As Int32
    Dim sName As New VB6FixedString(256)
    Dim ClassLen As Int32
    Dim FileTime As FILETIME
    Dim tmpStr As String = ""
    Dim pos As Short
    Dim ndx As Short
    Dim k As Short

    If RegOpenKeyEx(HKLM, tzKeyPath, 0, KEY_ALL_ACCESS, lngHkey) = 0 Then
      'make a collection of all zones
      Do
        sName.Value = ""
        ClassLen=0
        ccName = 256
        tmpStr = Space(ccName)
        ' Enumerates subkeys by index until the call returns neither success nor ERR_MORE_DATA,
        ' such as when the index passes the last key.
        lTmp = RegEnumKeyEx(lngHkey, i, tmpStr, ccName, 0, sName.Value, ClassLen, FileTime)
        If lTmp = ERR_MORE_DATA Or lTmp = 0 Then
          ' The buffer is padded with spaces, and the name ends at the first null character.
          tmpStr = Left(tmpStr, InStr(tmpStr, Chr(0)) - 1)
          tzColl.Add(tmpStr)
          i = CShort(i + 1)
        Else
          Exit Do
        End If
      Loop
      lTmp = RegCloseKey(lngHkey)

      idx=-1
      For i = 1 To tzColl.Count
        tzName = clsSysParamUtil.GetTzNameFromRegKey(tzKeyPath, tzColl(i))
        'Replace single quotes with underbars because single quotes can't be parsed by SQL when inserted
        'into the SYSN table.
        pos = InStr(1, tzName, "'", CompareMethod.Binary)
        Do While pos <> 0
          Mid(tzName, pos, 1) = "_"
          pos = InStr(1, tzName, "'", CompareMethod.Binary)
        Loop

        If tzName <> "" Then ' if we are here, we have a winner
          idx = CShort(idx + 1)
          ' Grows one past idx so the shift loop below can move the last entry up before the
          ' insertion.
          ReDim Preserve tzs(idx + 1)
          pos = GetTzBiasFromName(tzName)
          ' Insertion sort: ndx stops at the first entry with a larger bias, so equal biases keep
          ' registry order. For example, existing biases -8, -5, +1 with a new -6 give ndx=1; -5
          ' and +1 shift up and the new name lands at index 1.
          For ndx=0 to idx - 1
            If pos < GetTzBiasFromName(tzs(ndx)) Then Exit For
          Next
          For k = idx To ndx + 1 Step -1
            tzs(k) = tzs(k - 1)
          Next
          tzs(ndx) = tzName

        End If
      Next i

      tzColl = Nothing
    Else
      LogThisIDE_LVU("Failed to open TimeZone Registry Key", False)
    End If
  Catch ex As Exception
    LogThisIDE_LVU(ex)
  End Try
  End Sub

  ''' <summary>
  ''' Runs only while the stored name is missing or contains "Default". The machine bias in minutes
  ''' becomes whole hours with the sign flipped, so 360 gives -6 and 330 gives -5, because integer
  ''' division drops the remaining minutes.
  ''' </summary>
  Sub SetDefaultTimeZone()
  Try
    Dim iBiasMinutes    As Integer
    Dim iBias     As Short
    Dim tz As String = SettingsHelper.DbGet("DefaultTZname", "Default")
    If InStr(1,tz, "Default", CompareMethod.Binary) > 0 Then
      iBiasMinutes   = clsSysParamUtil.GetMinutesTzBias
      iBias = CShort(-1 * iBiasMinutes \ 60)
      tz = GetTzNameFromBias(iBias)
      SettingsHelper.DbSet("DefaultTZname", tz)
      SetAllLocksToDefaultTz(tz, iBias)
    End If
  Catch ex As Exception
    LogThisIDE_LVU(ex)
  End Try
  End Sub

  ''' <summary>
  ''' Builds a search token from the bias, so -6 gives "-06:00". Zero instead uses the three
  ''' characters after the opening parenthesis of the first sorted name, wrapped in parentheses.
  ''' </summary>
  Function GetTzNameFromBias( zone As Short) As String
  Dim l_AryTzNames() As String
  Dim i As Short
  Dim idx As Short
  Dim foundit As Boolean
  Dim tzOffset As String = ""
  Dim tz_abr As String = ""
  Dim functionReturnValue As String = ""
  Dim junk As Integer = 0
    Try
      FillAryTzNames(l_AryTzNames, idx)
      junk += 1
      tz_abr = Mid(l_AryTzNames(0), 2, 3)
      junk += 1
      If zone = 0 Then
        tzOffset = "(" & tz_abr & ")"
      ElseIf zone < 0 Then
        tzOffset = "-" & Right("00" & CStr(DorteTia.VB6Library.Abs6(zone)),2) & ":00"
      Else
        tzOffset = "+" & Right("00" & CStr(DorteTia.VB6Library.Abs6(zone)),2) & ":00"
      End If
      i = 0
      functionReturnValue = ""
      junk += 10
      Do While i <= idx And Not foundit

        ' A match containing "US" from the 11th character on wins at once. Otherwise the first
        ' match in sorted order is kept, and when nothing matches the name is built from the bias.
        If InStr(1, l_AryTzNames(i), tzOffset, CompareMethod.Binary) > 0 Then
          If InStr(11, l_AryTzNames(i), "US", CompareMethod.Binary) > 0 Then ' prefer US timezones
            foundit = True
            functionReturnValue = l_AryTzNames(i)
          Else
            If functionReturnValue = "" Then functionReturnValue = l_AryTzNames(i)
          End If
        End If
        i = CShort(i + 1)
      Loop
      junk += i
      Erase6(l_AryTzNames)
      If functionReturnValue = "" Then functionReturnValue = MakeTzNameFromBias(zone)
      GetTzNameFromBias = functionReturnValue
    Catch ex As Exception
      LogThisIDE_LVU(ex)
      ' An empty zone list fails at index 0 and lands here, so the built name is returned in that
      ' case too.
      Return MakeTzNameFromBias(zone)
    End Try
  End Function

  ''' <summary>
  ''' Adds whole hours to a UTC time. The bias is the lock's own Timezone if it has Time settings,
  ''' otherwise the default zone's bias, plus one hour when UseDST holds and the date falls in DST.
  ''' For example, 12:00 UTC with bias -6 in summer gives 07:00. If anything throws, the bias
  ''' reached so far is still applied.
  ''' </summary>
  Function DortaTroTimeFromUTC( [date] As Date,  jc As jCollection) As Date
  Dim utcnow As Date = [date]
  Dim bias As Short
  Try
    If jc.contains("Time") Then 'specific location
      bias = CShort(jc.QI("Time").QI("Timezone").ii(-6))
    Else
      bias = GetTzBiasFromName(GetDefaultTZname)
    End If
    If jc.QI("Time").QI("UseDST").Ii(1) = 1 Then
      ' DST is judged by the local machine's zone rules, not the lock's.
      If InDST(DateTime.SpecifyKind([date], DateTimeKind.Utc)) Then bias = CShort(bias + 1)
    End If
  Catch ex As Exception
    LogThisIDE_LVU(ex)
  End Try
  DortaTroTimeFromUTC = GetTimeFromUtcWithAppliedOffset(utcnow, bias)
  End Function

  Public Function GetTimeFromUtcWithAppliedOffset(datUTC As Date, iTzOffset As Short) As Date
  Return datUTC.AddHours(iTzOffset)
  End Function

  ''' <summary>
  ''' Assumes DST is both enabled and active, so the current bias is the default base plus one.
  ''' </summary>
  Private Function GetDefaultTzInfo() As LockTzInfo
  Dim tzi As New LockTzInfo
    tzi.BiasBase = GetTzBiasFromName(GetDefaultTZname())
    tzi.DstActive = True
    tzi.DstEnabled = True
    tzi.CurrentBias = tzi.BiasBase + 1
    Return tzi
  End Function


  Function GetLockTzInfo( lsn As String) As LockTzInfo
  Dim tzi As LockTzInfo
  Dim sql As String
  Dim rds As ADORecordset
  Dim tz As String = ""
    Try
    sql = "SELECT SV07_State FROM Locks WHERE LockSN='" & Replace(lsn, "'", "''") & "'"
    rds = Db.ExecuteSqlRS(sql)
    Try
      If Not rds.EOF AndAlso Not IsNull6(rds("SV07_State").Value) Then
        If SV07IsComplete(rds("SV07_State").Value) Then
          ' Four hex characters from position 23 hold a 16-bit word with its low byte first;
          ' swapping the pairs turns "3412" into &H1234.
          tz = Mid(rds("SV07_State").Value,23,4)
          tz = "&H" & Right(tz,2) & Left(tz,2)
          tzi.DstEnabled = (CLng(tz) AND LogRecUpdateFlags.DST_ENABLED) > 0
          tzi.DstActive = (CLng(tz) AND LogRecUpdateFlags.DST_ACTIVE) > 0
          ' The masked base is stored offset by 12, so a stored 6 yields a bias of -6.
          tzi.BiasBase = CShort((CLng(tz) AND LogRecUpdateFlags.DST_BASE_MASK) - 12L)
          If tzi.DstEnabled And tzi.DstActive Then
            tzi.CurrentBias = tzi.BiasBase + 1
          Else
            tzi.CurrentBias = tzi.BiasBase
          End If
        Else
          tzi = GetDefaultTzInfo()
        End If
      Else
        tzi = GetDefaultTzInfo()
      End If
      rds.Close
      Return tzi
    Finally
      ' Disposes the recordset on every exit from the inner block, including the early Return.
      DirectCast(rds,IDisposable).Dispose
    End Try
    Catch ex As Exception
      LogThisIDE_LVU(ex)
    End Try
    ' Reached only after an exception, and returns the default info instead.
    Return GetDefaultTzInfo
  End Function  'GetLockTzInfo

End Module
