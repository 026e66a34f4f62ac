' Maps a LockRecip row that links a lock serial to a recipient ID. The pair is the key, and
' RecipID is supplied by the caller.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("LockRecip")>
Public Class LockRecip

	<Key, Column(Order:=0), StringLength(50)>
	Public Property LockSN() As String

	<Key, Column(Order:=1), DatabaseGeneratedAttribute(DatabaseGeneratedOption.None)>
	Public Property RecipID() As Integer
End Class
