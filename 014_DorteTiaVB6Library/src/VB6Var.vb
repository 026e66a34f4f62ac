' Provides VB6-style built-in functions as shared members that each return a VB6Variant. The
' covered functions are conditional choice, string functions, Int/Fix, CallByName and date
' arithmetic. Each member forwards its arguments to a helper in VB6Methods or VB6VariantMethods,
' or to DateAndTime.DateAdd, and wraps the result with VB6VariantMethods.CVar6. Callers therefore
' always receive a VB6Variant, whatever the helper returned. The members share no state. The
' nested Collection keeps its own Microsoft.VisualBasic.Collection per instance and converts to
' and from VB6Variant through widening operators.
Option Strict On

Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.FirstDayOfWeek
Imports Microsoft.VisualBasic.FirstWeekOfYear
Imports Microsoft.VisualBasic.DateInterval
Imports Microsoft.VisualBasic.Strings

Public Class VB6Var

#Region "Compatibility: Conditional flow control (VB6CndCmd)"
    ''' <summary>
    ''' Both trueValue and falseValue are ByVal arguments, so the caller evaluates both before IIf6
    ''' picks one; only the picked value is wrapped.
    ''' </summary>
    Public Shared Function IIf(ByVal expression As Boolean, ByVal trueValue As Object, ByVal falseValue As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6Methods.IIf6(expression, trueValue, falseValue))
    End Function

    ''' <summary>
    ''' The index and the whole ParamArray go to Choose6 unchanged, so any handling of an index
    ''' outside the array is decided there.
    ''' </summary>
    Public Shared Function Choose(ByVal index As Integer, ByVal ParamArray values() As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6Methods.Choose6(index, values))
    End Function
#End Region

