' Gives VB6Variant a default indexed property that passes up to eleven index arguments on to its
' Value member, for both reading and writing. Optional arguments the caller leaves out keep a
' sentinel string as their default. EvalArgumentCount swaps each sentinel for Type.Missing through
' ByRef and returns the highest supplied position. The getter and setter then use that count to
' call Value with exactly that many trailing arguments. Before a write, the setter converts the
' incoming value to the element type when Value holds a typed array.
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.Reflection

Imports DorteTia.VB6Library.VB6Variant
Imports Microsoft.VisualBasic.CompilerServices
Imports VT = Microsoft.VisualBasic.VariantType

#Region "Partial VB6Variant"

Partial Public Structure VB6Variant
    Implements IEnumerable, IConvertible


#Region "Rest original Variant"

    ''' <summary>
    ''' The sentinel default lets an omitted argument be told apart from one passed explicitly as
    ''' Nothing, which still counts as supplied.
    ''' </summary>
    Default Public Property Item( _
        ByVal arg As Object, _
        Optional ByVal arg1 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg2 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg3 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg4 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg5 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg6 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg7 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg8 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg9 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed, _
        Optional ByVal arg10 As Object = "(Missing Value)" & vbVerticalTab & vbFormFeed _
    ) As VB6Variant
        Get
            ' The count is the highest supplied position, not the number supplied. With only arg1
            ' and arg3 given, it is 3, and arg2 goes on as Type.Missing.
            Dim argCount As Integer = EvalArgumentCount( _
                arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10)
            Dim retval As Object
            ' Each arity needs its own call, because the indexed access on Value takes a fixed
            ' argument list. Passing every argument would add trailing Type.Missing indexes.
            Select Case argCount
                Case 0
                    retval = Value(arg)
                Case 1
                    retval = Value(arg, arg1)
                Case 2
                    retval = Value(arg, arg1, arg2)
                Case 3
                    retval = Value(arg, arg1, arg2, arg3)
                Case 4
                    retval = Value(arg, arg1, arg2, arg3, arg4)
                Case 5
                    retval = Value(arg, arg1, arg2, arg3, arg4, arg5)
                Case 6
                    retval = Value(arg, arg1, arg2, arg3, arg4, arg5, arg6)
                Case 7
                    retval = Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7)
                Case 8
                    retval = Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8)
                Case 9
                    retval = Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9)
                Case 10
                    retval = Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10)
                Case Else
                    Throw New Exception("Too many arguments in late-bound calls")
            End Select

            ' The raw element returned by Value is wrapped through CVar6 so the property can
            ' return a VB6Variant.
            Return CVar6(retval)
        End Get
        Set(ByVal newValue As VB6Variant)
            ' By default the VB6Variant itself is stored, which is the right value for VB6Variant
            ' arrays and for non-array targets.
            Dim retval As Object = newValue
            ' When Value holds an array, its element type decides whether the wrapper must be
            ' unwrapped before storing.
            If Value.GetType.IsArray Then
                Dim underlyingType As System.Type = Value.GetType.GetElementType
                If underlyingType IsNot GetType(VB6Variant) Then
                    retval = newValue.Value
                    If TypeOf retval Is IConvertible Then
                        ' Convert.ChangeType rounds when it converts to an integral type. For
                        ' example, a Double 3.7 stored into an Integer array becomes 4. A
                        ' non-IConvertible payload is stored unwrapped and unconverted.
                        retval = Convert.ChangeType(newValue.Value, underlyingType)
                    End If
                End If
            End If

            ' This uses the same counting rule as the getter, so reads and writes with the same
            ' arguments address the same element.
            Select Case EvalArgumentCount(arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10)
                Case 0
                    Value(arg) = retval
                Case 1
                    Value(arg, arg1) = retval
                Case 2
                    Value(arg, arg1, arg2) = retval
                Case 3
                    Value(arg, arg1, arg2, arg3) = retval
                Case 4
                    Value(arg, arg1, arg2, arg3, arg4) = retval
                Case 5
                    Value(arg, arg1, arg2, arg3, arg4, arg5) = retval
                Case 6
                    Value(arg, arg1, arg2, arg3, arg4, arg5, arg6) = retval
                Case 7
                    Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7) = retval
                Case 8
                    Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8) = retval
                Case 9
                    Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9) = retval
                Case 10
                    Value(arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10) = retval
                Case Else
                    Throw New Exception("Too many arguments in late-bound calls")
            End Select
        End Set
    End Property


#End Region

#Region "Value Convertions"

    ''' <summary>
    ''' The arguments are ByRef so that replacing sentinels with Type.Missing reaches the caller's
    ''' locals, which are then passed to Value.
    ''' </summary>
    Private Function EvalArgumentCount( _
    ByRef arg1 As Object, _
    ByRef arg2 As Object, _
    ByRef arg3 As Object, _
    ByRef arg4 As Object, _
    ByRef arg5 As Object, _
    ByRef arg6 As Object, _
    ByRef arg7 As Object, _
    ByRef arg8 As Object, _
    ByRef arg9 As Object, _
    ByRef arg10 As Object) As Integer
        ' The count stays 0 when every optional argument is still the sentinel, which leaves only
        ' arg, the single-index case.
        Dim counter As Integer = 0
        ' String.Equals(Object) is true only for a String with the same characters. So Nothing or
        ' any non-string counts as supplied, and a caller passing this exact text is treated as
        ' having omitted it.
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg1) Then
            arg1 = System.Type.Missing
        Else
            counter = 1
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg2) Then
            arg2 = System.Type.Missing
        Else
            counter = 2
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg3) Then
            arg3 = System.Type.Missing
        Else
            counter = 3
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg4) Then
            arg4 = System.Type.Missing
        Else
            counter = 4
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg5) Then
            arg5 = System.Type.Missing
        Else
            counter = 5
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg6) Then
            arg6 = System.Type.Missing
        Else
            counter = 6
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg7) Then
            arg7 = System.Type.Missing
        Else
            counter = 7
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg8) Then
            arg8 = System.Type.Missing
        Else
            counter = 8
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg9) Then
            arg9 = System.Type.Missing
        Else
            counter = 9
        End If
        If ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(arg10) Then
            arg10 = System.Type.Missing
        Else
            counter = 10
        End If
        ' Later supplied arguments overwrite the counter, so the highest supplied position is the
        ' one returned.
        Return counter
    End Function


#End Region

End Structure

#End Region
