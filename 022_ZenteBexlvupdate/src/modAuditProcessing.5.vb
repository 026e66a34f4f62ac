' Turns one chunk of a lock's audit records into readable EntryLog text, one row at a time.
' ProcessChunk takes the last two characters of each row's eventWhat and does one of four things:
' collects temperature samples in a TemperatureLogger, hands drug rows to ProcessDrugLogs, skips
' the row, or gets text from GetStatusDescription or GetLogRecUpdateStatus and writes it with
' InsertEntryLog. Bit 4 of the lock type selects the dortatro wording and time conversion. Bits 2
' or 16 make GetStatusDescription log one entry per latch through LogML32Events instead of
' returning text. The module flag _expectNet links rows across calls: "0B" arms it, and "0A" or
' "09" clears it. Handled rows are deleted with DeleteFromLsLog, whether the chunk finishes or
' fails.
Imports System.Data.Objects
Imports DorteTia.LightODBC
Imports System.Data.EntityClient
Imports System.Threading
Imports System.Data.SqlClient
Imports DorteTia.VB6Library
Imports System.Linq
Imports CG.Data.Entity
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate.Controllers
Imports ZenteBex.lvupdate.Mappers
Imports ZenteBex.lvupdate.Models

Partial Public Module modAuditProcessing
    ''' <summary>
    ''' Reads eventID and changeSeed from the current row before the loop, so the caller must pass a
    ''' recordset positioned on its first row; the loop then runs to EOF.
    ''' </summary>
    Private Sub ProcessChunk(rs As ADORecordset, lsn As String, type As Byte, ByRef tzOffset As Short, isAuxOn As Boolean, sessionId As String, jc As jCollection)
        ' Any runtime error jumps to L4, which still deletes the rows handled up to lastIdFound
        ' and stores collected temperature data.
        On Error GoTo L4
        Dim eventExtra As String
        ' Starts at the current UTC time so the error log at L4 has a timestamp even if no record
        ' time was converted yet.
        Dim dLogRec As DateTime = DateTime.UtcNow

        Dim holdEventId As Int16
        Dim eventWhere As String = ""
        Dim didLog As Boolean = False

        Dim currTempLogger As New TemperatureLogger
        Dim highMin As Single, lowMax As Single
        Dim highMinTime As Int16, lowMaxTime As Int16
        Dim tzOffsetM As Int16
        ' The first row's ID and lastIdFound bound the range passed to DeleteFromLsLog.
        Dim lastId As String = rs.Fields("eventID").Value
        ' Updated at RdNx after each row; stays "0" if the loop fails on its first row.
        Dim lastIdFound As String = "0"
        Dim chgSeed As String = rs.Fields("changeSeed").Value
        Dim nextWhat As String = ""
        Dim isBigLog As Boolean = False

        LogThisIDE_LVU($"ProcessChunk lsn:{lsn} count:{rs.RecordCount}", False)
        ' A chunk of more than 200 rows (e.g. 201) refreshes the log lock up front and writes an
        ' end marker when done.
        If rs.RecordCount > 200 Then
            isBigLog = True
            RefreshLogLock()
        End If

        ' For these locks the logger exists from the start, so didLog is already True and every
        ' "07" row stores and restarts it.
        If IsTempLock(lsn) Then
            didLog = True
            SetCurrentTempParams(lsn, highMin, lowMax, highMinTime, lowMaxTime, tzOffsetM)
            currTempLogger = New TemperatureLogger(lsn, highMin, lowMax, highMinTime, lowMaxTime, tzOffsetM, tzOffset)
        End If
        While Not rs.EOF
            AuditCtrl.SetProduct(IxlaLix.Helper.ProductHelper.GetByLsn(lsn))

            ' The event code is the last two characters, e.g. eventWhat "0007" gives "07".
            nextWhat = Right(rs.Fields("eventWhat").Value, 2)

            Select Case nextWhat
                Case "0B"
                    ' "0B" writes no entry; it only arms _expectNet so a later "09" is reported as
                    ' a failed connection.
                    _expectNet = True
                Case "03"
                    ' Dortatro records of event 3 or above 5 are skipped with no time conversion
                    ' and no entry. Everything else shares the DoRec path below.
                    If type And 4 Then  'is dortatro
                        ' Val reads decimal digits only, so "03" gives 3 and is skipped, "07"
                        ' gives 7 and is skipped, "04" gives 4 and is logged, and "0A" gives 0 and
                        ' is logged.
                        holdEventId = Val(Right(rs.Fields("eventMore").Value, 2))
                        ''''''CONSTANT BELOW IS 3'''''
                        If holdEventId = 3 Or holdEventId > 5 Then GoTo RdNx
                        GoTo DoRec
                    Else
                        GoTo DoRec
                    End If
                Case "08"
                    ' The logger is created on the first temperature row if IsTempLock did not
                    ' already create it; each sample is appended with its occurrence time and no
                    ' entry is written.
                    If Not didLog Then
                        didLog = True
                        SetCurrentTempParams(lsn, highMin, lowMax, highMinTime, lowMaxTime, tzOffsetM)
                        currTempLogger = New TemperatureLogger(lsn, highMin, lowMax, highMinTime, lowMaxTime, tzOffsetM, tzOffset)
                    End If
                    currTempLogger.Append(rs.Fields("eventMore").Value, rs.Fields(ColVirtualOccured).Value)
                Case Else
' Reached from Case Else and by GoTo from the "03" case.
DoRec:
                    eventExtra = ""
                    ' Dortatro times are converted with jc; other types apply tzOffset.
                    If type And 4 Then
                        dLogRec = modTime.DortaTroTimeFromUTC(rs.Fields(ColVirtualOccured).Value, jc)
                    Else
                        dLogRec = GetTimeFromUtcWithAppliedOffset(rs.Fields(ColVirtualOccured).Value, tzOffset)
                    End If
                    If nextWhat = "07" Then

                        ' Any temperature samples collected so far are stored before the status is
                        ' parsed, and a fresh logger is built from the variables as they stand
                        ' after the call, so later samples start a new set.
                        RefreshLogLock()

                        '''''''''''''''
                        'EventMore of 07 is what gets parsed here, as events that gets logged are not parsed.
                        'What this calls to parse is the StatusDescription.
                        ''''''''''''''
                        If didLog Then currTempLogger.StoreTemperatureData()
                        eventWhere = GetLogRecUpdateStatus(lsn, rs.Fields("eventMore").Value, highMin, lowMax, highMinTime, lowMaxTime, tzOffsetM, tzOffset, didLog, jc, eventExtra)
                        If didLog Then currTempLogger = New TemperatureLogger(lsn, highMin, lowMax, highMinTime, lowMaxTime, tzOffsetM, tzOffset)
                    ElseIf nextWhat = "1B" Then
                        _drugsChanged = True
                        ' Continue While skips RdNx, so this branch neither records lastIdFound
                        ' nor moves the recordset; the loop relies on ProcessDrugLogs advancing
                        ' rs, or the same row would be read again.
                        ProcessDrugLogs(lsn, rs, sessionId, lastIdFound, tzOffset)
                        RefreshLogLock()
                        Continue While
                    Else
                        eventWhere = GetStatusDescription(nextWhat, rs.Fields("eventMore").Value, isAuxOn, type, dLogRec, lsn, sessionId, eventExtra)
                    End If
                    ' A blank description means no entry, e.g. unknown codes, "1C", or ML32 types
                    ' whose latch events were already logged.
                    If Not String.IsNullOrWhiteSpace(eventWhere) Then
                        InsertEntryLog(nextWhat, rs.Fields("eventActor").Value, rs.Fields("eventMore").Value, rs.Fields("eventTarget").Value, dLogRec, lsn, sessionId, eventWhere, type, eventExtra)
                        RefreshLogLock()
                    End If
            End Select
