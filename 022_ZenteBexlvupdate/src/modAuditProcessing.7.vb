' Turns the SV07 status string a lock sends into a readable description of what changed, and keeps
' the lock's stored SV07 state in step. GetLogRecUpdateStatus validates the string, strips the
' current temperature and compares the rest with the stored copy. It then walks the flag bits in a
' fixed order, taking one 4-character little-endian word per set bit. Each changed word is
' reported, pushed back through the ByRef arguments, and merged into the stored copy before that
' copy is written back to the Locks table. GetFlagStatus and GetDstStatus decode the alarm and DST
' words, and the remaining helpers handle byte reversal, hex-to-number, and
' kelvin/Celsius/Fahrenheit conversion. RefreshLogLock separately stamps a poll time no more than
' once every few seconds.
Imports System.Text
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate.LvuUtility
Imports ZenteBex.lvupdate.modDoorAlarm
Imports ZenteBex.lvupdate.modErrorLogging
Imports ZenteBex.lvupdate.modLockCmd
Imports ZenteBex.lvupdate.modUpdate
Imports ZenteBex.lvupdate.SV07

Partial Public Module modAuditProcessing


#Region "SV07 Processing"
    '------------------------------------------------------------------------
    'Function name: GetLogRecUpdateStatus
    '
    'Description:
    ' Processes the SV07 string of a LogRec.Data response.
    '    The string holds a flags byte followed by 4-character hex words, one for each flag bit set:
    '     Lo temp limit (deg K * 100)
    '     Hi temp limit (deg K * 100)
    '     In data logging period (quarter-minutes)
    '     Out data logging period (quarter-minutes)
    '     Alarm status flags
    '     DST and time-zone offset
    '    Each word is compared with the lock's stored SV07 state.
    '    When a change occurs, the function returns a character string description
    '    of the change, and the new state is saved in the Locks table.
    '
    'Parameters:
    ' lsn                 The lock serial number of interest
    ' more                SV07 string sent by the lock
    ' limitHi             Current high temp limit in (K), updated ByRef
    ' limitLo             Current low temp limit in (K), updated ByRef
    ' [in]                Current "in" logging period in minutes, updated ByRef
    ' [out]               Current "out" logging period in minutes, updated ByRef
    ' iTalarm             Current temperature alarm state, updated ByRef
    ' iTzOff              Current time zone offset, updated ByRef
    ' tempLock            When True, limit and period changes are applied and reported
    ' jcO                 License, Options and Settings values in a single jCollection.
    ' extra               Set to "XYESX" when an alarm is raised
    '------------------------------------------------------------------------
    Private Function GetLogRecUpdateStatus(lsn As String, more As String, ByRef limitHi As Single,
                                           ByRef limitLo As Single, ByRef [in] As Short, ByRef [out] As Short,
                                           ByRef iTalarm As Short, ByRef iTzOff As Short, tempLock As Boolean,
                                           jcO As jCollection, ByRef extra As String) As String

        Dim thisMore As String = more
        Dim oldMore As String = ""
        Dim sFlags As String = "", sData As String = "", sEx As String = ""
        Dim newLimitVal As Single
        Dim newEveryParamVal As Short

        Dim param As New StringBuilder()
        Dim sTalarm As String = "", sTemp As String = "", sParam As String = ""
        Dim sUnit As String = "", sNewVal As String = "", sOldVal As String = ""

        Try
            If ValidateSV07(thisMore) Then
                ' The temperature is read before TrimTemperature runs, so sTemp comes from the
                ' untrimmed string and is used later for the temperature-alarm text.
                sTemp = GetCurrentTemperature(thisMore)
                If Not TrimTemperature(thisMore) Then Throw New InvalidExpressionException("TrimTemperature() returned false on : " & thisMore)

                Xlog($"New lsLog SV07 record accepted; LSN - SV07: {lsn} - {thisMore}")
            Else
                Throw New InvalidExpressionException("Failed to validate lsLog SV07 string: " & thisMore)
            End If
            ' Every Mid$ below reads oldMore as a 2-character flags field followed by six fixed
            ' 4-character slots starting at 3, 7, 11, 15, 19 and 23.
            SetOldSV07(oldMore, lsn, thisMore)

            ' An unchanged string produces an empty description and skips the database write.
            If thisMore = oldMore Then
                GetLogRecUpdateStatus = ""

            Else
                ' Words in sData are packed only for set bits and are consumed from the front in
                ' the order tested below. For example, with only the high-limit and alarm-flag
                ' bits set, the first word is compared with slot 7 and the second with slot 19.
                sFlags = "&H" & Left$(thisMore, 2)
                sData = Mid$(thisMore, 3)

                ' The stored slot is updated whenever the word changes. The ByRef value and the
                ' report are produced only when tempLock is True.
                If (CLng(sFlags) And ParamsPresent.TripLow) Then
                    sOldVal = Mid$(oldMore, 3, 4)
                    sNewVal = Left$(sData, 4)
                    sData = Mid$(sData, 5)

                    If Not sNewVal = sOldVal Then
                        If tempLock Then
                            ' For example, "9A70" is read as 0x709A = 28826, giving 288.26 K.
                            newLimitVal = GetRevHexVal(sNewVal) / 100
                            limitLo = newLimitVal

                            sUnit = GetTempUnitFromJCO(jcO)  '  sUnit may be C or F.

                            If sUnit = "C" Then
                                param.Append("New Low Limit: " & FormatToTenthsLVU(HexKtoFloatC(sNewVal)) & "C; ")
                            Else
                                param.Append("New Low Limit: " & FormatToTenthsLVU(HexKtoFloatF(sNewVal)) & "F; ")
                            End If
                        End If
                        UpdateOldMoreParam(0, oldMore, sNewVal)
                    End If
                End If
                ' Same handling as the low limit, using slot 7 and limitHi.
                If (CLng(sFlags) And ParamsPresent.TripHigh) Then
                    sOldVal = Mid$(oldMore, 7, 4)
                    sNewVal = Left$(sData, 4)
                    sData = Mid$(sData, 5)

                    If Not sNewVal = sOldVal Then
                        If tempLock Then
                            newLimitVal = GetRevHexVal(sNewVal) / 100
                            limitHi = newLimitVal
                            sUnit = GetTempUnitFromJCO(jcO)  '  sUnit may be C or F.
                            If sUnit = "C" Then
                                param.Append("New High Limit: " & FormatToTenthsLVU(HexKtoFloatC(sNewVal)) & "C; ")
                            Else
                                param.Append("New High Limit: " & FormatToTenthsLVU(HexKtoFloatF(sNewVal)) & "F; ")
                            End If
                        End If
                        UpdateOldMoreParam(1, oldMore, sNewVal)
                    End If
                End If
                If (CLng(sFlags) And ParamsPresent.InPeriod) Then
                    sOldVal = Mid$(oldMore, 11, 4)
                    sNewVal = Left$(sData, 4)
                    sData = Mid$(sData, 5)

                    If Not sNewVal = sOldVal Then
                        If tempLock Then
                            ' Converts quarter-minutes to whole minutes with integer division.
                            ' "3C00" gives 60 \ 4 = 15 minutes, and "0300" gives 3 \ 4 = 0, which
                            ' is raised to 1.
                            newEveryParamVal = GetRevHexVal(sNewVal) \ 4
                            If newEveryParamVal < 1 Then newEveryParamVal = 1
                            [in] = newEveryParamVal

                            param.Append("New Log Freq In: " & CStr(newEveryParamVal) & " mins; ")
                        End If
                        UpdateOldMoreParam(2, oldMore, sNewVal)
                    End If
                End If
                If (CLng(sFlags) And ParamsPresent.PeriodOut) Then
                    sOldVal = Mid$(oldMore, 15, 4)
                    sNewVal = Left$(sData, 4)
                    sData = Mid$(sData, 5)

                    If Not sNewVal = sOldVal Then
                        If tempLock Then
                            newEveryParamVal = GetRevHexVal(sNewVal) \ 4
                            If newEveryParamVal < 1 Then newEveryParamVal = 1
                            [out] = newEveryParamVal
                            param.Append("New Log Freq Out: " & CStr(newEveryParamVal) & " mins; ")
                        End If
                        UpdateOldMoreParam(3, oldMore, sNewVal)
                    End If
                End If
                If (CLng(sFlags) And ParamsPresent.Flags) Then
                    sOldVal = Mid$(oldMore, 19, 4)
                    sNewVal = Left$(sData, 4)
                    sData = Mid$(sData, 5)

                    If Not sNewVal = sOldVal Then
                        sParam = GetFlagStatus(sNewVal, sOldVal, iTalarm, IsNarcLock(lsn), extra)
                        ' Matches the "Alarm: Temperature; " text from GetFlagStatus. The limits
                        ' shown are limitLo and limitHi in kelvin, which may already hold values
                        ' changed earlier in this same call.
                        If InStr(1, sParam, "Alarm: T") > 0 Then
                            If sTemp <> "" Then
                                sUnit = GetTempUnitFromJCO(jcO)
                                If sUnit = "C" Then
                                    sTalarm = "Alarm Temp: " & FormatToTenthsLVU(HexKtoFloatC(sTemp)) & "C; "
                                Else
                                    sTalarm = "Alarm Temp: " & FormatToTenthsLVU(HexKtoFloatF(sTemp)) & "F; "
                                End If

                                sEx = "Limits: " & FormatToTenthsLVU(ConvertTempFromTo(limitLo, "K", sUnit)) & sUnit & " to " & FormatToTenthsLVU(ConvertTempFromTo(limitHi, "K", sUnit)) & sUnit &
                                   "; "
                                sParam &= sTalarm & sEx
                            End If
                        End If
                        ' Matches the "Door Alarm: Ajar; " text from GetFlagStatus.
                        If InStr(1, sParam, "Alarm: Ajar") > 0 Then
                            sParam &= GetAjarSecondsString(lsn)
                        End If
                        param.Append(sParam)
                        UpdateOldMoreParam(4, oldMore, sNewVal)
                    End If
                End If
                If (CLng(sFlags) And ParamsPresent.Dst) Then
                    sOldVal = Mid$(oldMore, 23, 4)
                    sNewVal = Left$(sData, 4)
                    sData = Mid$(sData, 5)

                    If Not sNewVal = sOldVal Then
                        ' GetDstStatus compares against and updates iTzOff itself.
                        param.Append(GetDstStatus(sNewVal, sOldVal, iTzOff))
                        UpdateOldMoreParam(5, oldMore, sNewVal)
                    End If
                End If
                ' Remove the trailing "; " from param
                If param.Length > 1 Then
                    ' Every fragment appended above ends with "; ", so cutting two characters
                    ' removes only the final separator.
                    param.Length = param.Length - 2
                End If

                ' The stored value is the merged oldMore, not thisMore, so slots whose flag bit
                ' was clear keep their previous values. Quotes are doubled for the SQL literal.
                Db.ExecuteSqlNonQuery("UPDATE Locks SET SV07_State='" & Replace(oldMore, "'", "''") & "' WHERE LockSN='" & Replace(lsn, "'", "''") & "'")
            End If
        Catch ex As Exception
            ' On any failure the text built so far is still returned. If the failure comes before
            ' the UPDATE, the stored state stays unchanged.
            LogThisIDE_LVU(ex)
        End Try

        Return param.ToString
    End Function

    '----------------------------------------------------------------------------------------------
    '--------------------------------- SV07 Utilities -----------------------------------------
    '----------------------------------------------------------------------------------------------
    Public Function GetFlagStatus(sThisIn As String, sOldIn As String, ByRef iTalarm As Short,
                                  bIsNarcLock As Boolean, ByRef sExtraData As String) As String

        Dim sFlagStatus As String = ""                  ' variable to return
        Dim sThis As String = ""
        Dim sOld As String = ""
        On Error GoTo errtrap
        ' Swaps the two bytes of the little-endian word. For example, "0180" becomes "&H8001".
        sThis = "&H" & Mid$(sThisIn, 3, 2) & Mid$(sThisIn, 1, 2)
        sOld = "&H" & Mid$(sOldIn, 3, 2) & Mid$(sOldIn, 1, 2)

        ' An ajar change is reported only when the enable bit is set in either word and the alarm
        ' bit differs between the two.
        If ((CLng(sThis) Or CLng(sOld)) And LogRecUpdateFlags.AUX_AJAR_ENABLE) Then
            If (CLng(sThis) And LogRecUpdateFlags.AUX_AJAR_ALARM) <> (CLng(sOld) And LogRecUpdateFlags.AUX_AJAR_ALARM) Then
                If (CLng(sThis) And LogRecUpdateFlags.AUX_AJAR_ALARM) Then
                    sFlagStatus &= "Door Alarm: Ajar; "
                    sExtraData = "XYESX"
                Else
                    sFlagStatus &= "Ajar alarm cleared; "
                End If
            End If
        End If
        If ((CLng(sThis) Or CLng(sOld)) And LogRecUpdateFlags.AUX_BREAKIN_ENABLE) Then
            If (CLng(sThis) And LogRecUpdateFlags.AUX_BREAKIN_ALARM) <> (CLng(sOld) And LogRecUpdateFlags.AUX_BREAKIN_ALARM) Then
                Dim doorAlarms As String

                ' The same break-in bit is worded differently depending on IsNarcLock.
                If bIsNarcLock Then
                    doorAlarms = "Key Override"
                Else
                    doorAlarms = "Unauthorized Entry"
                End If
                If (CLng(sThis) And LogRecUpdateFlags.AUX_BREAKIN_ALARM) Then
                    sFlagStatus &= "Door Alarm: " & doorAlarms & "; "
                    sExtraData = "XYESX"
                Else
                    sFlagStatus &= doorAlarms & " alarm cleared; "
                End If
            End If
        End If
        ' TempEnable (&H8000S) is -32768, which widens to Long with its sign, so the And still
        ' isolates bit 15 of a value up to &HFFFF.
        If (CLng(sThis) And LogRecUpdateFlags.TempEnable) <> (CLng(sOld) And LogRecUpdateFlags.TempEnable) Then
            If (CLng(sThis) And LogRecUpdateFlags.TempEnable) Then
                sFlagStatus &= "Temperature alarm enabled; "
            Else
                sFlagStatus &= "Temperature alarm disabled; "
            End If
        End If
        ' The mute and alarm checks run only when temperature alarms are enabled in either word.
        If ((CLng(sThis) Or CLng(sOld)) And LogRecUpdateFlags.TempEnable) Then
            If (CLng(sThis) And LogRecUpdateFlags.TempMute) <> (CLng(sOld) And LogRecUpdateFlags.TempMute) Then
                ' Muting is reported only when the mute bit newly sets while the old word had an
                ' active alarm. It returns at once, so no alarm or warning text is added.
                If ((CLng(sThis) And LogRecUpdateFlags.TempMute) > 0) And ((CLng(sOld) And LogRecUpdateFlags.TempAlarm) > 0) Then
                    sFlagStatus &= "Temperature alarm muted; "
                    iTalarm = 0
                    Return sFlagStatus
                End If
            End If
            If (CLng(sThis) And LogRecUpdateFlags.TempAlarm) <> (CLng(sOld) And LogRecUpdateFlags.TempAlarm) Then
                If (CLng(sThis) And LogRecUpdateFlags.TempAlarm) Then
                    sFlagStatus &= "Alarm: Temperature; "
                    iTalarm = 1
                    sExtraData = "XYESX"
                Else
                    sFlagStatus &= "Temperature alarm cleared; "
                    iTalarm = 0
                End If
            ElseIf (CLng(sThis) And LogRecUpdateFlags.TempWarn) <> (CLng(sOld) And LogRecUpdateFlags.TempWarn) Then
                If (CLng(sThis) And LogRecUpdateFlags.TempWarn) Then
                    sFlagStatus &= "Temperature warning; "
                Else
                    sFlagStatus &= "Temperature warning cleared; "
                End If
            End If
        End If
        Return sFlagStatus

