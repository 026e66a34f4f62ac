''' <summary>
''' DbLock gives three lock kinds fixed numeric codes, and DbOwner numbers four owner roles from
''' zero.
''' </summary>
Public Enum DbLock
	Lsn = 75
	[Global] = 77
	Logs = 79
End Enum

Public Enum DbOwner
	LockView = 0
	LockServ = 1
	Notifier = 2
	LvUpdate = 3
End Enum
