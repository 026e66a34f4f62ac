' Processes one lock's audit log. The SQL templates read up to 500 ready lsLog rows per change
' seed. ProcessDrugLogs walks the recordset while rows are drug inventory events and dispatches on
' the two-character packet code at the start of eventMore. Detail and state packets go through
' ProcessInventoryLogs, which records each tag in Drugs, Inventories and DrugLogs and then adjusts
' NotifyIfAbsent flags in FinalizeInventory. The actor's name, access type and access code are
' parsed into module-level fields that InsertNarcLog and the drug records read later, so they must
' be set before those calls. Failures are logged rather than stopping the loop.
#Region " Imports "

Imports DorteTia.LightODBC
Imports DorteTia.VBLibrary
Imports ZenteBex.lvCred
Imports ZenteBex.IxlaLix
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvupdate.Controllers
Imports ZenteBex.lvupdate.DataAccess
Imports ZenteBex.TagIdManager
Imports System.Data.Entity
Imports System.Linq
Imports EntityFramework.Utilities
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.lvupdate.Models

#End Region

Partial Public Module modAuditProcessing

#Region " Constants "

    Private Const NA As String = "N\A"
    Private Const AtHistDbKeyPrefixExpectNet As String = "ENC" 'from the A&T sfw

    'sub types are determined by 1st 2 numbers
    'Drug Inventory Changes
    'SV1B = declarations - The user has taken inventory of medication and verifies the state and standing medications

    Private Const ColVirtualOccured As String = "Occurred" '<-- as specified in the SQL statement below

    Public Const AaintervalDefault As Short = 365
    Private Const MaxTemplogDatapoints As Short = 2000

    Public Const StatusNarcAbsentReason As String = "Narc Absent- Reason: "
    Public Const StatusNarcTranser As String = "Transfer"

    Public Const MagicFateCode As String = "696E"
    Public Const MagicKeyOverride As String = "MAGIC_KEY_OVERRIDE_PLACEHOLDER"

    'Queries
    Private Const SqlLogProcessInit As String =
            "SELECT TOP 500 ChangeSeed, eventID, eventMore, eventWhat, eventActor, eventTarget, eventWhen as Occurred FROM lsLog " &
            "WHERE LockSN = '{0}' AND Ready = 1 AND ChangeSeed IN (SELECT TOP 1 ChangeSeed FROM lsLog " &
            "WHERE LockSN = '{0}' AND ChangeSeed <> {1} ORDER BY eventWhen) ORDER BY eventID"

    ''' <summary>
    ''' Same columns and 500-row limit as the init query, but pinned to seed {1}. The Occurred alias
    ''' is what ColVirtualOccured names.
    ''' </summary>
    Private Const SqlLogProcessContinue As String =
            "SELECT TOP 500 ChangeSeed, eventID, eventMore, eventWhat, eventActor, eventTarget, eventWhen as Occurred FROM lsLog " &
            "WHERE LockSN = '{0}' AND Ready = 1 AND ChangeSeed = {1} ORDER BY eventID"

#End Region

#Region " Variables "


    Public StopLogProcessing As Boolean

    Private _drugsChanged As Boolean
    Private _expectNet As Boolean
    Private _unameWas As String = ""

    'Narc Specific variables
    Private _narcUsername As String = ""
    Private _narcAccessCodeUsed As String = ""
    Private _narcTypeOfAccess As String = ""

#End Region

