' Maps an archived lock status row with the same fields as LockStatu, keyed by StatusID.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("LockStatusArchive")>
Public Class LockStatusArchive
	''' <summary>
	''' DatabaseGeneratedOption.None lets an archived row keep the StatusID it is given instead of
	''' receiving a new one.
	''' </summary>
	<Key, DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
	Public Property StatusID() As Integer

	<Required, StringLength(50)>
	Public Property LockSN() As String
	Public Property InsertDate() As Date
	Public Property OverdueTime() As Date
	Public Property AjarPeriod() As Integer
	Public Property Breakin() As Boolean
	''' <summary>
	''' The temperatures are nullable here, so archived rows may lack readings that LockStatu always
	''' holds.
	''' </summary>
	Public Property CurrTemp() As Integer?
	Public Property MinTemp() As Integer?
	Public Property MaxTemp() As Integer?
	Public Property BatteryState() As Int16
	<Required>
	Public Property MoreData() As String
	<Required, StringLength(100)>
	Public Property Status() As String
	<Required, StringLength(50)>
	Public Property Flags() As String
End Class
