' Maps one lock status reading: serial, time stamps, ajar period, break-in flag, temperatures,
' battery state, and text status and flags.
Imports System.ComponentModel.DataAnnotations

Public Class LockStatu
	''' <summary>
	''' No DatabaseGenerated attribute is set here, so StatusID follows the default key generation,
	''' unlike LockStatusArchive.
	''' </summary>
	<Key>
	Public Property StatusID() As Integer
	<Required, StringLength(16)>
	Public Property LockSN() As String
	Public Property InsertDate() As Date
	Public Property OverdueTime() As Date
	Public Property AjarPeriod() As Integer
	Public Property Breakin() As Boolean
	Public Property CurrTemp() As Integer
	Public Property MinTemp() As Integer
	Public Property MaxTemp() As Integer
	Public Property BatteryState() As Short
	<Required>
	Public Property MoreData() As String
	<Required, StringLength(100)>
	Public Property Status() As String
	<Required, StringLength(50)>
	Public Property Flags() As String
End Class
