Imports System.Data.Entity
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports EntityFramework.Utilities

Partial Public Module modAuditProcessing

#Region "Processing Inventory Audit Entries into separated tables"

    ' Private narc access values

#End Region

#Region "Processing Drugs"

    Private Sub ProcessDrugState(ByVal lsn As String, ByRef rs As DorteTia.LightODBC.ADORecordset, ByVal offset As Short, ByRef logId As String, ByRef dict As Dictionary(Of String, NarcInventoryTransition))
        If rs.EOF Then
            Exit Sub
        End If
        Dim vault As String = "X"
        If rs.Fields("eventMore").Value.ToString.Length > 3 Then
            vault = rs.Fields("eventMore").Value.Substring(3, 1)
        End If
        ' Only consecutive SV1B type-02 records for the same vault character are consumed; the
        ' first non-matching record is left current for the caller.
        Do While Not rs.EOF AndAlso rs.Fields("eventWhat").Value = "SV1B" AndAlso rs.Fields("eventMore").Value.Substring(0, 2) = LockPacket.DrugState AndAlso rs.Fields("eventMore").Value.Substring(3, 1) = vault
            Try
                logId = rs.Fields("eventID").Value
                Dim eventPacket As String = CStr(rs.Fields("eventMore").Value)
                Dim evDate As Date = GetTimeFromUtcWithAppliedOffset(CDate(rs.Fields(ColVirtualOccured).Value), offset)

                If eventPacket.Length > 10 Then
                    ' Characters 4-7 hold the hex local ID of the first drug, 8-9 a hex flags
                    ' byte, and from 10 on one hex state byte per drug. With ID "0010" and drug
                    ' bytes "0103", the two states go to local IDs 0010 and 0011.
                    Dim flags = System.Convert.ToByte(eventPacket.Substring(8, 2), 16)

                    If (flags And 64) <> 0 Then
                        Dim missing As Integer = 0
                        Dim varDrugs As String = eventPacket.Substring(10)
                        Dim localId As Integer = Convert.ToUInt16(eventPacket.Substring(4, 4), 16)
                        For i As Integer = 0 To varDrugs.Length - 1 Step 2
                            If Not SetLockDrugInventoryState(lsn, localId, varDrugs.Substring(i, 2), evDate, dict) Then
                                missing += 1
                            End If
                            localId += 1
                        Next
                        If missing > 0 Then
                            LogThisIDE_LVU("ProcessDrugState: " & missing & " LocalIDs missing from Inventories table.", False)
                        End If
                    Else
                        LogThisIDE_LVU("Unsupported ProcessDrugState Packet: " & eventPacket, True)
                    End If
                End If
            Catch ex As Exception
                LogThisIDE_LVU(ex)
                MarkLsLogError(lsn, logId)
            Finally
                ' Runs even after an exception, so the recordset always advances and one bad
                ' packet cannot stall the loop.
                logId = rs.Fields("eventID").Value
                rs.MoveNext()
            End Try
        Loop
    End Sub

    ' adds a poison pill by marking this log in lslog
    Private Sub MarkLsLogError(ByVal lsn As String, eventID As String)
        If Not IsNumeric(eventID) Then Exit Sub
        ' LockSN becomes "ERR" plus the last 13 characters of the serial, at most 16 characters,
        ' so the row stops matching this safe; quotes are doubled for the SQL literal, and eventID
        ' goes in unquoted, which is why a non-numeric ID is rejected above.
        Db.ExecuteSqlNonQuery(String.Format("UPDATE lslog SET LockSN = 'ERR{0}', Ready = 0 WHERE LockSN = '{1}' AND eventID = {2}", Replace(Right(lsn, 13), "'", "''"), Replace(lsn, "'", "''"), eventID))
    End Sub

    Private Function SetLockDrugInventoryState(lsn As String, localId As Integer, state As String, evDate As Date, ByRef dict As Dictionary(Of String, NarcInventoryTransition)) As Boolean
        Dim flags As Byte = "&H" & state
        Dim narcLocalID As String = localId.ToString("X4")
        Dim ret As String = ""


        Try
            Using ctx = New ContextSql()
                Dim lsRx = ctx.Inventories.Include(Function(e) e.Fate).Include(Function(e) e.Drug).Where(Function(e) e.LockSN = lsn AndAlso e.LocalID = narcLocalID).ToList
                If lsRx.Count = 0 Then Return False
                For Each inv In lsRx
                    Dim tamper As Boolean = (flags And 2) <> 0
                    ' In the state byte, bit 1 set means the tag is in the safe and bit 2 set
                    ' means tamper.
                    Dim limbo As Boolean = (flags And 1) = 0
                    ' A Boolean that represents current inventory as in the Dispenser and the consecutive calculations and operations that follow:
                    Dim current As Boolean = (Not limbo) AndAlso (Not tamper)
                    ' A Boolean that represents if the Inventories entry is currently in the Lock without tamper as represented in current inventory:
                    Dim inInventory As Boolean = (Not inv.Limbo) AndAlso (Not inv.Tamper)
                    If limbo Then
                        ' Bug in v1: limbo transactions did not decipher tamper. Now they do:
                        tamper = inv.Tamper
                    End If

                    ' The first thing to check is for tamper because tamper can occur whether or not the narc tag is present:
                    If tamper <> inv.Tamper Then
                        ' A tamper change takes precedence; a removal or return happening with it
                        ' is stored but gets no message of its own.
                        ret = If(tamper, "Tamper Detected.", "Tamper Cleared(?)")
                    ElseIf limbo <> inv.Limbo Then
                        ' Only if tamper isn't involved in the state change, test for limbo (removal or reintroduction):
                        ret = If(limbo, "Removed from Safe", "Reintroduced to Safe")
                    End If

                    Dim arch As NarcInventoryTransition
                    If String.IsNullOrEmpty(ret) Then
                        ' With no state change nothing is written, and the entry is classed only
                        ' by whether it is now in the safe untampered.
                        arch = If(current, NarcInventoryTransition.NotTakenOut, NarcInventoryTransition.Consumed)
                    Else
                        inv.Limbo = limbo
                        inv.Tamper = tamper
                        inv.FateCode = Nothing
                        ' Only a clean entry leaving the safe is ToAbsent; every other change,
                        ' including one between two not-present states, counts as ToPresent and
                        ' refreshes LastSeenDate.
                        If inInventory AndAlso (Not current) Then
                            arch = NarcInventoryTransition.ToAbsent
                        Else
                            arch = NarcInventoryTransition.ToPresent
                            inv.LastSeenDate = Now()
                        End If
                        ctx.SaveChanges()

                        ' now the narc is either in the inventory, or has been removed.

                        InsertNarcLog(inv.TagNumber, "", evDate, lsn, ret, GetLockNameByLsn(lsn))
                        If Not NarcHasLaterLastSeenDate(inv.TagNumber, inv.LastSeenDate, lsn) Then
                            ' if the narc has a later last Seen Date, it means that it was transferred to another drawer.
                            ' this ignored entry indicates that this narc should be deactivated, but the new entries show that it is no longer
                            ' missing. So no need to either deactivate or reactivate, since entry is older than later entry.
                            With inv.Drug
                                .ModifyBy = _narcUsername
                                .ModifyDate = Now()
                                .ReasonInactive = Nothing
                                .Deleted = False
                                ' The drug is deactivated only when the tag is not currently
                                ' present and a fate is loaded.
                                If current OrElse (inv.Fate Is Nothing) Then
                                    inv.Drug.Active = True
                                Else
                                    inv.Drug.Active = False
                                End If
                            End With
                            ctx.SaveChanges()
                        End If
                    End If
                    ' A local ID already added in this run, for example when two inventory rows
                    ' share it or a later packet repeats it, keeps its first transition.
                    If Not dict.ContainsKey(narcLocalID) Then dict.Add(narcLocalID, arch)
                Next
            End Using
            Return True

        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw
        End Try
    End Function

    Private Function GetNarcFateDescr(ByVal inv As Inventory) As String
        ' The order is fate code, then tamper, then limbo; ProcessDrugShiftChange compares the
        ' returned texts "Missing", "Tampered" and "Present" literally, so changing them changes
        ' its outcomes.
        If Not String.IsNullOrWhiteSpace(inv.FateCode) Then
            If inv.GetFate IsNot Nothing Then
                Return inv.GetFate.Description
            Else
                Return HexToString(inv.FateCode) & "(?)"
            End If
        ElseIf inv.Tamper Then
            Return "Tampered"
        ElseIf inv.Limbo Then
            Return "Missing"
        Else
            Return "Present"
        End If
    End Function

    Private Sub ProcessDrugShiftChange(ByVal lsn As String, ByVal [date] As Date, ByVal sessionId As String)
        Dim emptied As Boolean
        Try
            ' The setting is converted to Boolean implicitly; text that is not a Boolean throws
            ' and the whole shift change is abandoned in the catch below.
            Dim incident As Boolean = SettingsHelper.DbGet("IncidentOn", "False") ' report consumed narcs found missing as found.

            Dim lockName = GetLockNameByLsn(lsn)

            InsertEntryLog("1B", _narcAccessCodeUsed, "", "", [date], lsn, sessionId, "Shift Change", 16, "")

            Using ctx = New ContextSql
                Dim lsRx = ctx.Inventories.Include(Function(e) e.Drug).Where(Function(e) e.LockSN = lsn).ToList
                For Each narc In lsRx
                    With narc.Drug
                        If NarcHasLaterLastSeenDate(.TagNumber, narc.LastSeenDate, lsn) Then
                            ' this narc entry is newer than this shift change, it was transferred to another drawer
                            LogThisIDE_LVU(String.Format("Safe {0}: {1} was transferred to another Safe, SHIFT CHANGE ignored", lockName, .TagNumber), False)
                            Continue For
                        End If

                        Dim fate = GetNarcFateDescr(narc)

                        Dim extra As String
                        Dim notifyIfConsumed = (fate = "Missing") OrElse (fate = "Tampered")
                        ' With the incident setting on, the "(Marked as Consumed)" note is left
                        ' out.
                        If notifyIfConsumed AndAlso narc.NotifyIfAbsent AndAlso Not incident Then
                            extra = " (Marked as Consumed) "
                        Else
                            extra = " "
                        End If

                        Dim theReason As String
                        ' A missing or tampered narc without NotifyIfAbsent is treated as taken
                        ' out of an emptied safe and is reactivated below, with no status alert.
                        If notifyIfConsumed AndAlso Not narc.NotifyIfAbsent Then
                            emptied = True
                            theReason = "Shift Change: Narc was removed as the Safe was emptied"
                        Else
                            theReason = String.Format("Shift Change: Narc was {0}{1}when inventory was reset", fate, extra)
                        End If

                        'INSERT INTO entrylog New LS LOG
                        InsertNarcLog(.TagNumber, "", [date], lsn, theReason, lockName)

                        If notifyIfConsumed AndAlso narc.NotifyIfAbsent Then
                            Dim theText = String.Format("Shift Change: Narc was {0}{1}when inventory of Safe {2} was reset", fate, extra, lockName)


                            InsertNarcLockStatus(lsn, .TagNumber, theText, fate, [date])

                            InsertEntryLog("1B*", _narcAccessCodeUsed, "", "", [date], lsn, sessionId, String.Format("{0} was {1}{2}at Shift Change", .TagNumber, fate, extra), 16, .TagNumber)
                        End If

                        If fate = "Present" OrElse (notifyIfConsumed AndAlso Not narc.NotifyIfAbsent) Then
                            ' when narcs come back present or when consumed narc found at Shift Change after being removed,
                            ' activate and clear reason inactive
                            .Active = True
                            .ReasonInactive = Nothing
                        ElseIf fate = StatusNarcTranser Then
                            .Active = True
                            .ReasonInactive = fate
                        Else
                            .Active = False
                            .ReasonInactive = fate
                        End If
                        .ModifyBy = _narcUsername
                        .ModifyDate = Now()
                        ' Saved per narc, so changes already made stay even if a later narc fails.
                        ctx.SaveChanges()
                    End With
                Next
                ' One summary entry is written however many narcs were emptied.
                If emptied Then
                    InsertEntryLog("1B*", _narcAccessCodeUsed, "", "", [date], lsn, sessionId, "Safe was emptied for Shift Change", 16, "")
                End If
                ' now we can delete all entries, this is in case we have an error along the way
                EFBatchOperation.[For](Of ContextSql, Inventory)(ctx, ctx.Inventories).Where(Function(e) e.LockSN = lsn).Delete()
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Private Function NarcHasLaterLastSeenDate(tag As String, ByVal [date] As DateTime, lsn As String) As Boolean
        ' The one-second margin keeps the entry being checked, whose LastSeenDate may equal the
        ' argument, from counting itself. With 10:00:00.4 passed in, only entries for this tag in
        ' any safe seen after 10:00:01.4 count.
        Dim laterDate As DateTime = [date].AddSeconds(1)
        Using ctx = New ContextSql
            Return ctx.Inventories.Count(Function(e) e.TagNumber = tag AndAlso e.LastSeenDate > laterDate) > 0
        End Using
    End Function

    Private Sub InsertNarcLockStatus(ByVal lsn As String, ByVal tagNumber As String, ByVal txt As String, ByVal fate As String, insertDate As Date)
        ' NEW RESERVED LOG
        Try
            Using ctx = New ContextSql()
                ' MoreData reads as the tag, a space, the text, a colon and the fate. Failures
                ' here are only logged; the caller is not told.
                Dim seLs = New LockStatus With {
                        .LockSN = lsn, .InsertDate = insertDate, .OverdueTime = Now(), .AjarPeriod = 0,
                        .Breakin = False,
                        .CurrTemp = 0, .MinTemp = 0, .MaxTemp = 0, .BatteryState = 0,
                        .MoreData = String.Format("{0} {2}:{1}", tagNumber, fate, txt),
                        .Status = "NARC",
                        .Flags = fate}
                ctx.LockStatus.Add(seLs)
                ctx.SaveChanges()
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

#End Region

End Module
