' Stand-in for EntityFramework.Utilities (not served), part 2: the batch Update, InsertAll and UpdateAll
' that 020 calls, done over EF6.

Namespace EntityFramework.Utilities
    Partial Public Class EFBatchOperation(Of TContext As DbContext, T As Class)
        ''' <summary>Sets one property of the matching rows to the modifier's value and saves; returns how many.</summary>
        Public Function Update(Of TP)(prop As Expression(Of Func(Of T, TP)), modifier As Expression(Of Func(Of T, TP))) As Integer
            Dim p = CType(CType(prop.Body, MemberExpression).Member, PropertyInfo), getVal = modifier.Compile()
            Dim rows = _set.Where(_predicate).ToList()
            For Each row In rows
                p.SetValue(row, getVal(row))
            Next
            _context.SaveChanges()
            Return rows.Count
        End Function

        Public Sub InsertAll(items As IEnumerable(Of T))
            For Each item In items
                _set.Add(item)
            Next
            _context.SaveChanges()
        End Sub

        ''' <summary>Writes only the columns the specification names, for each of the given rows.</summary>
        Public Sub UpdateAll(items As IEnumerable(Of T), spec As Action(Of UpdateSpecification(Of T)))
            Dim s As New UpdateSpecification(Of T)
            spec(s)
            For Each item In items
                Dim entry = _context.Entry(item)
                If entry.State = EntityState.Detached Then _set.Attach(item)
                For Each c In s.Columns
                    entry.Property(CType(If(TypeOf c.Body Is UnaryExpression, CType(c.Body, UnaryExpression).Operand, c.Body), MemberExpression).Member.Name).IsModified = True
                Next
            Next
            _context.SaveChanges()
        End Sub
    End Class

    Public Class UpdateSpecification(Of T)
        Friend Columns As Expression(Of Func(Of T, Object))() = {}
        Public Function ColumnsToUpdate(ParamArray properties As Expression(Of Func(Of T, Object))()) As UpdateSpecification(Of T)
            Columns = properties
            Return Me
        End Function
    End Class
End Namespace