#Region " Objects "
    Private _dbHasFcUsers As Boolean
    Private ReadOnly _lvu As New clsUpdate
    Private ReadOnly _lvc As New clsCrypt

    Public ReadOnly AuditCtrl As New AuditController

    Private ProxCardMask_37FC As New ProxCardMask With {.FCStartBit = 20, .FCLength = 16, .CardNumStartBit = 1, .CardNumLength = 19}
    ''' <summary>
    ''' Bit layouts for proximity card formats. For example, the 26-bit mask reads an 8-bit facility
    ''' code from bit 17 (0 to 255) and a 16-bit card number from bit 1 (0 to 65535).
    ''' </summary>
    Private ProxCardMask_26 As New ProxCardMask With {.FCStartBit = 17, .FCLength = 8, .CardNumStartBit = 1, .CardNumLength = 16}
    Private ProxCardMask_33 As New ProxCardMask With {.FCStartBit = 29, .FCLength = 2, .CardNumStartBit = 2, .CardNumLength = 27}
    Private ProxCardMask_33B As New ProxCardMask With {.FCStartBit = 26, .FCLength = 6, .CardNumStartBit = 6, .CardNumLength = 20}
    Private ProxCardMask_34 As New ProxCardMask With {.FCStartBit = 17, .FCLength = 16, .CardNumStartBit = 1, .CardNumLength = 16}
    Private ProxCardMask_35 As New ProxCardMask With {.FCStartBit = 21, .FCLength = 12, .CardNumStartBit = 1, .CardNumLength = 20}
    Private ProxCardMask_35B As New ProxCardMask With {.FCStartBit = 21, .FCLength = 12, .CardNumStartBit = 1, .CardNumLength = 20}
    Private ProxCardMask_36SG As New ProxCardMask With {.FCStartBit = 27, .FCLength = 8, .CardNumStartBit = 1, .CardNumLength = 24}
    Private ProxCardMask_36G10901 As New ProxCardMask With {.FCStartBit = 21, .FCLength = 10, .CardNumStartBit = 1, .CardNumLength = 20}
    Private ProxCardMask_42 As New ProxCardMask With {.FCStartBit = 1, .FCLength = 20, .CardNumStartBit = 21, .CardNumLength = 20}

    Private FCUserCredFormats As New List(Of FcUserCredFormat)

#End Region

