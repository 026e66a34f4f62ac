''' <summary>
''' Lock family bits of the lock-type byte, under the names the manufacturer screen uses (the enum
''' was missing); the values are those of IxlaLix LockType and of LockInfo.IsLockType's numbers:
''' 1 eLock, 4 DortaTro, 8 OEM, 16 the Enterprise cabinet fixture, 32 the 150 series (biolocks).
''' </summary>
Public Enum LockTypes As Byte
    ltElockv = 1
    ltDortaTro = 4
    ltOem = 8
    Enterprise = 16
    ltBioLock = 32
End Enum
