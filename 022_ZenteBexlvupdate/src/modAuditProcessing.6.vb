Imports DorteTia.LightODBC
Imports System.IO
Imports DorteTia.VB6Library
Imports ZenteBex.JColDLL

Partial Public Module modAuditProcessing

    Public Sub LogML32LatchEvents(ByVal hex As String, ByVal eventDesc As String, ByVal eventDate As Date,
                                  ByVal lsn As String, ByVal sessionId As String, ByVal username As Boolean, ByVal extraData As String)
        Dim iLoop As Short
        Dim bitVal As Byte
        Dim latchNm As String = ""
        For iLoop = 0 To 7
            ' Nibbles are read from the right, so the last hex char holds latches 1-4. For
            ' example, "00000003" logs latches 1 and 2. Only the first 8 chars are used.
            bitVal = CByte("&H" & Mid(hex, 8 - iLoop, 1))
            If bitVal And &H1 Then
                latchNm = LvuUtility.GetLatchNameLVU(lsn, (iLoop * 4) + 1)
                InsertML32Log(eventDate, lsn, sessionId, latchNm & eventDesc, username, extraData, ((iLoop * 4) + 1))
            End If
            If bitVal And &H2 Then
                latchNm = LvuUtility.GetLatchNameLVU(lsn, (iLoop * 4) + 2)
                InsertML32Log(eventDate, lsn, sessionId, latchNm & eventDesc, username, extraData, ((iLoop * 4) + 2))
            End If
            If bitVal And &H4 Then
                latchNm = LvuUtility.GetLatchNameLVU(lsn, (iLoop * 4) + 3)
                InsertML32Log(eventDate, lsn, sessionId, latchNm & eventDesc, username, extraData, ((iLoop * 4) + 3))
            End If
            If bitVal And &H8 Then
                latchNm = LvuUtility.GetLatchNameLVU(lsn, (iLoop * 4) + 4)
                InsertML32Log(eventDate, lsn, sessionId, latchNm & eventDesc, username, extraData, ((iLoop * 4) + 4))
            End If
        Next iLoop
    End Sub
    Private Function GetSlaveHex(ByVal nibblePos As Short, ByVal bitPos As Short) As String
        Return LvuUtility.hex2(nibblePos * 4 + bitPos)
    End Function
    Private Function MakeVersionString(ByVal str As String) As String
        Dim bottomByte As Integer
        bottomByte = Val(Right(str, 2))
        ' Val reads the last two chars as decimal. Only "30".."39" select the text path, where the
        ' rest is decoded as character codes.
        If bottomByte < 30 Or bottomByte > 39 Then
            str = GetRevHexVal(Mid(str, 3, 6))
        Else
            str = Mid(str, 3)
            str = HexToString(str)
        End If
        ' The first char becomes the major part, so "12" becomes "1.2".
        Return Left(str, 1) & "." & Mid(str, 2)
    End Function
    Public Function MakeDefaultDstMore() As String
        Dim iDst As Integer
        Dim DstMoreStr As String = ""
        ' The offset is moved up by 12 so that a bias of -12 stores as 0. Only bias -12..+19 fits
        ' the 5 bits that GetTzOffsetFromMore reads back.
        iDst = modTime.GetTzBiasFromName(modTime.GetDefaultTZname()) + 12
        iDst = iDst + &H80
        If modTime.InDST(Date.UtcNow) Then iDst = iDst + &H40
        DstMoreStr = Right("0000" & Hex(iDst), 4)
        ' The value is stored low byte first. For example, bias -5 becomes 7 + &H80 + &H40 = &HC7,
        ' so "00C7" is returned as "C700".
        Return Right(DstMoreStr, 2) & Left(DstMoreStr, 2)
    End Function
    Public Function GetTzOffsetFromMore(ByVal str As String) As Short
        Dim tzByte As String

        ' The field is stored low byte first, so the two byte halves are swapped before parsing.
        ' "C700" is read as &H00C7.
        tzByte = "&H" & Right(str, 2) & Left(str, 2)
        ' The low 5 bits hold the bias plus 12. With &HC7 that gives 7 - 12 = -5. Both flag bits
        ' are set, so the result is -4.
        GetTzOffsetFromMore = CLng(tzByte) And LogRecUpdateFlags.DST_BASE_MASK
        GetTzOffsetFromMore = GetTzOffsetFromMore - 12

        If (CLng(tzByte) And LogRecUpdateFlags.DST_ENABLED) > 0 And (CLng(tzByte) And LogRecUpdateFlags.DST_ACTIVE) > 0 Then
            GetTzOffsetFromMore = GetTzOffsetFromMore + 1
        End If
    End Function
    Public Sub UpdateOldMoreParam(ByVal param As Short, ByRef old As String, ByVal val As String)
        Dim place As Short

        ' Each parameter is 4 hex chars after the 2-char header. Param 0 starts at char 3 (lo
        ' limit), param 1 at 7 (hi), param 2 at 11 (in period) and param 3 at 15 (out period).
        ' These match the Get...FromMore readers.
        place = param * 4 + 3
        ' The Mid statement overwrites in place and never changes the length of old.
        Mid(old, place, 4) = val

    End Sub
    Private Sub SetLockLogInfoParams(ByVal lsn As String, ByRef changeSeed As String)
        Try
            Using rsLogInfo As ADORecordset = Db.ExecuteSqlRS(String.Format("SELECT ChangeSeed FROM lsLockLogInfo WHERE LockSN='{0}'", Replace(lsn, "'", "''")))
                ' On an exception, changeSeed keeps its incoming value.
                If rsLogInfo.EOF Then        'Log info hasn't been created yet, so start changeSeed at 0
                    changeSeed = "0"
                Else
                    changeSeed = rsLogInfo.Fields("changeSeed").Value
                End If
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub
    Private Function GetNoteText(ByVal str As String) As String
        Dim tempstr As String
        Dim outstr As String = ""
        Dim iLoop As Short = 1
        Dim length As Short

        tempstr = Mid(str, 3)
        length = Len6(tempstr)
        If Left(str, 2) = "00" Then outstr = "Cal notes: " 'Insert what lock is doing at the beginning of the stream.
        ' Hex pairs are converted to characters. An odd trailing char is ignored, because iLoop
        ' must stay below length.
        While iLoop < length
            outstr = outstr & Chr(CInt("&H" & Mid(tempstr, iLoop, 2)))
            iLoop = iLoop + 2
        End While
        Return outstr
    End Function
    Private Function MakeInvString(ByVal str As String) As String
        Dim invString As String
        Dim tempstr As String

        tempstr = str
        ' Any trailing F is treated as padding and removed, including an F in the data. An all-F
        ' input leaves an empty string and returns ": ".
        Do While (Right(tempstr, 1) = "F")
            tempstr = Left(tempstr, Len6(tempstr) - 1)
        Loop
        If DorteTia.VB6Library.VB6Methods.Len6(tempstr) = 2 Then  'Only the length byte present
            invString = ""
        Else
            tempstr = Mid(tempstr, 3)
            ' A stands for "-" and B stands for ".". For example, "0512A34BFF" gives ": 12-34.".
            tempstr = Replace(tempstr, "A", "-")
            tempstr = Replace(tempstr, "B", ".")
            invString = ": " & tempstr

        End If
        Return invString
    End Function
    Private Sub LogLogError(ByVal rs As ADORecordset, ByVal lsn As String, ByVal str As String)
        Dim sql As String = ""
        On Error GoTo ErrorHandler
        '  rs is positioned at the bad event.
        LogThisIDE_LVU("--BAD LOG:" & vbCrLf & lsn & " - " & rs.Fields("changeSeed").Value & " - " & rs.Fields("eventID").Value &
                            " - " & str & " - " & rs.Fields("eventWhat").Value & " - " & rs.Fields("eventActor").Value & " - " &
                            rs.Fields("eventTarget").Value & " - " & rs.Fields("eventMore").Value)
        ' The bad row is kept under an ERR prefix with Ready = 0. Only the last 13 chars of lsn
        ' are kept, which caps the new LockSN at 16 chars.
        Db.ExecuteSqlNonQuery(String.Format("UPDATE lslog SET LockSN = 'ERR{0}', Ready = 0 WHERE LockSN = '{1}' AND changeSeed = {2} AND eventID = {3}",
                                             Replace(Right(lsn, 13), "'", "''"), Replace(lsn, "'", "''"), rs.Fields("changeSeed").Value, rs.Fields("eventID").Value))