#Region " Methods "

    ''' <summary>
    ''' Writes one DrugLog row using the _narc fields set by SetUserDetails in ProcessDrugLogs. It
    ''' returns False after logging any exception, so callers that ignore the result just lose that
    ''' log row.
    ''' </summary>
    Private Function InsertNarcLog(tagNumber As String, incidentNumber As String, [date] As Date, lsn As String, ByRef status As String, lockName As String) As Boolean
        Try
            ' A 250-character status becomes its first 188 characters plus the 11-character
            ' "(truncated)", which is 199 characters. Because status is ByRef, the caller sees the
            ' shortened text.
            If status.Length > 200 Then
                status = status.Substring(0, 188) & "(truncated)"
            End If

            Using ctx As New ContextSql
                ' A blank or whitespace incident number is stored as Nothing rather than as an
                ' empty string.
                Dim logEntry As New DrugLog With {
                    .TagNumber = tagNumber,
                    .IncidentNumber = If(String.IsNullOrWhiteSpace(incidentNumber), Nothing, incidentNumber),
                    .LockSN = lsn,
                    .Username = _narcUsername,
                    .TypeOfAccess = _narcTypeOfAccess,
                    .AccessCodeUsed = _narcAccessCodeUsed,
                    .Status = status,
                    .EventDate = [date],
                    .InsertDate = Now,
                    .LockName = lockName}
                ctx.DrugLogs.Add(logEntry)
                ctx.SaveChanges()
            End Using

            Return True

        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Return False
        End Try
    End Function

    Private Sub ProcessDrugLogs(lsn As String, ByRef rs As ADORecordset, sessionId As String, ByRef eventId As String, offset As Short)
        ' The loop stops at the first row that is not SV1B, leaving rs there for the caller.
        ' eventId ends as the ID of the last row handled at this level.
        While Not rs.EOF AndAlso rs.Fields("eventWhat").Value = "SV1B"
            eventId = CStr(rs.Fields("eventID").Value)
            Dim eventMore As String = CStr(rs.Fields("eventMore").Value)

            ' Fills the three narc fields from the actor column. The access type is then replaced
            ' by its description, and all later log and drug writes reuse these values.
            SetUserDetails(CStr(rs.Fields("eventActor").Value), _narcUsername, _narcTypeOfAccess, _narcAccessCodeUsed)
            _narcTypeOfAccess = GetCredTypeDescription(_narcTypeOfAccess)

            ' Dispatches on the first two characters of eventMore. Unknown codes are logged and
            ' skipped so the loop keeps moving.
            Select Case eventMore.Substring(0, 2)
                Case LockPacket.DrugDetail, LockPacket.DrugState
                    ' There is no MoveNext here. ProcessDrugDetail advances rs in its Finally
                    ' block for each detail row it consumes.
                    ProcessInventoryLogs(lsn, rs, offset, eventId)
                Case LockPacket.ShiftChange
                    ProcessDrugShiftChange(lsn, GetTimeFromUtcWithAppliedOffset(CDate(rs.Fields(ColVirtualOccured).Value), offset), sessionId)
                    rs.MoveNext()
                Case LockPacket.Fate
                    ProcessDrugFate(lsn, eventMore, GetTimeFromUtcWithAppliedOffset(CDate(rs.Fields(ColVirtualOccured).Value), offset), sessionId)
                    rs.MoveNext()
                Case Else
                    LogThisIDE_LVU("Unknown drug log packet type: " & eventMore.Substring(0, 2), True)
                    rs.MoveNext()
            End Select
        End While
    End Sub

    Private Sub FinalizeInventory(lsn As String, dic1 As Dictionary(Of String, NarcInventoryTransition), dic2 As Dictionary(Of String, NarcInventoryTransition))
        Dim transitionsToAbsent As Boolean = True
        Dim newDifferences As IEnumerable(Of KeyValuePair(Of String, NarcInventoryTransition))

        Try

            ' Nothing is reconciled unless the state pass produced more entries than the detail
            ' pass.
            If dic2.Count <= dic1.Count Then Exit Sub

            ' Single quotes are doubled because the values are spliced into SQL text, and a
            ' Nothing serial becomes an empty string.
            Dim safeLsn As String = If(lsn, "").Replace("'", "''")

            'The inventory we just scanned is different from current inventory
            If dic1.Count > 0 Then
                ' Intersect and Except compare whole key/value pairs. For example, with dic1
                ' {"0001": AddedPresent} and dic2 {"0001": AddedPresent, "0002": ToAbsent}, only
                ' the "0002" pair remains.
                Dim intercepts = dic1.Intersect(dic2)
                newDifferences = dic2.Except(intercepts)
            Else
                newDifferences = dic2 'broad strokes - all drugs are different
            End If

            'Make sure there are no denial of PRESENT transitions
            For Each difference As KeyValuePair(Of String, NarcInventoryTransition) In newDifferences
                ' A single StillPresent or ToPresent entry is enough to switch the method from
                ' clearing flags to setting them.
                If difference.Value = NarcInventoryTransition.StillPresent OrElse
                   difference.Value = NarcInventoryTransition.ToPresent Then
                    transitionsToAbsent = False
                    Exit For
                End If
            Next

            ' Without present transitions, each ToAbsent LocalID gets NotifyIfAbsent = 0.
            ' Otherwise only ToPresent entries get 1, and any ToAbsent entries are left unchanged.
            If transitionsToAbsent Then
                For Each kv In newDifferences.Where(Function(t) t.Value = NarcInventoryTransition.ToAbsent)
                    Xlog("LocalID: " & kv.Key & " transition to ABSENT")
                    Db.ExecuteSqlNonQuery($"UPDATE Inventories SET NotifyIfAbsent = 0 WHERE LockSN='{safeLsn}' AND LocalID='{kv.Key.Replace("'", "''")}'")
                Next
            Else
                'Denial of ABSENT transitions, assume that all transitions are to PRESENT state
                For Each kv In newDifferences.Where(Function(t) t.Value = NarcInventoryTransition.ToPresent)
                    Xlog("LocalID: " & kv.Key & " transition to PRESENT")
                    Db.ExecuteSqlNonQuery($"UPDATE Inventories SET NotifyIfAbsent = 1 WHERE LockSN='{safeLsn}' AND LocalID='{kv.Key.Replace("'", "''")}'")
                Next
            End If

        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try

    End Sub

    Private Sub ProcessInventoryLogs(lsn As String, ByRef rs As ADORecordset, offset As Short, ByRef logId As String)
        Dim addedDrugs As New Dictionary(Of String, NarcInventoryTransition)
        Dim drugStates As New Dictionary(Of String, NarcInventoryTransition)

        ' The order matters. Detail rows are consumed first and fill addedDrugs, then state rows
        ' fill drugStates, and only then are the two compared.
        ProcessDrugDetail(lsn, rs, offset, logId, addedDrugs)
        ProcessDrugState(lsn, rs, offset, logId, drugStates)
        FinalizeInventory(lsn, addedDrugs, drugStates)
    End Sub

    Private Sub ProcessDrugDetail(lsn As String, ByRef rs As ADORecordset, offset As Short, ByRef logId As String, ByRef dict As Dictionary(Of String, NarcInventoryTransition))
        Dim status As String = ""

        ' The loop only consumes consecutive SV1B rows whose packet code is DrugDetail, and stops
        ' at the first row that breaks the run.
        While Not rs.EOF AndAlso (rs.Fields("eventWhat").Value = "SV1B" AndAlso rs.Fields("eventMore").Value.Substring(0, 2) = LockPacket.DrugDetail)
            Try
                Dim tagMgr As TagIdManager.TagIdManager
                Dim localId As String

                Dim eventMore As String = CStr(rs.Fields("eventMore").Value)
                Dim occurred As Date = GetTimeFromUtcWithAppliedOffset(CDate(rs.Fields(ColVirtualOccured).Value), offset)
                Dim drug As Drug

                Using conn As ADOConnection = Db.GetNewDbConn()
                    ' Characters 8 to 31 of eventMore (24 characters) are passed as the tag data.
                    ' The connection is only used while the manager is constructed.
                    tagMgr = New TagIdManager.TagIdManager(eventMore.Substring(8, 24), conn)
                End Using

                Using ctx As New ContextSql
                    ' drug is Nothing when no Drug has this tag number, which later sends the code
                    ' down the create branch.
                    drug = ctx.Drugs.FirstOrDefault(Function(e) e.TagNumber = tagMgr.TagId)
                End Using

                ' Characters 4 to 7 are the lock's local slot ID. A repeated ID makes
                ' Dictionary.Add throw, and the catch block then marks that row as an error.
                localId = eventMore.Substring(4, 4)
                dict.Add(localId, NarcInventoryTransition.AddedPresent)

                ' If the tag has a later last-seen date, the Drugs table is left alone and only
                ' the status text is set.
                If Not NarcHasLaterLastSeenDate(tagMgr.TagId, occurred, lsn) Then
                    ' A tag not seen later in another safe is registered here.
                    If TypeOf drug Is Drug Then
                        status = If(drug.Active, "Added to Safe Inventory", "Added to Safe Inventory, Narc Re-Activated")
                        Using ctx As New ContextSql
                            drug.ModifyBy = _narcUsername
                            drug.ModifyDate = Now
                            drug.Deleted = False
                            drug.Active = True
                            drug.ReasonInactive = Nothing
                            ' The entity was loaded by a context that has since been disposed, so
                            ' it is attached to the new context and marked Modified before saving.
                            ctx.Entry(drug).State = EntityState.Modified
                            ctx.SaveChanges()
                        End Using
                    Else
                        status = "Added to Narc iD System And Safe Inventory"
                        Using ctx As New ContextSql
                            Dim newDrug As New Drug With {
                                .AddBy = _narcUsername,
                                .AddDate = Now,
                                .DrugTypeID = tagMgr.GetDrugTypeId(),
                                .EPC = tagMgr.EPC,
                                .ModifyBy = _narcUsername,
                                .ModifyDate = Now,
                                .TagNumber = tagMgr.TagId}
                            ctx.Drugs.Add(newDrug)
                            ctx.SaveChanges()
                        End Using
                    End If
                Else
                    status = "Added to Safe Inventory"
                End If

                ' The insert result is ignored, so a failed log write does not stop the inventory
                ' update below.
                InsertNarcLog(tagMgr.TagId, "", occurred, lsn, status, GetLockNameByLsn(lsn))

                Using ctx As New ContextSql
                    ' Any existing row for this lock that holds the same tag or the same slot is
                    ' deleted first. This leaves at most one inventory row per tag and per slot
                    ' for the lock before the fresh row is added.
                    EFBatchOperation.For(ctx, ctx.Inventories).Where(Function(e) e.LockSN = lsn AndAlso (e.TagNumber = tagMgr.TagId OrElse e.LocalID = localId)).Delete()

                    Dim inventory As New Inventory With {
                        .TagNumber = tagMgr.TagId,
                        .LockSN = lsn,
                        .LocalID = localId,
                        .LastSeenDate = occurred,
                        .NotifyIfAbsent = True}
                    ctx.Inventories.Add(inventory)
                    ctx.SaveChanges()
                End Using

            Catch ex As Exception
                LogThisIDE_LVU(ex)
                ' Only the failing source row is flagged, and processing continues with the next
                ' row.
                MarkLsLogError(lsn, CStr(rs.Fields("eventID").Value))
            Finally
                ' This runs in Finally, so logId and the recordset position advance even when the
                ' row failed. That prevents the While loop from retrying the same row forever.
                logId = CStr(rs.Fields("eventID").Value)
                rs.MoveNext()
            End Try
        End While
    End Sub

#End Region

End Module
