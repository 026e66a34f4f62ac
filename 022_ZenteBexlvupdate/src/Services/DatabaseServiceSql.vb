' Holds a Lock repository passed in through the constructor, so any IDatabaseRepository
' implementation, including the Entity Framework one, can be supplied.
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.lvupdate.Repositories

Namespace Services
Public Class DatabaseServiceSql
	Private ReadOnly _lockRepository As IDatabaseRepository(Of Lock)

	Public Sub New(lockRepository As IDatabaseRepository(Of Lock))
		Me._lockRepository = lockRepository
	End Sub
End Class
End Namespace