Repeat:
        sql = "DELETE FROM lslog WHERE locksn='" & Replace(lsn, "'", "''") & "' AND changeSeed= " & rs.Fields("changeSeed").Value & " AND " &
            "eventID = " & rs.Fields("eventID").Value
        Db.ExecuteSqlNonQuery(sql)

        Exit Sub
' Any error, including one from the delete, resumes at Repeat and issues the delete again.
ErrorHandler:
        ErrLog(Err.Number, Err.Description, "LogLogError")
        LogThisIDE_LVU("LogLogError SQL err: " & sql, False)
        GoTo Repeat
    End Sub
    Private Sub DeleteFromLsLog(ByVal lsn As String, ByVal changeSeed As String, ByVal eventId As String, ByVal endEventId As String)
        Dim sql As String = ""
        Try
            If Helpers.SettingsHelper.DbGet("SaveLsLog", "False") = "True" Then
                sql = String.Format("UPDATE lslog SET LockSN = 'BAK{0}', Ready = 0 WHERE LockSN = '{1}' AND changeSeed = {2} AND eventID >= {3} AND eventID <= {4}",
                                Replace(Right(lsn, 13), "'", "''"), Replace(lsn, "'", "''"), changeSeed, eventId, endEventId)
            Else
                ' When backups are off, rows saved by earlier runs under a BAK prefix are purged,
                ' for every lock.
                sql = "DELETE FROM lslog WHERE LockSN LIKE 'BAK%'"
            End If
            Db.ExecuteSqlNonQuery(sql)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        Finally
            ' This always runs. After a successful BAK rename the range no longer matches the
            ' original LockSN. The event id range is inclusive and inserted unquoted, so the ids
            ' must be numeric text.
            sql = String.Format("DELETE FROM lslog WHERE LockSN = '{0}' AND changeSeed = {1} AND eventID >= {2} AND eventID <= {3}",
                                Replace(lsn, "'", "''"), changeSeed, eventId, endEventId)
            Db.ExecuteSqlNonQuery(sql)
        End Try
    End Sub
    Private Sub GetElhSessionID(ByVal lsn As String, ByRef sessionId As String)
        Dim tempSQL As String
        Dim lastPollTime As String
        Try
            'Get and format the PollTime from the Locks
            tempSQL = String.Format("SELECT PollTime FROM lsLocks WHERE LockSN='{0}' AND RecordType = 1", Replace(lsn, "'", "''"))
            Using rsLastPoll As ADORecordset = Db.ExecuteSqlRS(tempSQL)
                If rsLastPoll.EOF Then
                    ' If the lock has no record, the current time stands in for the poll time.
                    lastPollTime = Db.DateToStringForDb(Date.Now)
                Else
                    lastPollTime = Db.DateToStringForDb(rsLastPoll.Fields("PollTime").Value)
                End If
            End Using
            'Create a SessionID for the lock based on the time the poll started
            'Check if one is already present in EntryLogHistory
            'If not, create one.
            tempSQL = String.Format("SELECT SessionID FROM EntryLogHistory WHERE LockSN='{0}' AND Archived=0", Replace(lsn, "'", "''"))
            Using rsTemp As ADORecordset = Db.ExecuteSqlRS(tempSQL)
                If rsTemp.EOF Then
                    sessionId = GetGuid()
                    tempSQL = String.Format("INSERT INTO EntryLogHistory (SessionID,DateTimeRead,Archived,LockSN,Lockname) values('{0}', '{1}', 0, '{2}','{3}')",
                                            Replace(sessionId, "'", "''"), lastPollTime, Replace(lsn, "'", "''"), Replace(GetLockNameByLsn(lsn), "'", "''"))
                Else
                    sessionId = rsTemp.Fields("SessionID").Value
                    tempSQL = String.Format("UPDATE EntryLogHistory SET DateTimeRead='{0}' WHERE SessionID='{1}'", lastPollTime, Replace(sessionId, "'", "''"))
                End If
            End Using
            Db.ExecuteSqlNonQuery(tempSQL)
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub
    Private Function GetOutPeriodFromMore(ByVal str As String) As Single
        Dim tempstr As String

        tempstr = Mid(str, 15, 4)
        ' Mid returns fewer than 4 chars when the state is too short, so the fallback is used
        ' instead.
        If DorteTia.VB6Library.VB6Methods.Len6(tempstr) = 4 Then
            ' The default state carries "400B" here. Read low byte first that is 2880, and 2880 \
            ' 4 = 720, matching the fallback in GetInPeriodFromMore. Integer division drops any
            ' remainder.
            GetOutPeriodFromMore = GetRevHexVal(tempstr) \ 4
        Else
            GetOutPeriodFromMore = 5 'this is standard for the trilogys
        End If
    End Function
    Private Function GetInPeriodFromMore(ByVal str As String) As Single
        Dim tempstr As String

        tempstr = Mid(str, 11, 4)
        If DorteTia.VB6Library.VB6Methods.Len6(tempstr) = 4 Then
            GetInPeriodFromMore = (GetRevHexVal(tempstr)) \ 4
        Else
            GetInPeriodFromMore = 720
        End If
    End Function
    'Note that statics and trilogys differ in the way they handle temperature.
    'Static is in-range if not more than hi limit + 1 degree (we should null the temp
    'if more than hi limit is exceeded for more than 1 period
    'trilogy:  we should null the temperature when hi limit is exceeded
    'for 1 more period. Both in manifest more and in ML32.
    Private Function GetHiLimitKFromMore(ByVal str As String) As Single
        Dim tempStr As String

        tempStr = Mid(str, 7, 4)
        If DorteTia.VB6Library.VB6Methods.Len6(tempStr) = 4 Then
            ' The stored value is hundredths of a kelvin, for example 37315 / 100 = 373.15.
            GetHiLimitKFromMore = GetRevHexVal(tempStr) / 100
        Else
            GetHiLimitKFromMore = 373.15    'decimal 100 C, default high limit
        End If
    End Function
    Private Function GetLoLimitKFromMore(ByVal str As String) As Single
        Dim tempStr As String

        tempStr = Mid(str, 3, 4)
        If DorteTia.VB6Library.VB6Methods.Len6(tempStr) = 4 Then
            GetLoLimitKFromMore = GetRevHexVal(tempStr) / 100
        Else
            GetLoLimitKFromMore = 173.15 ' decimal -100 C, default low limit
        End If
    End Function
    Public Function SV07IsComplete(ByVal sv07 As String) As Boolean
        ' Needs at least 6 of the 8 header bits set. "3F" has exactly 6. Substring throws if sv07
        ' has fewer than 2 chars.
        Return HexBitCount(sv07.Substring(0, 2)) > 5
    End Function
    Private Sub SetCurrentTempParams(ByVal lsn As String, ByRef hi As Single, ByRef lo As Single, ByRef [in] As Short,
                                     ByRef [out] As Short, ByRef ta As Short)

        Dim tmLog As JCollection
        Dim gotFromSv07 As Boolean    'We got the "state" sv07.
        Dim sv07 As String

        [in] = 720
        [out] = 5
        hi = 373.15    'decimal 100 C, default high limit
        lo = 173.15 ' decimal -100 C, default low limit
        ta = 0

        Try
            Using rsState As ADORecordset = Db.ExecuteSqlRS("SELECT SV07_State FROM Locks WHERE LockSN='" & Replace(lsn, "'", "''") & "'")

                If Not rsState.EOF AndAlso Not IsNull6(rsState.Fields("SV07_State").Value) Then
                    sv07 = rsState.Fields("SV07_State").Value    'Still have a complete SV07_State - use that
                    If (SV07IsComplete(sv07)) Then
                        'The SV07 state is a valid structure containing temperature params in bytes 23-41 of the full SV07
                        hi = GetHiLimitKFromMore(sv07)
                        lo = GetLoLimitKFromMore(sv07)
                        [in] = GetInPeriodFromMore(sv07)
                        [out] = GetOutPeriodFromMore(sv07)
                        gotFromSv07 = True
                        ' The two bytes at chars 19-22 are read low byte first. Only bit 1 sets
                        ' ta.
                        ta = If((CLng("&H" & Mid(sv07, 21, 2) & Mid(sv07, 19, 2)) And LogRecUpdateFlags.TempAlarm) <> 0, 1, 0)
                    End If
                End If
            End Using

            If Not gotFromSv07 Then
                'See if we have a valid in/out period in TempLog
                Using rsLog As ADORecordset = Db.ExecuteSqlRS("SELECT TOP 1 InPeriod, OutPeriod FROM TempLog WHERE LockSN='" & Replace(lsn, "'", "''") & "' ORDER BY RecID DESC")
                    If Not rsLog.EOF Then
                        [in] = rsLog.Fields("InPeriod").Value
                        [out] = rsLog.Fields("OutPeriod").Value
                        ' gotFromSv07 now means the periods were found. It stops tmLog from
                        ' overriding them below, while hi/lo still come from tmLog.
                        gotFromSv07 = True
                    End If

                    'See if the LockER has supplied the hi/lo temp limits and log interval
                    tmLog = GetJcObjectFromLocksLvu(lsn)
                    If tmLog.Contains("TempList") Then
                        hi = CSng(tmLog.qi("TempList").qi("MaxK").ii(37315) / 100) 'Default to 100 C
                        lo = CSng(tmLog.qi("TempList").qi("MinK").ii(17315) / 100) 'Default to -100 C
                        'now set the periods if not done before
                        If Not gotFromSv07 Then
                            ' LogFreqIn is divided by 60, so the default 43200 gives 720, the same
                            ' as the fallback above.
                            [in] = CShort(tmLog.qi("TempList").qi("LogFreqIn").ii(43200) / 60) 'Default to 720 minutes - really shouldn't need this, though
                            [out] = CShort(tmLog.qi("TempList").qi("LogFreqOut").ii(300) / 60) 'Default to 5 min
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub
    Private Function HexBitCount(ByVal hx As String) As Short
        'Count the bits in this hex sv07, including "0x2" (tracking and time adj)
        Dim iLoop As Int32
        Dim bitCount As Int16
        Dim b As Int16
        For iLoop = 0 To hx.Length - 1
            ' Each char is parsed as one hex digit. A non-hex char fails the conversion.
            b = "&H" & hx(iLoop)
            If b And &H1 Then bitCount = bitCount + 1
            If b And &H2 Then bitCount = bitCount + 1
            If b And &H4 Then bitCount = bitCount + 1
            If b And &H8 Then bitCount = bitCount + 1
        Next iLoop
        HexBitCount = bitCount
    End Function
    Private Function ValidateSV07(ByVal sv07 As String) As Boolean
        'ensure the SV07 is the correct length based on the bits set
        Dim bitCount As Int32
        Const hexBytes As Short = 2
        If sv07.Length > hexBytes Then
            ' Length must be 2 header chars plus 4 hex chars per set header bit. 0x3F has 6 bits,
            ' so 2 + 24 = 26 chars; 0x7F gives 30.
            bitCount = hexBytes + HexBitCount(sv07.Substring(0, hexBytes)) * 4
            'count of bits representing fields, * 2 bytes per field, and 2 hex chars to make those bytes,
            'plus 2 for the 0x3f / bitmask.
            ValidateSV07 = (sv07.Length = bitCount)    'valid if length of string is correct
        Else
            ValidateSV07 = False
        End If
    End Function
    ''' <summary>Return the current temperature (version dependent) from a validated SV07</summary>
    Private Function GetCurrentTemperature(ByVal sv07 As String) As String
        Dim hdr As String
        hdr = sv07.Substring(0, 2)
        ' A set bit 6 means the last 4 hex chars are the temperature. The caller must have
        ' validated the length first.
        If CLng("&H" & hdr) And ParamsPresent.TempCurrent Then   'Bit 6 set = temperature bit set, so current temperature is 
            '2 bytes (4 hex chars) at the end of the SV07
            GetCurrentTemperature = sv07.Substring(sv07.Length - 4, 4)
        Else
            GetCurrentTemperature = "" 'No temperature - maybe a xxx71
        End If
    End Function
    ''' <summary>Remove temperature bytes from a validated SV07</summary>
    Private Function TrimTemperature(ByRef sv07 As String) As Boolean
        'sv07 - the old state being modified to reflect what was read/written to/from the lock
        Dim hdr As String
        hdr = sv07.Substring(0, 2)

        If CLng("&H" & hdr) And &H3F Then   'Was something other than temperature set in the 6 low bits?
            If CLng("&H" & hdr) And ParamsPresent.TempCurrent Then  'Was the temp bit set?
                'If so, strip last two bytes of temperature.  Either way, strip temp bit.
                sv07 = LvuUtility.hex2(CLng("&H" & hdr) And &H3F) & sv07.Substring(2, sv07.Length - 6)
            End If
            ' Stays False when none of the low 6 bits is set. In that case sv07 is returned
            ' unchanged.
            TrimTemperature = True
        End If
    End Function

    Private Sub SetOldSV07(ByRef old As String, ByVal lsn As String, ByVal more As String)
        'set the SV07 that works as the state for an lsn based on the SV07_state of the lsn, or the manifest state if
        'SV07_State is not set.
        Dim oldSTring As String = ""
        Using rsLock As ADORecordset = Db.ExecuteSqlRS("SELECT SV07_State FROM Locks WHERE LockSN='" & Replace(lsn, "'", "''") & "'")
            If rsLock.EOF OrElse IsNull6(rsLock.Fields("SV07_State").Value) Then    'No sv07 state yet, so just set old the same as more
                If (more.Substring(0, 2) = "3F") Then   'Manifest more, so get the state, too
                    oldSTring = more
                Else    'More read from Locks table; default to a minimal state and set it in Locks
                    ' This minimal state is 22 chars plus the 4-char DST field, which is 26 chars:
                    ' the valid length for a "3F" header.
                    oldSTring = "3F0100FFFF400B14000000" & MakeDefaultDstMore()
                End If
            Else
                oldSTring = rsLock.Fields("SV07_State").Value
                ' OrElse order matters: ValidateSV07 must pass before TrimTemperature runs,
                ' because trimming assumes a correct length. TrimTemperature also rewrites
                ' oldSTring through ByRef, so the "3F" header test sees the trimmed string.
                If (Not ValidateSV07(oldSTring)) OrElse (Not TrimTemperature(oldSTring)) OrElse (oldSTring.Substring(0, 2) <> "3F") Then
                    'replace oldstring with minimal more, as we have a corrupt one
                    oldSTring = "3F0100FFFF400B14000000" & MakeDefaultDstMore()
                End If
            End If
            ' Locks is written only when the computed state differs from the one passed in.
            If oldSTring <> old Then
                old = oldSTring
                Db.ExecuteSqlNonQuery("UPDATE Locks SET SV07_State='" & Replace(old, "'", "''") & "' WHERE LockSN='" & Replace(lsn, "'", "''") & "'")
            End If
        End Using
    End Sub

End Module
