' Maps a row that links a lock serial, a reminder ID and a user ID. All three columns together
' form the key, and the two IDs are supplied by the caller.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Public Class LockUserReminder
	<Key, Column(Order:=0), StringLength(50)>
	Public Property LockSN() As String

	<Key, Column(Order:=1), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
	Public Property ReminderID() As Integer

	<Key, Column(Order:=2), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
	Public Property UserID() As Integer
End Class
