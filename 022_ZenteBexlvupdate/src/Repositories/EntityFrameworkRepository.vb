' Generic Entity Framework repository over one DbSet taken from a shared DbContext. Add, Update
' and Delete only change tracked state, and nothing here calls SaveChanges, so the context's owner
' has to save.
Imports System.Data.Entity

Namespace Repositories
Public Class EntityFrameworkRepository(Of T As Class)
	Implements IDatabaseRepository(Of T)

	Private ReadOnly _context As DbContext
	Private ReadOnly _dbSet As DbSet(Of T)

	Public Sub New(context As DbContext)
		Me._context = context
		Me._dbSet = context.[Set](Of T)()
	End Sub

	Public Function GetById(id As Integer) As T Implements IDatabaseRepository(Of T).GetById
		' Find checks tracked entities before querying and returns Nothing when no row matches.
		Return Me._dbSet.Find(id)
	End Function

	Public Function GetAll() As IEnumerable(Of T) Implements IDatabaseRepository(Of T).GetAll
		' ToList loads the whole table into memory.
		Return Me._dbSet.ToList()
	End Function

	Public Sub Add(entity As T) Implements IDatabaseRepository(Of T).Add
		Me._dbSet.Add(entity)
	End Sub

	Public Sub Update(entity As T) Implements IDatabaseRepository(Of T).Update
		' Marking the entity Modified attaches it if it is detached, so every property is written
		' on save.
		Me._context.Entry(Of T)(entity).State = EntityState.Modified
	End Sub

	Public Sub Delete(entity As T) Implements IDatabaseRepository(Of T).Delete
		Me._dbSet.Remove(entity)
	End Sub
End Class
End Namespace
