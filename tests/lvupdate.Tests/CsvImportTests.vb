Public Class CsvImportTests
    Private ReadOnly upd As clsUpdate
    Private ReadOnly crypt As New clsCrypt()

    Public Sub New()
        LvuDb.Setup()
        upd = New clsUpdate()
    End Sub

    <Fact>
    Public Sub GoodRowGivesEncryptedCredentialAndFlags()
        Dim v = upd.SetValsCsv("jdoe,John Doe,Acme,1234,PIN,,,,Y,N,5678")
        Assert.Equal("0", v(10))
        Assert.Equal("jdoe", v(0))
        Assert.Equal(crypt.EncryptCredType("1234", "EA"), v(3))
        Assert.Equal("EA", v(4))
        Assert.Equal("0", v(5))
        Assert.Equal("9", v(6))
        Assert.Equal("1", v(7))
        Assert.Equal(crypt.EncryptCredType("5678", "EA"), v(8))
    End Sub

    <Fact>
    Public Sub SecondPinEqualToThePrimaryIsRefused()
        Dim v = upd.SetValsCsv("jdoe,John Doe,Acme,1234,PIN,,,,N,N,1234")
        Assert.NotEqual("0", v(10))
        Assert.Contains("2nd Pin not allowed", v(9))
    End Sub

    <Fact>
    Public Sub ProxColumnsGiveAProxcardCredential()
        Dim v = upd.SetValsCsv("card1,Card One,Acme,,,100,12345,26,N,N,")
        Assert.Equal("0", v(10))
        Assert.Equal("AC", v(4))
        Assert.Equal(upd.GenerateProxcode("100", "12345", ProxCardFormat.F26, ProxReaderType.StdProx), crypt.DecryptCred(v(3)))
    End Sub

    <Fact>
    Public Sub InterfaceReaderFormatGivesTheInterfaceReadersProxcode()
        Dim v = upd.SetValsCsv("card2,Card Two,Acme,,,100,12345,48i,N,N,")
        Assert.Equal("0", v(10))
        Assert.Equal(upd.GenerateProxcode("100", "12345", ProxCardFormat.F48, ProxReaderType.IsProxInterface), crypt.DecryptCred(v(3)))
    End Sub

    <Fact>
    Public Sub AllUsersGetAccessToEveryActiveLatch()
        AddOnlyLock("GA-1", 0)
        LvuDb.Exec("INSERT INTO Latch (LockSN, LatchNum, LType, LName, Active) VALUES ('GA-1', 2, 1, 'Second', 0)")
        For Each name In {"ann", "bob"}
            LvuDb.Exec("INSERT INTO UserDef (DTRID, UserName, PIN, PINType, FullName, Company, PassageMode, SuperLevel, PINbased, DualPIN, CreateDateTime, CreateUser, Deleted) " &
                       "VALUES (0, ?, ?, 'EA', ?, 'Acme', 0, 1, 1, '', GETDATE(), 'test', 0)", name, crypt.EncryptCredType("12" & name.Length & name.Length, "EA"), name)
        Next
        Dim report = upd.GiveAllUsersAccess()
        Assert.Contains("successfully granted", report)
        Assert.Equal(2, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM AccessRights AS AR INNER JOIN Latch AS L ON L.LatchID = AR.LatchID WHERE AR.LockSN = 'GA-1' AND L.LatchNum = 1 AND AR.Changed = 1")))
        Assert.Equal(0, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM Latch AS L INNER JOIN AccessRights AS AR ON L.LatchID = AR.LatchID WHERE L.LatchNum = 2")))
    End Sub

    <Fact>
    Public Sub FacilityCodeUsersGetAccessToAMetroLockWithAProxReader()
        AddOnlyLock("LVU0380000000001", 1)
        LvuDb.Exec("INSERT INTO UserDef (DTRID, UserName, PIN, PINType, FullName, Company, PassageMode, SuperLevel, PINbased, DualPIN, CreateDateTime, CreateUser, Deleted) " &
                   "VALUES (0, 'fc', ?, 'FC', 'Facility', 'Acme', 0, 1, 0, '', GETDATE(), 'test', 0)", crypt.EncryptCredType("00000064", "FC"))
        upd.GiveAllUsersAccess()
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM AccessRights WHERE LockSN = 'LVU0380000000001'")))
    End Sub

    ''' <summary>Empties the locks, latches, rights and users, then adds lock sn (a keypad, and a
    ''' proximity reader when prox is 1) with its active latch 1, Main.</summary>
    Private Shared Sub AddOnlyLock(sn As String, prox As Integer)
        For Each t In {"AccessRights", "Latch", "Locks", "lsLocks", "UserDef"}
            LvuDb.Exec("DELETE FROM " & t)
        Next
        LvuDb.Exec("INSERT INTO lsLocks (RecordType, LockSN, LockWas, WasTime, UpdateTime) VALUES (1, ?, '*', GETDATE(), GETDATE())", sn)
        LvuDb.Exec("INSERT INTO Locks (LockSN, DrawerAlarm, LatchConfig, Reader_KBD, Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA) VALUES (?, 0, 0, 1, ?, 0, 0, 0)", sn, prox)
        LvuDb.Exec("INSERT INTO Latch (LockSN, LatchNum, LType, LName, Active) VALUES (?, 1, 1, 'Main', 1)", sn)
    End Sub
End Class
