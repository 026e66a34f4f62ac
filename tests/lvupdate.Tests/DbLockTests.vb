Public Class DbLockTests
    Private ReadOnly upd As clsUpdate

    Public Sub New()
        LvuDb.Setup()
        upd = New clsUpdate()
        LvuDb.Exec("DELETE FROM lsLocks WHERE RecordType >= 75")
    End Sub

    <Fact>
    Public Sub LockOnASerialNumberKeepsOtherOwnersOutUntilDropped()
        Assert.True(upd.GetDbLock(DbOwner.LockServ, "DBL-1"))
        Assert.False(upd.GetDbLock(DbOwner.LockView, "DBL-1"))
        Assert.True(upd.GetDbLock(DbOwner.LockView, "DBL-2"))
        Assert.False(upd.GetDbLock(DbOwner.LockView, ""))
        upd.DropDbLock(DbOwner.LockServ, "DBL-1")
        Assert.True(upd.GetDbLock(DbOwner.LockView, "DBL-1"))
    End Sub
End Class