' A conversion error is logged and execution continues at the next statement, so the returned text
' may be partial.
errtrap:
        ErrLog(Err.Number, Err.Description, "GetFlagStatus")
        Resume Next
    End Function
    Private Function GetDstStatus(sThisIn As String, sOldIn As String, ByRef iTzOff As Short) As String
        Dim sDstStatus As String = ""
        Dim sThis As String = ""
        Dim sOld As String = ""
        On Error GoTo errtrap
        sThis = "&H" & Mid$(sThisIn, 3, 2) & Mid$(sThisIn, 1, 2)
        sOld = "&H" & Mid$(sOldIn, 3, 2) & Mid$(sOldIn, 1, 2)

        If (CLng(sThis) And LogRecUpdateFlags.DST_ENABLED) <> (CLng(sOld) And LogRecUpdateFlags.DST_ENABLED) Then
            If (CLng(sThis) And LogRecUpdateFlags.DST_ENABLED) Then
                sDstStatus &= "DST function enabled; "
            Else
                sDstStatus &= "DST function disabled; "
            End If
        End If

        ' The new time-zone offset is compared with the caller's current iTzOff, not with the old
        ' word.
        Dim iTz As Short = GetTzOffsetFromMore(sThisIn) '     Convert the pure time zone offset

        If iTz <> iTzOff Then ' cond: time zone offset has changed
            ' DST begin or end is reported only together with a changed offset.
            If (CLng(sThis) And LogRecUpdateFlags.DST_ACTIVE) <> (CLng(sOld) And LogRecUpdateFlags.DST_ACTIVE) Then  '   1 in this bit means DST is ON
                If (CLng(sThis) And LogRecUpdateFlags.DST_ACTIVE) Then '  0 in this bit means DST is OFF
                    sDstStatus &= "DST begins; "
                Else
                    sDstStatus &= "DST ends; "
                End If
            End If

            sDstStatus &= "TZ offset changed from " & iTzOff & " to " & iTz & "; "

            ' Written back so the caller holds the new offset.
            iTzOff = iTz
        End If
        Return sDstStatus