RdNx:
            lastIdFound = rs.Fields("eventID").Value
            rs.MoveNext()
        End While
        If didLog Then currTempLogger.StoreTemperatureData()
        ' Deletes the handled range from lastId to the last row reached.
        DeleteFromLsLog(lsn, chgSeed, lastId, lastIdFound)
        If isBigLog Then LogThisIDE_LVU("END ProcessChunk ", False)
        Exit Sub
' The failing row is logged with the last converted time before cleanup.
L4:
        LogLogError(rs, lsn, dLogRec.ToString(Db.UnambigDbDateformat))
        DeleteFromLsLog(lsn, chgSeed, lastId, lastIdFound)
        ErrLog(Err.Number, Err.Description, "ProcessChunk")
        If didLog Then currTempLogger.StoreTemperatureData()
    End Sub

    ''' <summary>
    ''' status is ByRef, so the caller sees any truncation.
    ''' </summary>
    Private Sub InsertML32Log(eventDate As DateTime, lsn As String, sessionId As String, ByRef status As String, logUsername As Boolean, extraData As String, latchIdx As Integer)
        Dim accessCodeUsed As String = ""
        Dim dateStamp As String = eventDate.ToString(Db.UnambigDbDateformat)
        ' Longer than 200 characters becomes 188 characters plus the 11-character "(truncated)",
        ' 199 in total.
        If status.Length > 200 Then
            status = Left(status, 188) & "(truncated)"
        End If
        Dim username = If(logUsername, _unameWas, "")
        ' The row is written only if status is still non-empty after the rule check.
        AuditCtrl.RuleCheck(status)
        If status <> "" Then
            ' Single quotes in the text values are doubled; the same timestamp fills both date and
            ' time columns, with StatusCode '03', TypeOfAccess N/A and an empty access code.
            Db.ExecuteSqlNonQuery("INSERT INTO EntryLog (SessionID,LockSN,AccessCodeUsed,TypeOfAccess,UserName,Status,ExtraData,StatusCode,DateOfEntry,TimeofEntry) " &
                              "VALUES('" & Replace(sessionId, "'", "''") & "','" &
                              Replace(lsn, "'", "''") & "','" &
                              accessCodeUsed & "','" &
                              "N/A','" &
                              Replace(username, "'", "''") & "','" &
                              Replace(status, "'", "''") & "','" &
                              Replace(extraData, "'", "''") & "'," &
                              "'03','" &
                              dateStamp & "','" &
                              dateStamp & "')")
        End If

    End Sub
    ''' <summary>
    ''' Maps a two-character sub-code at the start of the string to fixed text; unknown codes return
    ''' "", so no entry is written for them.
    ''' </summary>
    Private Function GetMiscStatus(str As String) As String
        Dim whereWhy As String

        Select Case Left(str, 2)
            Case "01"
                'REBOOT with date
                Select Case Mid(str, 3, 4)
                    Case "E803"
                        whereWhy = "Enter low voltage lockout"
                    Case "E903"
                        whereWhy = "Leave low voltage lockout"
                    Case Else
                        whereWhy = "Reboot FW version " & MakeVersionString(str)
                End Select
            Case "02"
                'DISPLAY UNIT RESET:
                whereWhy = "Display unit reset"
            Case "04"
                'TIME SYNC PRIOR
                whereWhy = "Time synchronized: Prior to change"
            Case "05"
                'TIME SYNC POST
                whereWhy = "Time synchronized: After change"
            Case "40"
                'INVENTORY AS EXPECTED
                whereWhy = "Inventory acceptable" & MakeInvString(str)
            Case "41"
                'INVENTORY MISSING ITEM
                whereWhy = "Inventory missing items" & MakeInvString(str)
            Case "42"
                'TIME CHANGE PRIOR
                whereWhy = "Time change: Prior to change"
            Case "43"
                'TIME CHANGE POST
                whereWhy = "Time change: After change"
            Case "44"
                'RESET OBSERVED MIN/MAX
                whereWhy = "Observed temp. min/max reset"
            Case "45"
                'ZERO CALIBRATION
                whereWhy = "Unit calibrated. New cal factors: " & Mid(str, 5)
            Case Else
                whereWhy = ""
        End Select
        Return whereWhy
    End Function
    ''' <summary>
    ''' Defaults to ""; on a runtime error it returns the error number and description, which is
    ''' non-blank, so ProcessChunk writes it as an entry.
    ''' </summary>
    Public Function GetStatusDescription(what As String, more As String, doLog As Boolean, type As Byte, datLogRec As DateTime, lsn As String, sessionId As String, extra As String) As String
        GetStatusDescription = ""
        On Error GoTo L41


        Dim eventWhatFound, asciiWord As String

        Dim firstFlipBy, secondFlipBy As Byte
        Dim byChanged As Byte
        Dim byANDedWith2 As Byte
        Dim byANDedWith1 As Byte
        Dim byteHex As String = ""
        Dim by1 As String = ""
        Dim by2 As String = ""
        Dim lngRaw As String = ""
        Dim lngEor As String = ""
        Dim tMake As String = ""
        Dim eMake As String = ""
        Select Case what
            Case "01"
                'EHL TRANSITION


                firstFlipBy = CByte("&H" & Left(more, 2))
                secondFlipBy = CByte("&H" & Right(more, 2))


                byChanged = firstFlipBy Xor secondFlipBy
                byANDedWith2 = byChanged And secondFlipBy
                byANDedWith1 = byChanged And firstFlipBy
                If type And 4 Then
                    GetStatusDescription = GetMechStatusDortaTro(secondFlipBy, byANDedWith2, byANDedWith1, doLog, lsn)
                Else
                    GetStatusDescription = GetMechStatusElock4(secondFlipBy, byANDedWith2, byANDedWith1, doLog, lsn)
                End If


                GetStatusDescription = Trim(GetStatusDescription)
            Case "02"
                'MISC LV STATUS
                GetStatusDescription = GetMiscStatus(more)
            Case "03"
                'REASON FOR ACCESS GRANTED
                eventWhatFound = Right(more, 2)
                ' Characters 11 and 12 of more decide the multi-servo key-override cases: "02"
                ' reports a jammed drawer and "01" returns empty text, so no entry is written.
                If more.Substring(10, 2) = "02" AndAlso Val("&H" & eventWhatFound) = Val(ML32EventType.KeyOverride) AndAlso IsMultiServo(lsn) Then
                    GetStatusDescription = "Drawer Jammed"
                    Exit Function
                End If
                If more.Substring(10, 2) = "01" AndAlso  'FirstLatch = "01"
                   Val("&H" & eventWhatFound) = Val(ML32EventType.KeyOverride) AndAlso IsMultiServo(lsn) Then
                    Exit Function 'THIS IS NORMAL
                End If
                ' The first two 8-digit groups are byte-reordered; lngRaw keeps bits set in both,
                ' and lngEor keeps bits set in the first but not the second. E.g. 0000000F and
                ' 00000003 give 00000003 and 0000000C.
                byteHex = ReorderHexBytes(Left(more, 8))
                by1 = ReorderHexBytes(Mid(more, 9, 8))

                ' Left-padding to eight digits keeps the "00000000" checks in the callees valid.
                lngRaw = Right("00000000" & Hex(CLng("&H" & byteHex) And CLng("&H" & by1)), 8)

                lngEor = Right("00000000" & Hex((CLng("&H" & byteHex) Xor CLng("&H" & by1)) And CLng("&H" & byteHex)), 8)

                ' Dortatro locks build the text here; types with bit 2 or 16 log per-latch entries
                ' directly and leave the text empty; other types get "".
                If type And 4 Then
                    tMake = MakeSlaveEventString(lngRaw, eventWhatFound, True, lsn)
                    eMake = MakeSlaveEventString(lngEor, eventWhatFound, False, lsn)
                ElseIf (type And 2) OrElse (type And 16) Then
                    LogML32Events(lngRaw, eventWhatFound, True, datLogRec, lsn, sessionId, extra)
                    LogML32Events(lngEor, eventWhatFound, False, datLogRec, lsn, sessionId, extra)
                End If
                If tMake <> "" AndAlso eMake <> "" Then
                    GetStatusDescription = tMake & "; " & eMake
                Else
                    GetStatusDescription = tMake & eMake
                End If

            Case "05"
                GetStatusDescription = "Access Denied- 2nd PIN mismatch."
            Case "0A"
                GetStatusDescription = "Connection made."
                _expectNet = False
            Case "09"
                ' Reported only while armed by "0B"; it is disarmed either way, so a second "09"
                ' is silent.
                If _expectNet Then
                    GetStatusDescription = "Connection failed."
                    _expectNet = False
                End If
            Case "10"
                GetStatusDescription = "Access granted on 2nd PIN."
            Case "11"
                GetStatusDescription = "Menu access granted on 2nd PIN."
            Case "12"
                GetStatusDescription = "Access granted to CS."
            ' "1C" has an empty branch and returns "".
            Case "1C"
            Case "1D"
                GetStatusDescription = GetNoteText(more)
            Case "81"
                GetStatusDescription = "Access Denied- No rights."
            Case "82"
                GetStatusDescription = "Access Denied- Lock was in lockout mode."
            Case "83"
                GetStatusDescription = "Access Denied- Time restriction."
            Case "84"
                GetStatusDescription = "Access Denied- User does not have access rights."
            Case "85"
                GetStatusDescription = "Access Pending- Await 2nd PIN."
            Case "86"
                GetStatusDescription = "Exit passage mode."
            Case "90"
                GetStatusDescription = "Access granted."
            Case "91"
                GetStatusDescription = "Menu access granted."
            Case "9E"
                ' The whole of more is compared; the returned phrases keep their surrounding
                ' spaces.
                asciiWord = more
                If asciiWord = "01" Then
                    GetStatusDescription = " added user "
                ElseIf asciiWord = "02" Then
                    GetStatusDescription = " deleted user "
                ElseIf asciiWord = "03" Then
                    GetStatusDescription = " edited user "
                End If
            Case Else
                GetStatusDescription = ""
        End Select
        Exit Function
L41:
        Return Err.Number & " " & Err.Description
    End Function
    ''' <summary>
    ''' Builds "&lt;latches&gt;&lt;event&gt;" text for dortatro events 1, 4 and 5, with inTrue
    ''' choosing the detected or cleared wording. E.g. "00000001", "01", True gives the name of the
    ''' latch mapped by GetSlaveHex(0,0), followed by " latch opened".
    ''' </summary>
    Public Function MakeSlaveEventString(inSlaveHex As String, inEvent As String, inTrue As Boolean, lsn As String) As String
        Dim sMech As String = ""
        Dim sLit As String = ""
        If (inSlaveHex = "00000000") Then
            'ready got nothing to make
            MakeSlaveEventString = ""
        Else

            'EVENTS ARE 0 - 6 ONLY SEVEN SLOTS. there is no change event
            Select Case CDbl(Val("&H" & inEvent))
                Case 1
                    If inTrue Then
                        sMech = " latch opened"
                    Else
                        sMech = " latch closed"
                    End If
                Case 4     '''' TILT CLEARED EVT
                    If inTrue Then
                        sMech = " tilt detected"
                    Else
                        sMech = " tilt cleared"
                    End If
                Case 5
                    If inTrue Then
                        sMech = " drawer alarm detected"
                    Else
                        sMech = " drawer alarm cleared"
                    End If
                Case Else
                    'no dice this element not valid this lock type
                    MakeSlaveEventString = ""
                    Exit Function

            End Select

            If sMech <> "" Then sLit = MakeInvolvedString(inSlaveHex, lsn)

        End If
        MakeSlaveEventString = sLit & sMech
    End Function
    ''' <summary>
    ''' Expects exactly eight hex digits. tmp 0 reads the rightmost digit and tmp 7 the leftmost.
    ''' Each set bit of a digit selects GetSlaveHex(tmp, bit), read as hex plus one, as the latch
    ''' number, and the names are joined with commas.
    ''' </summary>
    Public Function MakeInvolvedString(hex As String, lsn As String) As String
        If hex = "00000000" Then
            'no latches involved
            MakeInvolvedString = ""
            Exit Function
        End If
        Dim tmp As Int16, test As Byte, latches As List(Of String) = New List(Of String)
        For tmp = 0 To 7
            test = CByte("&H" & Mid(hex, 8 - tmp, 1))
            If test And 1 Then latches.Add(LvuUtility.GetLatchNameLVU(lsn, CShort("&H" & GetSlaveHex(tmp, 0)) + 1))
            If test And 2 Then latches.Add(LvuUtility.GetLatchNameLVU(lsn, CShort("&H" & GetSlaveHex(tmp, 1)) + 1))
            If test And 4 Then latches.Add(LvuUtility.GetLatchNameLVU(lsn, CShort("&H" & GetSlaveHex(tmp, 2)) + 1))
            If test And 8 Then latches.Add(LvuUtility.GetLatchNameLVU(lsn, CShort("&H" & GetSlaveHex(tmp, 3)) + 1))
        Next
        MakeInvolvedString = String.Join(",", latches)
    End Function
    ''' <summary>
    ''' Bit 4 means tilt, bit 1 means latch and bit 2 means drawer; the drawer is reported only when
    ''' log is True. All text uses one label: latch 32's name on multilatch locks, otherwise "Main".
    ''' </summary>
    Private Function GetMechStatusDortaTro([byte] As Byte, bitOn As Byte, bitOff As Byte, log As Boolean, lsn As String) As String
        Dim strRes As String
        Dim strLatchText As String = ""
        strRes = ""

        '''''RES IS THE STRING THAT SHOWS THE EVENTS

        If LvuUtility.LockIsMultilatchLVU(lsn) Then
            strLatchText = LvuUtility.GetLatchNameLVU(lsn, 32)
        Else
            strLatchText = "Main"
        End If

        '''''''they are Passed in as 1 or 0

        If bitOn And 4 Then
            strRes = strRes & strLatchText & " tilt detected "
        End If

        If bitOff And 4 Then
            strRes = strRes & strLatchText & " tilt cleared "
        End If

        If bitOn And 1 Then
            strRes = strRes + strLatchText + " latch opened "
        End If
        ' A drawer opening counts as normal if the latch is open in the new state or turned off in
        ' the same event; otherwise it is reported as opened while the latch was closed.
        If (bitOn And 2) And log Then
            If [byte] And 1 Then
                strRes = strRes + strLatchText + " drawer opened "
            Else
                If bitOff And 1 Then
                    strRes = strRes + strLatchText + " drawer opened "
                Else
                    strRes = strRes + strLatchText + " drawer opened while " & strLatchText & " latch closed! "
                End If
            End If
        End If
        If bitOff And 1 Then
            ' Uses the new state's drawer bit to tell a latch closing on an open drawer.
            If ([byte] And 2) And log Then
                strRes = strRes + strLatchText + " latch closed while drawer still open "
            Else
                strRes = strRes + strLatchText + " latch closed "
            End If
        End If


        If (bitOff And 2) And log Then
            strRes = strRes + strLatchText + " drawer closed "
        End If
        Return strRes
    End Function

    ''' <summary>
    ''' Bit 16 means door (only when log is True), bit 32 means passage mode, bits 1 and 8 mean the
    ''' first and second latches, and bit 64 means key override. Each segment ends with a space.
    ''' </summary>
    Private Function GetMechStatusElock4([byte] As Byte, bitOn As Byte, bitOff As Byte, log As Boolean, lsn As String) As String
        Dim strRes As String = ""
        If log Then
            If bitOn And 16 Then
                strRes += "Door opened. "
            ElseIf bitOff And 16 Then
                strRes += "Door closed. "
            End If
        End If
        If bitOn And 32 Then strRes += "Passage mode entered. "

        If bitOn And 1 Then
            If [byte] And 64 Then strRes += "Key Override. "
        ElseIf bitOff And 1 Then
            ' And binds tighter than Or, so this tests bit 64 in the new state or among the bits
            ' turned off. E.g. off 01 with no bit 64 gives "<latch 1 name> closed."; off 41 gives
            ' "Key Override ended."
            If ([byte] And 64 Or bitOff And 64) Then
                strRes += "Key Override ended. "
            Else
                strRes += LvuUtility.GetLatchNameLVU(lsn, 1) & " closed. "
            End If
        End If
        If bitOn And 8 Then
            If [byte] And 64 Then strRes += "Key Override CS. "
        ElseIf bitOff And 8 Then
            If ([byte] And 64 Or bitOff And 64) Then
                strRes += "Key Override CS ended. "
            Else
                strRes += LvuUtility.GetLatchNameLVU(lsn, 2) & " closed. "
            End If
        End If
        Return strRes
    End Function

    ''' <summary>
    ''' Logs nothing for "00000000" or for event codes above 5. Otherwise events 0 to 5 map to
    ''' paired went-true/went-false text that is logged against the involved latches.
    ''' </summary>
    Public Sub LogML32Events(latchesInvolvedHex As String, inEvent As String, inWentTrue As Boolean, eventDate As DateTime, lsn As String, sessionId As String, extraData As String)
        Dim tMsg As String = ""
        Dim markOpenEvent As Boolean
        If latchesInvolvedHex <> "00000000" Then
            Select Case CDbl(Val("&H" & inEvent))
                Case 0
                    'STATUS_EHL   'ONLINE OFFLINE
                    If inWentTrue Then
                        tMsg = " Connected"
                    Else
                        tMsg = " Disconnected"
                    End If
                Case 1
                    'CONDITION_LATCHOPEN 'LATCH OPENED CLOSED
                    If inWentTrue Then
                        tMsg = " Latch Opened"
                        ' Only a latch opening on a lock that is not multi-servo is marked as an
                        ' open event.
                        If IsMultiServo(lsn) = False Then
                            markOpenEvent = True
                        End If
                    Else
                        tMsg = " Latch Closed"
                    End If
                Case 2
                    'CONDITION_ENCL_DOOR 'LVBEM DOOR OPEN CLOSED
                    If inWentTrue Then
                        tMsg = " Door Opened"
                    Else
                        tMsg = " Door Closed"
                    End If
                Case 3
                    'CONDITION_KEYOVERRIDE 'VANILLA KEY OVERRIDE VANILLA KEY OVERRIDE ENDED
                    If inWentTrue Then
                        tMsg = " Key Override"
                    Else
                        tMsg = " Key Override ended"
                    End If
                Case 4
                    'CONDITION_AJAR
                    If inWentTrue Then
                        tMsg = " Ajar alarm detected"
                    Else
                        tMsg = " Ajar alarm cleared"
                    End If
                Case 5
                    'CONDITION_BREAKIN
                    If inWentTrue Then
                        tMsg = " Break-in alarm detected"
                    Else
                        tMsg = " Break-in alarm cleared"
                    End If
                Case Else
            End Select
            If tMsg <> "" Then
                LogML32LatchEvents(latchesInvolvedHex, tMsg, eventDate, lsn, sessionId, markOpenEvent, extraData)
            End If
        End If
    End Sub

End Module
