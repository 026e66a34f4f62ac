' Small types that 022's files name: lock-type bits, default latch types, lock owner names and
' what CheckForUpdate hands its finalizing thread.

''' <summary>Bits of the lock-type byte (eLock4 1, Galletec 2, DortaTro 4; 8, 16 and 32 are
''' written as numbers where used).</summary>
Public Enum LockTypeByte As Byte
    eLock4 = 1
    arms = 2
    snap = 4
End Enum

''' <summary>Latch types of the default Metro latch list: a servo on the first four, none after.</summary>
Public Enum LatchType
    DimplLatchType = 0
    BasicLatchType = 6
End Enum

''' <summary>The names 020 and 023 give DbOwner values when they take the database lock.</summary>
Public Enum DBLOwner
    LUPD_LOCKVIEW = DbOwner.LockView
    MULTI_SRVR = DbOwner.Notifier
End Enum

''' <summary>What CheckForUpdate hands its finalizing thread when the lock did not change.</summary>
Friend Class CfuParamsOnFalse
    Public Lsn As String
    Public JcIs As jCollection
    Public PullFromGroups As Boolean
    Public LockIs As String
End Class