errtrap:
        ErrLog(Err.Number, Err.Description, "GetDstStatus")
        Resume Next
    End Function
    Private Function GetSlot(lsn As String, name As String) As String

        'Returns the slot number of this lock user

        Try
            Dim userid = Controllers.UserController.GetUserIdByName(name)
            Dim safeLsn = Replace(lsn, "'", "''")
            ' The user id goes into the SQL unquoted, and only lsn is escaped.
            Return GetSqlScalar($"SELECT SlotNum FROM AccessRights WHERE LockSN = '{safeLsn}' AND UserID = {userid}")
        Catch ex As Exception
            LogThisIDE_LVU($"Empty RS in GetSlot on LSN:User {lsn}:{name}", False)
            ' Any failure, including an empty result, yields "99999".
            Return 99999.ToString
        End Try
    End Function


    Function ReorderHexBytes(inBytes As String) As String
        '  Reverses the byte order of a hex string; a string of odd length gives "".
        Dim reordered As String = ""
        Dim tmp As Short
        ' tmp is the number of byte pairs. The check rejects odd lengths.
        tmp = Len6(inBytes) \ 2
        If (Len6(inBytes) <> tmp * 2) Then Return ""
        While tmp > 0
            ' Takes pairs from the end. For example, "A1B2C3" becomes "C3B2A1".
            reordered = reordered & Right$(inBytes, 2)
            tmp -= 1
            inBytes = Left$(inBytes, tmp * 2)
        End While

        Return reordered
    End Function

    Public Function HexToString(hex As String) As String
        Dim intLen As Short
        Dim TmpChar As String
        ' A trailing vbCr is appended as a sentinel. It is the last character, so the check at
        ' intLen < len3 keeps it out of the result.
        Dim hexstring = hex & vbCr
        Dim len3 = hexstring.Length
        Dim tmpstr As String = ""
        Dim result As New StringBuilder("", len3)

        For intLen = 1 To len3
            TmpChar = Mid$(hexstring, intLen, 1)

            ' Two consecutive hex digits become one character, so "4142" gives "AB".
            If (TmpChar >= "0" And TmpChar <= "9") _
                OrElse (TmpChar >= "A" And TmpChar <= "F") _
                OrElse (TmpChar >= "a" And TmpChar <= "f") Then
                If tmpstr.Length = 0 Then
                    tmpstr = TmpChar
                Else
                    result.Append(Chr(Convert.ToInt32(tmpstr & TmpChar, 16)))
                    tmpstr = ""
                End If
            ElseIf TmpChar = vbCr Or TmpChar = vbLf Then
                If intLen < len3 Then
                    result.Append(ControlChars.Cr)
                End If
            Else
                ' Any other character, such as a space, becomes a carriage return. For example,
                ' "41 42" gives "A", Cr, "B".
                result.Append(ControlChars.Cr)
            End If
        Next
        Return result.ToString
    End Function
    Private Function InterpRevHex(sOldHex As String, sNewHex As String, dPct As Double) As String
        Dim sIHex As String = ""
        Dim iOldVal As Integer, iNewVal As Integer, iIVal As Integer
        If (sOldHex = sNewHex) Then
            InterpRevHex = sNewHex
            Exit Function
        End If
        iOldVal = GetRevHexVal(sOldHex)
        iNewVal = GetRevHexVal(sNewHex)
        ' Moves from the old value toward the new one by the fraction dPct. For example, old
        ' "0A00" (10), new "1400" (20) and dPct 0.5 give 10 + 5 = 15.
        iIVal = CInt(Abs6((iOldVal - iNewVal) * dPct))
        If (iOldVal < iNewVal) Then
            iIVal = iOldVal + iIVal
        Else
            iIVal = iOldVal - iIVal
        End If
        ' 15 gives "000F", which the swap below turns into "0F00".
        sIHex = Hex(iIVal).PadLeft(4, "0"c)
        ' Little-endianize the answer.
        InterpRevHex = Right$(sIHex, 2) & Left$(sIHex, 2)
    End Function
    Private Function GetRevHexVal(hex As String) As Integer
        Dim ret As Integer

        Try
            Dim revHex = "" ' first reverse the byte order
            ' Walks pairs from the last one backward. For example, "9A70" takes pos 3 ("70") then
            ' pos 1 ("9A"), giving "709A".
            For pos As Short = Len6(hex) - 1 To 1 Step -2
                revHex = revHex & Mid$(hex, pos, 2)
            Next
            ' then convert to an Integer
            ret = Val("&H" & revHex & "&")
        Catch ex As Exception
            LogThisIDE_LVU(ex)
            ' Any failure yields 0.
            ret = 0
            Exit Function
        End Try

        Return ret
    End Function

    '--------------------------------- SV07 Utilities -----------------------------------------
    Private Function GetTempUnitFromJCO(jc As jCollection) As String
        Try
            If jc.Contains("TempList") Then
                ' Returns "C" only when the TempList units read "C". A missing key, any other
                ' value or an exception gives "F".
                If jc.qi("TempList").qi("Units").sst("F") = "C" Then Return "C"
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return "F"
    End Function
    Public Function FormatToTenthsLVU(x As Single) As String
        Try
            ' Rounds to one decimal place. For example, 15.11 gives "15.1".
            Return x.ToString("##0.0")
        Catch ex As Exception
            Return "0.0"
        End Try
    End Function
    Public Function HexKtoFloatC(sK As String) As Single
        Dim sHI As String, sLO As String
        sLO = Left$(sK, 2)
        sHI = Right$(sK, 2)
        ' The first pair is the low byte. For example, "9A70" gives 154 + 112 × 256 = 28826, so
        ' 288.26 K, which is 15.11 °C.
        Return CSng(((Val("&H" & sLO & "&") + (Val("&H" & sHI & "&") * 256)) / 100) - 273.15)
    End Function
    Public Function HexKtoFloatF(sK As String) As Single
        Return ConvertTempFromTo(HexKtoFloatC(sK), "C", "F")
    End Function
    Private Function ConvertTempFromTo(dInTemp As Single, sFrom As String, sTo As String) As Single
        ' From "K", any target other than "C" is treated as Fahrenheit.
        If sFrom = "K" Then
            If sTo = "C" Then
                Return CSng(dInTemp - 273.15)
            Else
                Return CSng((dInTemp - 273.15) / 5 * 9 + 32)
            End If
        End If
        ' From "F", any target other than "C" is treated as kelvin.
        If sFrom = "F" Then
            If sTo = "C" Then
                Return CSng((dInTemp - 32) * 5 / 9)
            Else
                Return CSng((dInTemp - 32) * 5 / 9 + 273.15)
            End If
        End If

        ' Any other source unit is treated as Celsius, converting to "F" or otherwise to kelvin.
        If sTo = "F" Then
            Return CSng(dInTemp / 5 * 9 + 32)
        End If
        Return CSng(dInTemp + 273.15)
    End Function
    Private Function GetAjarSecondsString(lsn As String) As String
        Dim sAjarSeconds As String = ""
        Dim iAjarSeconds As Integer
        Try
            Dim jco As New jCollection
            jco = GetJcObjectFromLocksLvu(lsn)
            ' Returns an empty string when the lock has no DoorAlarm entry or the lookup fails.
            If jco.Contains("DoorAlarm") Then
                iAjarSeconds = jco.qi("DoorAlarm").qi("Ajar").ii(0)
                sAjarSeconds = "Ajar for " & iAjarSeconds & " seconds; "
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
        Return sAjarSeconds

    End Function


    Private Sub RefreshLogLock()

        Try
            ' Throttles the update so it runs only after more than 6 seconds have passed since
            ' dtLastDbLockRefresh. The timestamp is reset only after a successful update.
            If DateDiff(DateInterval.Second, dtLastDbLockRefresh, Now) > 6 Then
                Db.ExecuteSqlNonQuery($"UPDATE lsLocks SET PollTime = {Db.TimeFunction} WHERE RecordType = 79 AND LockIs='{DbOwner.LvUpdate}'")
                dtLastDbLockRefresh = Now
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try

    End Sub

#End Region

End Module
