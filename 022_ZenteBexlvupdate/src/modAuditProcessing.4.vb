Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports IxlaLix.Prox
Imports ZenteBex.lvupdate.Helpers

Partial Public Module modAuditProcessing

#Region "Mask Array 0"
    ' 10/24/2012: Mask is in native format of 'unpacked' bits
#End Region

#Region "Mask Array 1"
#End Region

#Region "Mask Array BioConnect"
#End Region

#Region "Mask Array 2"
#End Region

#Region "Mask Array 3"
#End Region

#Region "Constants"
#End Region

    'Access to old codes 
    'during the process, user's pin number will be validated by string length
    'so ordering is important. longer length prox card type should come firstly in the list.

    <Obsolete("Since 5.6.6. Use IProx concept.")>
    Private Sub InitializeFCUserCredFormats()
        FCUserCredFormats.Clear()
        Dim fcufi As FcUserCredFormat

        fcufi = New FcUserCredFormat
        fcufi.BitLengths = New List(Of Integer)
        fcufi.ProxCardTypes = New List(Of ProxCardType)
        fcufi.zCreds = New List(Of zCredToTest)

        ' Grouping by bit length: 21–26 and 28–33 share one entry; 27, 34, 35, 36 and 43 each have
        ' their own; 37 and 38 share one. The 37-bit FC format is offered in every group except
        ' 43.
        For i = 21 To 26
            fcufi.BitLengths.Add(i)
        Next
        For i = 28 To 33
            fcufi.BitLengths.Add(i)
        Next

        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.StdWiegand_37bit_FC, .Mask = ProxCardMask_37FC})
        FCUserCredFormats.Add(fcufi)

        fcufi.BitLengths = New List(Of Integer)
        fcufi.ProxCardTypes = New List(Of ProxCardType)
        fcufi.zCreds = New List(Of zCredToTest)
        fcufi.BitLengths.Add(27)
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.StdWiegand_26bit, .Mask = ProxCardMask_26})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.StdWiegand_37bit_FC, .Mask = ProxCardMask_37FC})
        FCUserCredFormats.Add(fcufi)

        fcufi.BitLengths = New List(Of Integer)
        fcufi.ProxCardTypes = New List(Of ProxCardType)
        fcufi.zCreds = New List(Of zCredToTest)
        fcufi.BitLengths.Add(34)
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.HID_33bit, .Mask = ProxCardMask_33})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.StdWiegand_37bit_FC, .Mask = ProxCardMask_37FC})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.HID_33bit_B, .Mask = ProxCardMask_33B})
        FCUserCredFormats.Add(fcufi)


        fcufi.BitLengths = New List(Of Integer)
        fcufi.ProxCardTypes = New List(Of ProxCardType)
        fcufi.zCreds = New List(Of zCredToTest)
        fcufi.BitLengths.Add(35)
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.HID_34bit, .Mask = ProxCardMask_34})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.StdWiegand_37bit_FC, .Mask = ProxCardMask_37FC})
        FCUserCredFormats.Add(fcufi)

        fcufi.BitLengths = New List(Of Integer)
        fcufi.ProxCardTypes = New List(Of ProxCardType)
        fcufi.zCreds = New List(Of zCredToTest)
        fcufi.BitLengths.Add(36)
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.HID_35bit, .Mask = ProxCardMask_35})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.HID_35bit_B, .Mask = ProxCardMask_35B})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.StdWiegand_37bit_FC, .Mask = ProxCardMask_37FC})
        FCUserCredFormats.Add(fcufi)

        fcufi.BitLengths = New List(Of Integer)
        fcufi.ProxCardTypes = New List(Of ProxCardType)
        fcufi.zCreds = New List(Of zCredToTest)
        fcufi.BitLengths.Add(37)
        fcufi.BitLengths.Add(38)
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.Siemens_36bit, .Mask = ProxCardMask_36SG})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.G10901, .Mask = ProxCardMask_36G10901})
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.StdWiegand_37bit_FC, .Mask = ProxCardMask_37FC})
        FCUserCredFormats.Add(fcufi)

        fcufi.BitLengths = New List(Of Integer)
        fcufi.ProxCardTypes = New List(Of ProxCardType)
        fcufi.zCreds = New List(Of zCredToTest)
        fcufi.BitLengths.Add(43)
        fcufi.ProxCardTypes.Add(New ProxCardType With {.CardFormat = ProxCardFormat.Net_32Bit, .Mask = ProxCardMask_42})
        FCUserCredFormats.Add(fcufi)

    End Sub

    Private Sub ArchiveMarkedEntryLogs()
        Try

            Dim sessionID As String
            Dim whereClause As String

            Using rs = Db.ExecuteSqlRS("SELECT DISTINCT ELH.SessionID FROM EntryLogHistory AS ELH, EntryLog AS EL " &
                                       "WHERE EL.SessionID = ELH.SessionID AND Archived = 1")
                While Not rs.EOF
                    Try

                        sessionID = CType(rs.Fields("SessionID").Value, String)
                        ' Only entries up to the session's DateTimeRead move, and MarkForArchive
                        ' sets that to the newest entry it marked for the lock.
                        whereClause = String.Format("WHERE SessionID = '{0}' AND DateOfEntry <= (SELECT DateTimeRead FROM EntryLogHistory WHERE SessionID = '{0}')", SqlText(sessionID))
                        ' Same rule as for drug logs: copy first, then delete with the identical
                        ' WHERE. EntryLogArchive must match EntryLog column for column.
                        Db.ExecuteSqlNonQuery(String.Format("INSERT INTO EntryLogArchive SELECT * FROM EntryLog {0}", whereClause))
                        Db.ExecuteSqlNonQuery(String.Format("DELETE FROM EntryLog {0}", whereClause))
                        Db.ExecuteSqlNonQuery("UPDATE EntryLogArchive SET ExtraData = 'Archived w/o comment' WHERE ExtraData = 'XYESX' AND SessionID = '" & SqlText(sessionID) & "'")


                    Catch ex As Exception
                        LogThisIDE_LVU(ex)
                    Finally
                        ' In Finally so one failing session does not stall the loop.
                        rs.MoveNext()
                    End Try
                End While
            End Using

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tags each lock's entries older than daysOld with that lock's archive session;
    ''' ArchiveMarkedEntryLogs does the moving.
    ''' </summary>
    Private Sub MarkForArchive(ByVal daysOld As Int16)
        Try

            Dim sessionID As String = ""
            ' Access expects the DATEADD interval as a quoted string, SQL Server as a bare
            ' keyword.
            Dim ub = If(Db.IsAccessDb, "'d'", "d")
            Dim sqlGetOldest =
                "SELECT MAX(EL.DateOfEntry) AS DOE, EL.LockSN FROM EntryLog AS EL WHERE EL.DateOfEntry < " &
                "DATEADD(" & ub & ",-" & daysOld & "," & Db.TimeFunction & ") GROUP BY EL.LockSN"


            Using rs As ADORecordset = Db.ExecuteSqlRS(sqlGetOldest)
                While Not rs.EOF
                    Try

                        sessionID = GetArchiveSessionID(CType(rs.Fields("LockSN").Value, String), CType(rs.Fields("DOE").Value, Date))
                        Db.ExecuteSqlNonQuery("UPDATE EntryLog SET SessionID='" & SqlText(sessionID) & "' WHERE DateOfEntry < DATEADD(" & ub & ",-" & daysOld & "," & Db.TimeFunction & ") AND LockSN = '" & SqlText(rs.Fields("LockSN").Value) & "'")

                    Catch ex As Exception
                        LogThisIDE_LVU(ex)
                    End Try
                    rs.MoveNext()
                End While
            End Using

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One archive session per lock is reused. An existing Archived = 1 row has its DateTimeRead
    ''' moved to newDate; otherwise a new GUID row is inserted. Returns "" if an error occurs before
    ''' an ID is chosen.
    ''' </summary>
    Private Function GetArchiveSessionID(ByVal lsn As String, ByVal newDate As Date) As String
        Dim result = ""

        Try

            Dim sql = String.Format("SELECT SessionID FROM EntryLogHistory WHERE Archived = 1 AND LockSN = '{0}'", SqlText(lsn))
            Dim newDbDate = Db.DateToStringForDb(newDate)

            Dim rs = Db.ExecuteSqlRS(sql)
            If rs.EOF Then
                result = GetGuid()
                sql = String.Format("INSERT INTO EntryLogHistory (SessionID,DateTimeRead,Archived,LockSN,Lockname) VALUES('{0}', '{1}', 1, '{2}','{3}')",
                                    SqlText(result), newDbDate, SqlText(lsn), SqlText(GetLockNameByLsn(lsn)))
            Else
                result = CType(rs.Fields("SessionID").Value, String)
                sql = String.Format("UPDATE EntryLogHistory SET DateTimeRead = '{0}' WHERE SessionID = '{1}'", newDbDate, SqlText(result))
            End If
            rs.Close()
            Db.ExecuteSqlNonQuery(sql)

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try

        Return result
    End Function

    Private Function lvMinDate() As Date
        ' This is the default for a missing AALast or AALastNAT, so a missing stamp counts as long
        ' overdue.
        Return DateSerial(2006, 6, 6)
    End Function

    ''' <summary>
    ''' Doubles single quotes for use inside '...' literals; null becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    Public Sub AutoArchiveLogs()
        AutoArchiveEntryLogs()
        AutoArchiveNarcLogs()
    End Sub

    Private Sub AutoArchiveEntryLogs()
        Dim bDo As Boolean
        Try
            Dim iDays As Int16, iInterval As Int16
            ' Val returns 0 for non-numeric text, which turns off scheduled runs. A value outside
            ' the Int16 range throws and is logged.
            iInterval = CType(Val(SettingsHelper.DbGet("AAInterval", AaintervalDefault.ToString)), Int16)

            '1/29/13: Adding AANow key to force processing on demand
            If SettingsHelper.DbGet("AANow", "") <> "" Then
                bDo = True
                ' Removed before archiving, so a forced request runs at most once even if
                ' archiving fails.
                SettingsHelper.DbDel("AANow")
            ElseIf iInterval > 0 Then
                ' The test is strictly greater, so with 365 the run happens on day 366 after
                ' AALast.
                If DateDiff(DateInterval.Day, SettingsHelper.DbGetDate("AALast", lvMinDate()), Now()) > iInterval Then bDo = True
            End If

            If bDo Then
                ' Stamped before the work, so a failed run waits a full interval before the next
                ' scheduled attempt.
                SettingsHelper.DbSetDate("AALast", Now())               '4/10/2007 renamed
                ' The archive age is half the interval, so the default 365 gives 182 days. Abs6
                ' keeps a negative interval usable when AANow forces a run. Without AANow, a zero
                ' or negative interval disables scheduled runs.
                iDays = CType(VB6Methods.Abs6(iInterval) \ 2, Int16)
                LogThisIDE_LVU("Archiving entry logs more than " & iDays & " days old.", False)             'submitted for diagnostic
                MarkForArchive(iDays)
                ArchiveMarkedEntryLogs()
            End If

        Catch ex As Exception
            LogThisIDE_LVU(ex)            '3/23/2009 temporary to track auto-archive behavior
        End Try
    End Sub

    Private Sub DoNarcLogArchive(ByVal days As Short)
        Try

            Dim whereClause As String
            ' The cutoff is computed once, so the select, copy and delete all use the same bound.
            ' Example: days = 182 moves rows older than 182 days before now.
            Dim cutoffDate = Db.DateToStringForDb(DateAdd(DateInterval.Day, -1 * days, Now()))

            Using rs = Db.ExecuteSqlRS(String.Format("SELECT DISTINCT TagNumber FROM DrugLogs WHERE EventDate < '{0}'", cutoffDate))
                While Not rs.EOF
                    Try
                        whereClause = String.Format("WHERE TagNumber = '{0}' AND EventDate < '{1}'", SqlText(rs.Fields("TagNumber").Value), cutoffDate)

                        ' The copy must come before the delete; an error on the copy skips the
                        ' delete for that tag. SELECT * requires DrugLogsArchive columns to match
                        ' DrugLogs in order.
                        Db.ExecuteSqlNonQuery(String.Format("INSERT INTO DrugLogsArchive SELECT * FROM DrugLogs {0}", whereClause))
                        Db.ExecuteSqlNonQuery(String.Format("DELETE FROM DrugLogs {0}", whereClause))

                    Catch ex As Exception
                        LogThisIDE_LVU(ex)
                    Finally
                        ' In Finally so one failing tag does not stall the loop.
                        rs.MoveNext()
                    End Try
                End While
            End Using

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Private Sub AutoArchiveNarcLogs()
        Dim bDo As Boolean
        Try

            ' Narcotic log archiving runs only on SQL Server databases. It uses its own
            ' NAT-suffixed keys, separate from entry-log archiving.
            If Db.IsSqlServerDb Then
                Dim iDays As Short                                    '# of days to archive
                Dim iDaysBetweenRunsOfThisSub = CType(Val(SettingsHelper.DbGet("AAIntervalNAT", "365")), Short)

                '1/29/13: Adding AANow key to force processing on demand
                If SettingsHelper.DbGet("AANowNAT", "") <> "" Then
                    bDo = True
                    SettingsHelper.DbDel("AANowNAT")
                ElseIf iDaysBetweenRunsOfThisSub > 0 Then
                    If DateDiff(DateInterval.Day, SettingsHelper.DbGetDate("AALastNAT", lvMinDate()), Now()) > iDaysBetweenRunsOfThisSub Then
                        bDo = True
                    End If
                End If

                If bDo Then

                    'moved the rest so it only executes if we have to - 4/11/2007
                    iDays = CType(VB6Methods.Abs6(iDaysBetweenRunsOfThisSub) \ 2, Short)
                    LogThisIDE_LVU("Archiving narc logs more than " & iDays & " days old.", False)             'submitted for diagnostic

                    '9/18/2009 - separated into its own sub to handle DB-specific formatting of date param
                    DoNarcLogArchive(iDays)

                    ' Stamped only after DoNarcLogArchive returns, unlike AALast, which is stamped
                    ' first.
                    SettingsHelper.DbSetDate("AALastNAT", Now())               '4/10/2007
                End If
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The DbKeys entry is deleted once seen, so one request halts one run. StopLogProcessing is
    ''' recomputed on every call.
    ''' </summary>
    Private Sub CheckForHaltRequest()
        StopLogProcessing = LvuUtility.GetSqlScalar(String.Format("SELECT COUNT(*) FROM DbKeys WHERE DbKeyName = '{0}'", "HaltLogProcess")) > 0
        If StopLogProcessing Then
            SettingsHelper.DbDel("HaltLogProcess")
        End If
    End Sub

    Public Sub UpdateLogsFromLsLog()
        ' Handy-dandy function to process audit logs from a lock's local storage - 8/22/2007
        Try
            Using rs = Db.ExecuteSqlRS("SELECT LockSN, DrawerAlarm, jcObject, LockType FROM Locks WHERE LockSN IN " &
                                       "(SELECT DISTINCT LockSN FROM lsLog WHERE Ready <> 0)")

                ' Decided once per run, before any lock is processed. The FC formats are built
                ' only when some user has PinType FC.
                If LvuUtility.GetSqlScalar(String.Format("SELECT COUNT(*) FROM UserDef WHERE PinType = '{0}'", "FC")) > 0 Then
                    _dbHasFcUsers = True
                    InitializeFCUserCredFormats()
                Else
                    _dbHasFcUsers = False
                End If

                ' Each lock's errors are logged inside ProcessLockLogs, so one bad lock does not
                ' stop the rest. A halt stops before the next lock.
                While Not rs.EOF AndAlso Not StopLogProcessing
                    ProcessLockLogs(rs)

                    rs.MoveNext()
                End While
            End Using

            ' Runs even after a halt request.
            HandleOrphanLogs()
        Catch ex As Exception
            ' Unlike the other routines here, failures propagate to the caller, wrapped with the
            ' routine name.
            Throw New Exception("UpdateLogsFromLsLog", ex)
        End Try
    End Sub

#Region "07_9b Refactor"
    Private Sub HandleOrphanLogs()
        ' 00.80.05.08 refactored from UpdateLogsFromLsLog 8/6/2015
        Dim sSql As String = ""
        Dim sLsn As String

        Try
            ' The entire purpose of the below lines of code is to:
            '   - delete logs orphaned over 1 hour ago
            '   - find newly-orphaned logs and start the 1-hour clock on those
            ' We keep track (in DbKeys) of the when-detected time for newly
            '   orphaned logs. After one hour, we kill those logs.

            ' Remove the orphan log setting if it's no longer relevant
            ' - avoid having them get killed within an hour or so of being restored
            If Db.IsAccessDb() Then
                ' This must run before the deletion below, or a lock restored within the hour
                ' would still lose its logs.
                sSql = "DELETE FROM DbKeys WHERE DbKeyName = 'orphanlog' AND CSTR(DbKeyValue) IN(SELECT LockSN FROM Locks)"
            Else
                sSql = "DELETE FROM DbKeys WHERE DbKeyName = 'orphanlog' AND DbKeyValue IN(SELECT LockSN FROM Locks)"
            End If

            Db.ExecuteSqlNonQuery(sSql)


            ' Delete PC logs that have been orphaned more than an hour
            sSql = If(Db.IsAccessDb(), "SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'orphanlog' AND " &
                                    "DATEDIFF('h', DbKeyDate, NOW()) > 1",
                      "SELECT DbKeyValue FROM DbKeys WHERE DbKeyName = 'orphanlog' AND " &
                      "DATEDIFF(hh, DbKeyDate, GETDATE()) > 1"
                     )
            ' SQL Server DATEDIFF counts hour boundaries crossed, so "> 1" needs two of them. A
            ' key is acted on between one and two hours after it was stamped.
            Using rs2 = Db.ExecuteSqlRS(sSql)
                While rs2.EOF = False
                    sLsn = CType(rs2.Fields("DbKeyValue").Value, String)
                    LogThisIDE_LVU("Deleted logs orphaned by LSN: " & sLsn, False)
                    Db.ExecuteSqlNonQuery(String.Format("DELETE FROM lsLog WHERE LockSN = '{0}'", SqlText(sLsn)))
                    Db.ExecuteSqlNonQuery(String.Format("DELETE FROM DbKeys WHERE DbKeyName = 'orphanlog' AND DbKeyValue = '{0}'", SqlText(sLsn)))
                    rs2.MoveNext()
                End While
            End Using

            ' Find orphaned logs and start the 1-hour clock
            sSql = "SELECT DISTINCT LockSN FROM lsLog WHERE LockSN NOT LIKE 'BAK%' AND LockSN NOT LIKE 'ERR%'"
            ' LockSNs starting with BAK or ERR never get a new orphan key here.
            Using rs2 = Db.ExecuteSqlRS(sSql)
                While rs2.EOF = False
                    sLsn = CType(rs2.Fields("lockSN").Value, String)
                    sSql = String.Format("SELECT COUNT(*) FROM Locks WHERE LockSN = '{0}'", SqlText(sLsn))
                    If LvuUtility.GetSqlScalar(sSql) = 0 Then
                        sSql = String.Format("SELECT COUNT(*) FROM DbKeys WHERE DbKeyName = 'orphanlog' AND DbKeyValue = '{0}'", SqlText(sLsn))
                        If LvuUtility.GetSqlScalar(sSql) = 0 Then
                            LogThisIDE_LVU("Detected potentially orphaned logs for LSN: " & sLsn, False)
                            ' Positional VALUES: DbKeys must have exactly name, value and date
                            ' columns, in that order.
                            sSql = String.Format("INSERT INTO DbKeys VALUES('orphanlog','{0}',{1})", SqlText(sLsn), Db.TimeFunction)
                            Db.ExecuteSqlNonQuery(sSql)
                        End If
                    End If
                    rs2.MoveNext()
                End While
            End Using

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try

    End Sub


    Private Sub ProcessLockLogs(ByVal rs As ADORecordset)
        Dim sLsn, SessionID As String, SQL As String = "", sSQL As String = ""
        Dim exitCode As Int16
        Dim bIsFutureVal As Boolean
        Dim jcObj As New JColDLL.jCollection

        Try

            sLsn = CType(rs.Fields("LockSN").Value, String)

            ' Must run before the first batch so the carried expectNet and previous user name
            ' apply to it.
            RestoreFutureVals(sLsn)

            Dim ptz = GetLockTzInfo(sLsn)
            Dim liOffset = ptz.CurrentBias
            Dim bt = GetByteLockType(sLsn)

            ' Define the object

            jcObj.importString(CType(rs.Fields("JCObject").Value, String))

            ' Set independent values
            If (bt And 4) <> 0 Then      ' PVT lock
                ' Bit value 4 of the lock type marks a PVT lock, whose flag comes from
                ' DrawerAlarm. Other locks read DoorAlarm.AuxSwitch, and without that entry the
                ' flag stays False.
                bIsFutureVal = CBool(rs.Fields("DrawerAlarm").Value)
            ElseIf jcObj.Contains("DoorAlarm") Then
                bIsFutureVal = (jcObj.qi("DoorAlarm").qi("AuxSwitch").ii(0) = 1)
            End If

            ' Make a SessionID, set inter-execution parameters
            Call GetElhSessionID(sLsn, SessionID)
            Call SetLockLogInfoParams(sLsn, sSQL)

            SQL = String.Format(SqlLogProcessInit, SqlText(sLsn), sSQL)
            ' Start the loop for (collections of) logs
            Do
                Using rs2 As Object = Db.ExecuteSqlRS(SQL)
                    If Not rs2.EOF Then
                        ' Get the logs, pass along any settings that values we'd only update if different next time
                        Call ProcessChunk(CType(rs2, ADORecordset), sLsn, bt, liOffset, bIsFutureVal, SessionID, jcObj)
                    Else
                        exitCode += 1
                    End If
                End Using

                ' Checked once per batch, so a halt takes effect after at most 500 more rows for
                ' this lock.
                Call CheckForHaltRequest()
                If StopLogProcessing Then Exit Do

                ' Grab the last changeseed for this lock
                ' - Parameters are the same now, won't matter
                If exitCode = 0 Then
                    Call SetLockLogInfoParams(sLsn, sSQL)
                    SQL = String.Format(SqlLogProcessInit, SqlText(sLsn), sSQL)
                ElseIf exitCode = 1 Then
                    ' found a partial set of changeseeds, get more lsLogs
                    SQL = String.Format(SqlLogProcessContinue, SqlText(sLsn), sSQL)
                Else
                    Exit Do
                End If
            Loop

            ' Carried state is stored only when a halt cut this lock off before two empty reads. A
            ' lock that finished, or a halted one that had already drained, starts fresh next
            ' time.
            If Not StopLogProcessing Then
                ClearFutureVals(sLsn)
            ElseIf exitCode < 2 Then
                StoreFutureVals(sLsn)
            Else
                ClearFutureVals(sLsn)
            End If

            If _drugsChanged Then
                SettingsHelper.DbSet("RefreshNarcs", "True")
                _drugsChanged = False               '4/9/2011
            End If

            ' Drops this run's session row when it is unarchived and no EntryLog rows used it, so
            ' empty sessions do not accumulate.
            SQL = String.Format("DELETE FROM EntryLogHistory WHERE SessionID='{0}' AND Archived = 0 " &
                                "AND NOT EXISTS(SELECT * FROM EntryLog WHERE SessionID = '{0}')", SqlText(SessionID))
            Db.ExecuteSqlNonQuery(SQL)

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Private Sub RestoreFutureVals(ByVal lsn As String)
        ' 10/22/2012 - expectNet was supposed to be reinitialized at the start of
        '   each file, but wasn't, because of the way the code was written. I left it as is,
        '   and fixed it by saving in the DB for carry-over to other files for the same lock.
        ' Only sticking to one net per Lock (used to be one net per File)
        '   Previously, the time processed for a new lock would start downtime on the date of
        '   entry for the last row of data from the last lock's log file. There were (are?) logs for each
        '   lock with a higher lockSN that showed that the lock was offline. So this code
        '   started downtimes going forward, and stopped them when it processed the June 6, 2006
        '   log, regardless of whether or not another lock was online. (Less and less, over time).

        ' 9/7/2011
        _expectNet = CBool(SettingsHelper.DbGet(AtHistDbKeyPrefixExpectNet & lsn, "False"))          '10/22/2012 - key names shortened to expectNet=ENC, unameWas=UNW
        _unameWas = SettingsHelper.DbGet("UNW" & lsn, "")

    End Sub

    Private Sub ClearFutureVals(ByVal lsn As String)
        ' Key names must match those built in RestoreFutureVals and StoreFutureVals: the prefix
        ' plus the LockSN.
        Db.ExecuteSqlNonQuery(String.Format("DELETE FROM DbKeys WHERE DbKeyName = '{0}' OR DbKeyName = '{1}'", SqlText(AtHistDbKeyPrefixExpectNet & lsn), SqlText("UNW" & lsn)))

    End Sub

    Private Sub StoreFutureVals(ByVal lsn As String)
        SettingsHelper.DbSet(AtHistDbKeyPrefixExpectNet & lsn, _expectNet)
        SettingsHelper.DbSet("UNW" & lsn, _unameWas)
    End Sub

    Private Function IsTempLock(ByVal lsn As String) As Boolean
        Dim res As Object

        Try
            ' PVT locks return False without reading the lock object. Otherwise TempLock element 0
            ' and HardTempEnable element 1 must both be 1. Any error gives False.
            If (GetByteLockType(lsn) And 4) <> 0 Then
                Return False '* Is a PVT Lock -- but that doesn't matter; don't check lock type
            End If

            res = GetJcObjectFromLocksLvu(lsn)

            Return ( _
            res.qi("TempLock").ii(0) = 1 AndAlso res.qi("HardTempEnable").ii(1) = 1)

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try

        Return False
    End Function


#End Region

End Module
