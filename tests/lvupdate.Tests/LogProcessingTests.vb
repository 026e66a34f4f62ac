Public Class LogProcessingTests
    Private ReadOnly upd As clsUpdate
    Private ReadOnly crypt As New clsCrypt()
    Private Const Lsn As String = "LVU0310000000002" ' a 150 Series lock

    Public Sub New()
        LvuDb.Setup()
        upd = New clsUpdate()
        For Each t In {"EntryLog", "EntryLogHistory", "lsLog", "lsLockLogInfo", "AccessRights", "Latch", "Locks", "UserDef", "lsLocks"}
            LvuDb.Exec("DELETE FROM " & t)
        Next
        AddSafe(Lsn, "Back Door")
        LvuDb.Exec("INSERT INTO UserDef (DTRID, UserName, PIN, PINType, FullName, Company, PassageMode, SuperLevel, PINbased, DualPIN, CreateDateTime, CreateUser, Deleted) " &
                   "VALUES (0, 'ann', ?, 'EA', 'Ann', 'Acme', 0, 1, 1, '', GETDATE(), 'test', 0)", crypt.EncryptCredType("1111", "EA"))
    End Sub

    Private Shared Sub AddSafe(sn As String, name As String)
        LvuDb.Exec("INSERT INTO lsLocks (RecordType, LockSN, LockWas, WasTime, PollTime, UpdateTime) VALUES (1, ?, '*', GETDATE(), GETDATE(), GETDATE())", sn)
        LvuDb.Exec("INSERT INTO Locks (LockSN, JCObject, LockName, LockType, DrawerAlarm, LatchConfig, AudioVolume, TiltSensitivity, Voltage, Reader_KBD, Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA) VALUES (?, '*', ?, 'U', 0, 0, 50, 50, 0, 1, 0, 0, 0, 0)", sn, name)
    End Sub

    Private Sub AddLog(id As Integer, what As String, actor As String, more As String)
        LvuDb.Exec("INSERT INTO lsLog (lockSN, changeSeed, eventID, eventWhen, eventWhat, eventActor, eventTarget, eventMore, Ready) VALUES (?, 7, ?, DATEADD(mi, ?, GETDATE()), ?, ?, '', ?, 1)",
                   Lsn, id, id - 10, what, actor, more)
    End Sub

    <Fact>
    Public Sub LockLogsBecomeEntryLogRows()
        AddLog(1, "0A", "", "")
        AddLog(2, "90", crypt.EncryptCredType("1111", "EA"), "")
        Assert.Equal(0, upd.UpdateFromAllLocks())
        Assert.Equal("Connection made.", LvuDb.Scalar("SELECT Status FROM EntryLog WHERE LockSN = ? AND Status LIKE 'Connection%'", Lsn))
        Assert.Equal("ann", LvuDb.Scalar("SELECT UserName FROM EntryLog WHERE LockSN = ? AND Status = 'Access granted.'", Lsn))
        Assert.Equal(0, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM lsLog")))
    End Sub

    <Fact>
    Public Sub TemperatureReadingsBecomeATempLogRow()
        LvuDb.Exec("DELETE FROM TempLog")
        ' Time byte 00, period 3C (60 / 4 = 15 minutes), then two readings.
        AddLog(1, "08", "", "003CD007D107")
        Assert.Equal(0, upd.ProcessLogs())
        Assert.Equal(15, CInt(LvuDb.Scalar("SELECT RdgPeriod FROM TempLog WHERE LockSN = ?", Lsn)))
        Assert.Equal("D007D107", LvuDb.Scalar("SELECT Readings FROM TempLog WHERE LockSN = ?", Lsn))
    End Sub

    <Fact>
    Public Sub ReadingsMissingBetweenTwoLogsAreFilledInBetweenTheirEnds()
        LvuDb.Exec("DELETE FROM TempLog")
        ' Both logs reported at a time whose 15-second count ends a block of 256, so time byte F0 is
        ' 240 counts (60 minutes) after time byte 00: the second log's reading comes three 15-minute
        ' periods after the first log's last one, and the two readings between are filled in.
        Dim reported = #1/1/2000#.AddSeconds((213000L * 256 + 255) * 15)
        For Each l In {New Object() {1, "003CD007D107"}, New Object() {2, "F03CDA07DB07"}}
            LvuDb.Exec("INSERT INTO lsLog (lockSN, changeSeed, eventID, eventWhen, eventWhat, eventActor, eventTarget, eventMore, Ready) VALUES (?, 7, ?, ?, '08', '', '', ?, 1)",
                       Lsn, l(0), reported, l(1))
        Next
        Assert.Equal(0, upd.ProcessLogs())
        ' 2001 (D107) to 2010 (DA07): a third of the way is 2004, two thirds 2007.
        Assert.Equal("D007D107D407D707DA07DB07", LvuDb.Scalar("SELECT Readings FROM TempLog WHERE LockSN = ?", Lsn))
    End Sub

    Private Sub AddNarcLog(id As Integer, more As String, Optional safe As String = Lsn)
        LvuDb.Exec("INSERT INTO lsLog (lockSN, changeSeed, eventID, eventWhen, eventWhat, eventActor, eventTarget, eventMore, Ready) VALUES (?, 7, ?, DATEADD(s, ?, GETDATE()), 'SV1B', ?, '', ?, 1)",
                   safe, id, id, crypt.EncryptCredType("1111", "EA"), more)
    End Sub

    ''' <summary>Sub type 01 (drug added to the safe): LocalID, then the tag's EPC.</summary>
    Private Function NarcAdded(localId As String, uuidHex As String) As String
        LvuDb.Exec("DELETE FROM DrugTypes")
        LvuDb.Exec("INSERT INTO DrugTypes (NarcName, NarcName6, Deleted) VALUES ('Morphine', 'MORPHN', 0)")
        Return "0100" & localId & "C0DEA1AB" & New ZenteBex.TagIdManager.TagIdManager().EncodeNarcName6("MORPHN") & uuidHex
    End Function

    <Fact>
    Public Sub NarcAddedToTheSafeBecomesDrugInventoryAndDrugLog()
        For Each t In {"DrugLogs", "Inventories", "Drugs"}
            LvuDb.Exec("DELETE FROM " & t)
        Next
        AddNarcLog(1, NarcAdded("0001", "030004D2"))
        Assert.Equal(0, upd.ProcessLogs())
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM Drugs WHERE TagNumber = 'Morphine-3-1234' AND Active = 1")))
        Assert.Equal("0001", LvuDb.Scalar("SELECT LocalID FROM Inventories WHERE LockSN = ? AND TagNumber = 'Morphine-3-1234'", Lsn))
        Assert.Equal("ann", LvuDb.Scalar("SELECT Username FROM DrugLogs WHERE LockSN = ? AND TagNumber = 'Morphine-3-1234'", Lsn))
    End Sub

    <Fact>
    Public Sub TwoStateScansOfTheSameNarcsInOneRunAreBothApplied()
        For Each t In {"DrugLogs", "Inventories", "Drugs"}
            LvuDb.Exec("DELETE FROM " & t)
        Next
        AddNarcLog(1, NarcAdded("0001", "030004D2"))
        AddNarcLog(2, NarcAdded("0002", "030004D3"))
        ' Sub type 02 (state): LocalID of the first narc, flags 40, one state byte a narc (01 in the safe).
        AddNarcLog(3, "02000001" & "40" & "0101")
        AddNarcLog(4, "02000001" & "40" & "0000")
        Assert.Equal(0, upd.ProcessLogs())
        Assert.Equal(2, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM DrugLogs WHERE Status = 'Removed from Safe'")))
    End Sub

    <Fact>
    Public Sub NarcFatesGiveLockStatusOrIncident()
        For Each t In {"DrugLogs", "Inventories", "Drugs", "LockStatus", "Incidents", "Fates"}
            LvuDb.Exec("DELETE FROM " & t)
        Next
        LvuDb.Exec("INSERT INTO Fates (Code, Description, Active, Deleted) VALUES ('0002', 'Broken', 1, 0), ('696E', 'Incident', 1, 0)")
        AddNarcLog(1, NarcAdded("0001", "030004D2"))
        AddNarcLog(2, NarcAdded("0002", "030004D3"))
        ' Sub type 04 (fate): LocalID, fate code; the mechanical fate 696E carries an incident number in hex.
        AddNarcLog(3, "04000001" & "0002")
        AddNarcLog(4, "04000002" & "696E" & "00" & "494E433432")
        Assert.Equal(0, upd.ProcessLogs())
        Assert.Equal("Broken", LvuDb.Scalar("SELECT Flags FROM LockStatus WHERE LockSN = ? AND Status = 'NARC'", Lsn))
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM Incidents WHERE IncidentNumber = 'INC42'")))
        Assert.Equal(0, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM Drugs WHERE Active = 1")))
    End Sub

    <Fact>
    Public Sub FateFromTheSafeANarcWasMovedFromIsIgnored()
        For Each t In {"DrugLogs", "Inventories", "Drugs", "LockStatus", "Fates"}
            LvuDb.Exec("DELETE FROM " & t)
        Next
        LvuDb.Exec("INSERT INTO Fates (Code, Description, Active, Deleted) VALUES ('0002', 'Broken', 1, 0)")
        Const OtherSafe As String = "LVU0310000000003"
        AddSafe(OtherSafe, "Side Door")
        ' The narc is stocked in this safe, then seen in the other one; this safe then reports a fate for it.
        AddNarcLog(1, NarcAdded("0001", "030004D2"))
        AddNarcLog(5, NarcAdded("0005", "030004D2"), OtherSafe)
        Assert.Equal(0, upd.ProcessLogs())
        AddNarcLog(6, "04000001" & "0002")
        Assert.Equal(0, upd.ProcessLogs())
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM Drugs WHERE TagNumber = 'Morphine-3-1234' AND Active = 1")))
        Assert.Equal(0, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM LockStatus WHERE Status = 'NARC'")))
    End Sub

    <Fact>
    Public Sub OldEntriesAreArchivedOnRequest()
        LvuDb.Exec("DELETE FROM EntryLogArchive")
        LvuDb.Exec("DELETE FROM DbKeys WHERE DbKeyName = 'AANow'")
        LvuDb.Exec("INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('AANow', '1', GETDATE())")
        ' A lock's event time, in whole seconds.
        Dim old = Date.Today.AddDays(-400).AddHours(10)
        LvuDb.Exec("INSERT INTO EntryLog (SessionID, LockSN, UserName, TypeofAccess, AccessCodeUsed, Status, StatusCode, ExtraData, DateOfEntry, TimeOfEntry) VALUES ('', ?, 'ann', 'Pushbutton', '', 'Access granted.', '90', '', ?, ?)", Lsn, old, old)
        LvuDb.Exec("INSERT INTO EntryLog (SessionID, LockSN, UserName, TypeofAccess, AccessCodeUsed, Status, StatusCode, ExtraData, DateOfEntry, TimeOfEntry) VALUES ('', ?, 'ann', 'Pushbutton', '', 'Access granted.', '90', '', GETDATE(), GETDATE())", Lsn)
        Assert.Equal(0, upd.ProcessLogs())
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM EntryLogArchive WHERE LockSN = ?", Lsn)))
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM EntryLog WHERE LockSN = ?", Lsn)))
    End Sub
End Class
