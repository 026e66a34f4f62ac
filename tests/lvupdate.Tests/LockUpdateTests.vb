Public Class LockUpdateTests
    Private ReadOnly upd As clsUpdate
    Private ReadOnly crypt As New clsCrypt()
    Private Const Lsn As String = "LVU0310000000001" ' a 150 Series lock

    Public Sub New()
        LvuDb.Setup()
        upd = New clsUpdate()
        For Each t In {"AccessRights", "AccessRightsGroup", "UserGroup", "Latch", "Locks", "UserDef", "lsLocks"}
            LvuDb.Exec("DELETE FROM " & t)
        Next
        LvuDb.Exec("INSERT INTO lsLocks (RecordType, LockSN, LockWas, WasTime, PollTime, UpdateTime) VALUES (1, ?, '*', GETDATE(), DATEADD(d, -1, GETDATE()), GETDATE())", Lsn)
        LvuDb.Exec("INSERT INTO Locks (LockSN, JCObject, LockName, LockType, DrawerAlarm, LatchConfig, AudioVolume, TiltSensitivity, Voltage, Reader_KBD, Reader_PRX, Reader_MAG, Reader_BAR, Reader_XBA) VALUES (?, '*', 'Front Desk', 'U', 0, 0, 50, 50, 0, 1, 0, 0, 0, 0)", Lsn)
        LvuDb.Exec("INSERT INTO Latch (LockSN, LatchNum, LType, LName, Active) VALUES (?, 1, 1, 'Main', 1)", Lsn)
        For Each name In {"ann", "bob"}
            LvuDb.Exec("INSERT INTO UserDef (DTRID, UserName, PIN, PINType, FullName, Company, PassageMode, SuperLevel, PINbased, DualPIN, CreateDateTime, CreateUser, Deleted) " &
                       "VALUES (0, ?, ?, 'EA', ?, 'Acme', 0, 1, 1, '', GETDATE(), 'test', 0)", name, crypt.EncryptCredType(If(name = "ann", "1111", "2222"), "EA"), name)
        Next
        ' ann is to be added to the lock; bob was on it and is to be removed.
        LvuDb.Exec("INSERT INTO AccessRights (UserID, LatchID, LockSN, SlotNum, Deleted, Completed, Changed) SELECT U.UserID, L.LatchID, L.LockSN, 99999, 0, 0, 1 FROM UserDef AS U, Latch AS L WHERE U.UserName = 'ann'")
        LvuDb.Exec("INSERT INTO AccessRights (UserID, LatchID, LockSN, SlotNum, Deleted, Completed, Changed) SELECT U.UserID, L.LatchID, L.LockSN, 2, 1, 0, 1 FROM UserDef AS U, Latch AS L WHERE U.UserName = 'bob'")
    End Sub

    <Fact>
    Public Sub PendingChangesAreSentAndMarkedDone()
        Assert.True(upd.CheckForUpdate(Lsn, "*"))
        Dim image = upd.GetUpdate(Lsn, "*")
        Assert.Contains(crypt.EncryptCredType("1111", "EA") & "=*", image)
        Assert.DoesNotContain(crypt.EncryptCredType("2222", "EA"), image)
        upd.NotifyOfCompletedUpdate(Lsn, image)
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM AccessRights")))
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM AccessRights WHERE Completed = 1 AND Changed = 0")))
        Assert.Equal(image, LvuDb.Scalar("SELECT LockWas FROM lsLocks WHERE RecordType = 1"))
        ' Now the lock holds what the database says: no update, and the check finishes in the background.
        Assert.False(upd.CheckForUpdate(Lsn, image))
        For i = 1 To 50
            If CInt(LvuDb.Scalar("SELECT COUNT(*) FROM lsLocks WHERE RecordType = 75")) = 0 Then Exit For
            Threading.Thread.Sleep(200)
        Next
    End Sub

    <Fact>
    Public Sub GroupRebuildKeepsOtherGroupsPendingRemovals()
        ' ann is in group 1; group 2 is to be taken off a latch that no member of group 1 holds.
        LvuDb.Exec("INSERT INTO UserGroup (UserID, GroupID) SELECT UserID, 1 FROM UserDef WHERE UserName = 'ann'")
        LvuDb.Exec("INSERT INTO AccessRightsGroup (GroupID, LatchID, LockSN, Deleted, Completed, Changed) VALUES (2, 999, 'LVU0310000000009', 1, 0, 0)")
        upd.NotifyOfCompletedUpdate(Lsn, upd.GetUpdate(Lsn, "*"))
        Assert.Equal(1, CInt(LvuDb.Scalar("SELECT COUNT(*) FROM AccessRightsGroup WHERE GroupID = 2 AND Deleted = 1")))
    End Sub
End Class
