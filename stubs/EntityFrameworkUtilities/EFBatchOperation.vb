' Stand-in for EntityFramework.Utilities' EFBatchOperation (not served): For(...).Where(...).Delete(),
' done over EF6 by loading the matching rows, marking them deleted and saving at once.

Namespace EntityFramework.Utilities

    Public NotInheritable Class EFBatchOperation
        Private Sub New()
        End Sub

        Public Shared Function [For](Of TContext As DbContext, T As Class)(context As TContext, dbSet As IDbSet(Of T)) As EFBatchOperation(Of TContext, T)
            Return New EFBatchOperation(Of TContext, T)(context, dbSet)
        End Function
    End Class

    Partial Public Class EFBatchOperation(Of TContext As DbContext, T As Class)
        Private ReadOnly _context As TContext
        Private ReadOnly _set As IDbSet(Of T)
        Private _predicate As Expression(Of Func(Of T, Boolean))

        Friend Sub New(context As TContext, dbSet As IDbSet(Of T))
            _context = context
            _set = dbSet
        End Sub

        Public Function Where(predicate As Expression(Of Func(Of T, Boolean))) As EFBatchOperation(Of TContext, T)
            _predicate = predicate
            Return Me
        End Function

        ''' <summary>Deletes the matching rows in the database now and returns how many.</summary>
        Public Function Delete() As Integer
            Dim rows = _set.Where(_predicate).ToList()
            For Each row In rows
                _context.Entry(row).State = EntityState.Deleted
            Next
            _context.SaveChanges()
            Return rows.Count
        End Function
    End Class
End Namespace
