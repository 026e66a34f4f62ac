''' <summary>
''' Interop structures and code enumerations shared by the lock update code. SYSTEMTIME and FILETIME
''' follow the Win32 layouts of the same names: eight Shorts, and two 32-bit halves. LockTzInfo
''' marshals its two flags as VARIANT_BOOL. ParamsPresent, LogRecUpdateFlags and LogMechState are
''' bit masks meant to be tested with And. ML32EventType, NarcInventoryTransition and SlaveEventType
''' are plain codes, and ML32EventType is numbered from zero.
''' </summary>
Public Structure SYSTEMTIME
	Public wYear As Short
	Public wMonth As Short
	Public wDayOfWeek As Short
	Public wDay As Short
	Public wHour As Short
	Public wMinute As Short
	Public wSecond As Short
	Public wMilliseconds As Short
End Structure

Public Structure FILETIME
	Dim lLowDateTime As Integer
	Dim lHighDateTime As Integer
End Structure

Public Structure LockTzInfo
	Dim BiasBase As Short
	Dim CurrentBias As Short
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.VariantBool)>
	Dim DstEnabled As Boolean
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.VariantBool)>
	Dim DstActive As Boolean
End Structure

Public Enum ML32EventType
	LatchInstall
	Latch
	DoorSwitch
	KeyOverride
	Ajar
	BreakIn
	Reserved
End Enum

Public Enum LogRecUpdateFlags
	TempWarn = &H1S
	TempAlarm = &H2S
	AUX_AJAR_ALARM = &H10S
	AUX_BREAKIN_ALARM = &H20S
	DST_ACTIVE = &H40S
	DST_ENABLED = &H80S
	AUX_BREAKIN_ENABLE = &H200S
	AUX_AJAR_ENABLE = &H400S
	TempMute = &H2000S
	TempEnable = &H8000S
	DST_BASE_MASK = &H1FS
End Enum

Public Enum ParamsPresent
	TripLow = &H1
	TripHigh = &H2
	InPeriod = &H4
	PeriodOut = &H8
	Flags = &H10
	Dst = &H20
	TempCurrent = &H40
End Enum

Public Enum NarcInventoryTransition
	AddedPresent = &H0
	StillAbsent = &H1
	StillPresent = &H2
	ToAbsent = &H3
	ToPresent = &H4
	NotTakenOut = &H5
	Consumed = &H6
End Enum

Public Enum SlaveEventType
	''' <summary>
	''' No member has the value 3.
	''' </summary>
	Open = 1
	Drawer = 2
	Tilt = 4
	Alarm = 5
End Enum

Public Enum LogMechState
	Latch1 = &H1S
	Drawer = &H2S
	Tilt = &H4S
	Latch2 = &H8S
	AuxSwitch = &H10S
	PassageMode = &H20S
	KeyOverride = &H40S
End Enum
