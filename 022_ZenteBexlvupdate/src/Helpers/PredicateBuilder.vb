' Builds LINQ predicate expressions that can be joined at run time. True and False give constant
' seeds, and Or and And join two predicates into one lambda over the first predicate's parameter,
' so a chain stays one expression tree.
Imports System.Linq.Expressions

Namespace Helpers
Public Module PredicateBuilder
    ''' <summary>
    ''' Constant seed for And chains: joining it with And leaves the other predicate's result
    ''' unchanged.
    ''' </summary>
    Public Function [True](Of T)() As Expression(Of Func(Of T, Boolean))
        Return Function(f) True
    End Function

    Public Function [False](Of T)() As Expression(Of Func(Of T, Boolean))
        Return Function(f) False
    End Function

    ' OR Expression:
    Public Function [Or](Of T)(expr1 As Expression(Of Func(Of T, Boolean)),
        expr2 As Expression(Of Func(Of T, Boolean))) As Expression(Of Func(Of T, Boolean))
        ' Calls the second predicate with the first one's parameter, so both bodies test the same
        ' item.
        Dim invokedExpr = Expression.Invoke(expr2,
            expr1.Parameters.Cast(Of Expression)())
        Return Expression.Lambda(Of Func(Of T, Boolean))(
            Expression.Or(expr1.Body, invokedExpr),
             expr1.Parameters)
    End Function

    ' AND Expression:
    Public Function [And](Of T)(expr1 As Expression(Of Func(Of T, Boolean)),
        expr2 As Expression(Of Func(Of T, Boolean))) As Expression(Of Func(Of T, Boolean))
        Dim invokedExpr = Expression.Invoke(expr2,
            expr1.Parameters.Cast(Of Expression)())
        Return Expression.Lambda(Of Func(Of T, Boolean))(
            Expression.And(expr1.Body, invokedExpr),
             expr1.Parameters)
    End Function

End Module
End Namespace
