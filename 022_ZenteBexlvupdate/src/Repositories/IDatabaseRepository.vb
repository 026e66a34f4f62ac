' Generic create, read, update and delete contract keyed by an integer id, implemented by
' EntityFrameworkRepository.
Namespace Repositories
Public Interface IDatabaseRepository(Of T)
	Function GetById(id As Integer) As T
	Function GetAll() As IEnumerable(Of T)
	Sub Add(entity As T)
	Sub Update(entity As T)
	Sub Delete(entity As T)
End Interface
End Namespace