#Region "Compatibility: Strings & binary data (VB6StringVarCmd, VB6StringCmd)"
    ''' <summary>
    ''' The string members take Object rather than String, so converting non-string arguments, such
    ''' as numbers, is left to each helper.
    ''' </summary>
    Public Shared Function Chr(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Chr6(obj))
    End Function

    Public Shared Function [Space](ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Space6(obj))
    End Function

    ''' <summary>
    ''' When no argument is given, the empty-string default is what CurDir6 receives.
    ''' </summary>
    Public Shared Function CurDir(Optional ByVal obj As Object = "") As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.CurDir6(obj))
    End Function

    Public Shared Function Environ(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Environ6(obj))
    End Function

    Public Shared Function Hex(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Hex6(obj))
    End Function

    Public Shared Function Oct(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Oct6(obj))
    End Function

    Public Shared Function LCase(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.LCase6(obj))
    End Function

    Public Shared Function UCase(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.UCase6(obj))
    End Function

    Public Shared Function Left(ByVal obj As Object, ByVal length As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Left6(obj, length))
    End Function

    ''' <summary>
    ''' This overload passes no length, so how much of the string is returned past start is decided
    ''' by the two-argument Mid6.
    ''' </summary>
    Public Overloads Shared Function Mid(ByVal obj As Object, ByVal start As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Mid6(obj, start))
    End Function

    Public Overloads Shared Function Mid(ByVal obj As Object, ByVal start As Object, ByVal length As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Mid6(obj, start, length))
    End Function

    Public Shared Function Right(ByVal obj As Object, ByVal length As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Right6(obj, length))
    End Function

    Public Shared Function LTrim(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.LTrim6(obj))
    End Function

    Public Shared Function RTrim(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.RTrim6(obj))
    End Function

    Public Shared Function Trim(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Trim6(obj))
    End Function

#End Region

#Region "Compatibility: Math"
    ''' <summary>
    ''' Int and Fix hand the whole Object to their helpers, so numeric coercion and rounding
    ''' direction both come from Int6 and Fix6.
    ''' </summary>
    Public Shared Function Int(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Int6(obj))
    End Function

    Public Shared Function Fix(ByVal obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Fix6(obj))
    End Function
#End Region

#Region "Compatibility: Programming (VB6PrgCmd)"
    ''' <summary>
    ''' Args is a plain array, not a ParamArray, so callers must build the array themselves even for
    ''' a single argument.
    ''' </summary>
    Public Shared Function CallByName(ByVal obj As Object, ByVal ProcName As String, ByVal CallType As CallType, ByVal Args() As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.CallByName6(obj, ProcName, CallType, Args))
    End Function
#End Region

#Region "Compatibility: Date and time (VB6DateTimeCmd)"

    ''' <summary>
    ''' The typed DateInterval overload calls the framework DateAdd directly, without a
    ''' VB6VariantMethods helper. CObj boxes the resulting Date before CVar6 wraps it.
    ''' </summary>
    Public Overloads Shared Function DateAdd(ByVal Interval As DateInterval, ByVal Number As Double, ByVal DateValue As Date) As VB6Variant
        Return VB6VariantMethods.CVar6(CObj(DateAndTime.DateAdd(Interval, Number, DateValue)))
    End Function

    ''' <summary>
    ''' The string-interval overload takes the date as Object, so parsing of both the interval
    ''' letters and the date happens in DateAdd6.
    ''' </summary>
    Public Overloads Shared Function DateAdd(ByVal Interval As String, ByVal Number As Double, ByVal DateValue As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(CObj(VB6VariantMethods.DateAdd6(Interval, Number, DateValue)))
    End Function

    ''' <summary>
    ''' When omitted, Sunday and Jan1 are the week settings passed on. Overload resolution picks
    ''' this form only when Interval is a DateInterval and both dates are typed Date.
    ''' </summary>
    Public Overloads Shared Function DateDiff(ByVal Interval As DateInterval, ByVal Date1 As Date, ByVal Date2 As Date, Optional ByVal DayOfWeek As FirstDayOfWeek = Sunday, Optional ByVal WeekOfYear As FirstWeekOfYear = Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(CObj(VB6VariantMethods.DateDiff6(Interval, Date1, Date2, DayOfWeek, WeekOfYear)))
    End Function

    Public Overloads Shared Function DateDiff(ByVal Interval As String, ByVal Date1 As Object, ByVal Date2 As Object, Optional ByVal DayOfWeek As FirstDayOfWeek = Sunday, Optional ByVal WeekOfYear As FirstWeekOfYear = Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(CObj(VB6VariantMethods.DateDiff6(Interval, Date1, Date2, DayOfWeek, WeekOfYear)))
    End Function

    Public Overloads Shared Function DatePart(ByVal Interval As DateInterval, ByVal DateValue As Date, Optional ByVal FirstDayOfWeekValue As FirstDayOfWeek = Sunday, Optional ByVal FirstWeekOfYearValue As FirstWeekOfYear = Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(CObj(VB6VariantMethods.DatePart6(Interval, DateValue, FirstDayOfWeekValue, FirstWeekOfYearValue)))
    End Function

    Public Overloads Shared Function DatePart(ByVal Interval As String, ByVal DateValue As Object, Optional ByVal DayOfWeek As FirstDayOfWeek = Sunday, Optional ByVal WeekOfYear As FirstWeekOfYear = Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(CObj(VB6VariantMethods.DatePart6(Interval, DateValue, DayOfWeek, WeekOfYear)))
    End Function

#End Region

#Region "Compatibility: Collections"
    ''' <summary>
    ''' Keeps a VB collection but returns items as VB6Variant. It also implements IEnumerable so
    ''' that For Each works over it.
    ''' </summary>
    Public Class Collection : Implements IEnumerable

        ''' <summary>
        ''' Protected, so derived classes can reach the underlying collection directly.
        ''' </summary>
        Protected Col As New Microsoft.VisualBasic.Collection

        Public Function Count() As Integer
            Return Col.Count
        End Function

        ''' <summary>
        ''' All four arguments pass straight through, so the VB Collection rules apply: a key
        ''' already in use raises an error, and a Nothing key stores the item without a key.
        ''' </summary>
        Public Sub Add(ByVal item As Object, Optional ByVal key As String = Nothing, _
                Optional ByVal before As Object = Nothing, _
                Optional ByVal after As Object = Nothing)
            Col.Add(item, key, before, after)
        End Sub

        ''' <summary>
        ''' Integer positions follow the VB Collection, which counts from 1, so Item(1) is the first
        ''' item.
        ''' </summary>
        Public Overloads Function Item(ByVal index As Integer) As VB6Variant
            Return VB6VariantMethods.CVar6(Col.Item(index))
        End Function

        Public Overloads Function Item(ByVal index As String) As VB6Variant
            Return VB6VariantMethods.CVar6(Col.Item(index))
        End Function

        ''' <summary>
        ''' The index is first resolved through GetDefaultMember6. Its result, of whatever type,
        ''' goes to Col.Item(Object), which picks position or key lookup itself.
        ''' </summary>
        Public Overloads Function Item(ByVal index As Object) As VB6Variant
            index = VB6SpecialMethods.GetDefaultMember6(index)
            Return VB6VariantMethods.CVar6(Col.Item(index))
        End Function

        Public Overloads Sub Remove(ByVal key As Integer)
            Col.Remove(key)
        End Sub

        Public Overloads Sub Remove(ByVal key As String)
            Col.Remove(key)
        End Sub

        ''' <summary>
        ''' After resolution, only an exact Integer or String is accepted; a boxed Long 2, a Double
        ''' or Nothing fails both TypeOf tests and raises InvalidProcedureCall.
        ''' </summary>
        Public Overloads Sub Remove(ByVal key As Object)
            key = VB6SpecialMethods.GetDefaultMember6(key)
            If TypeOf key Is Integer Then
                Col.Remove(CInt(key))
            ElseIf TypeOf key Is String Then
                Col.Remove(CStr(key))
            Else
                VB6Errors.InvalidProcedureCall()
            End If
        End Sub

        ''' <summary>
        ''' The enumerator yields the stored objects themselves, not VB6Variant wrappers, so For
        ''' Each sees different values than Item returns.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Col.GetEnumerator
        End Function

        ''' <summary>
        ''' Both operators are Widening, so Option Strict On still allows implicit conversion. The
        ''' actual checks live in ConvertToType and ConvertFromType.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal [var] As VB6Variant) As Collection
            Return VB6Variant.ConvertToType(Of Collection)([var])
        End Operator

        Public Shared Widening Operator CType(ByVal obj As Collection) As VB6Variant
            Return VB6Variant.ConvertFromType(Of Collection)(obj)
        End Operator

    End Class
#End Region

End Class
