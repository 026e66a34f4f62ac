' Supplies the integer-division, exponentiation and comparison operators, plus part of the And
' operator, for VB6Variant, with one overload for each pairing of a variant with a Boolean,
' number, Date, String, Char, Object or another variant, on either side. Most overloads only
' convert the plain operand and forward it to one core overload per operator: `\` funnels into the
' Integer overloads, `^` into the Double overloads, and the relational operators into CompareTo.
' In the core `\` and `^` overloads a Null variant operand is passed back as the result, and the
' `\` overloads that divide by a variant raise runtime error 11 when it rounds to zero. The Char
' overloads reuse the String path and return text instead of a variant, and the Object overloads
' try TryCastToVB6Variant before falling back to StrToDbl.
Imports Microsoft.VisualBasic.CompilerServices

Partial Structure VB6Variant : Implements IEnumerable, IConvertible

    ''' <summary>
    ''' CInt turns True into -1 and False into 0, and the (Integer, VB6Variant) overload does the
    ''' rest. For example, True \ a variant reading 2 becomes -1 \ 2, which truncates toward zero to
    ''' 0.
    ''' </summary>
    Public Shared Operator \(num As Boolean, var As VB6Variant) As VB6Variant
        Return CInt(num) \ var
    End Operator

    ''' <summary>
    ''' Byte, Int16, Int64, Single, Double and Decimal operands are all narrowed with CInt and
    ''' forwarded to the two Integer overloads, so Null handling and the zero check live only there.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, num As Byte) As VB6Variant
        Return var \ CInt(num)
    End Operator

    Public Shared Operator \(num As Byte, var As VB6Variant) As VB6Variant
        Return CInt(num) \ var
    End Operator

    Public Shared Operator \(var As VB6Variant, num As Int16) As VB6Variant
        Return var \ CInt(num)
    End Operator

    Public Shared Operator \(num As Int16, var As VB6Variant) As VB6Variant
        Return CInt(num) \ var
    End Operator

    ''' <summary>
    ''' This is the core overload for a variant dividend. Null short-circuits to Null. Otherwise
    ''' StrToDbl reads the variant as a number, CInt rounds it, and Integer `\` truncates toward
    ''' zero. For example, a variant reading 7.5 rounds to 8 (ties go to even), so dividing by 3
    ''' gives 8 \ 3 = 2.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, num As Integer) As VB6Variant
        If var.IsNull Then
            Return var
        Else
            Return CInt(StrToDbl(var)) \ num
        End If
    End Operator

    ''' <summary>
    ''' This is the core overload for a variant divisor. A Null divisor wins over any dividend, so 5
    ''' \ Null gives Null.
    ''' </summary>
    Public Shared Operator \(num As Integer, var As VB6Variant) As VB6Variant
        If var.IsNull Then
            Return var
        Else
            ' The divisor is rounded before the zero test. A variant reading 0.4 becomes 0 and
            ' still raises the error, while 0.6 becomes 1.
            Dim d As Integer = CInt(StrToDbl(var))
            If d = 0 Then
                ' Error 11 is VB's Division by zero number. It is raised through Err so that On
                ' Error handling sees a VB-style error before Integer `\` is ever reached.
                Err.Raise(11)
            End If
            Return num \ d
        End If
    End Operator

    ''' <summary>
    ''' For an Int64 outside the Integer range, CInt throws OverflowException before any division
    ''' takes place.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, num As Int64) As VB6Variant
        Return var \ CInt(num)
    End Operator

    ''' <summary>
    ''' The same Integer-range limit applies to an Int64 dividend, which is narrowed before the
    ''' variant is even inspected.
    ''' </summary>
    Public Shared Operator \(num As Int64, var As VB6Variant) As VB6Variant
        Return CInt(num) \ var
    End Operator

    ''' <summary>
    ''' CInt rounds a Single to the nearest Integer with ties to even. So a variant reading 7
    ''' divided by 2.5 divides by 2, giving 3, and divided by 3.5 divides by 4, giving 1.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, num As Single) As VB6Variant
        Return var \ CInt(num)
    End Operator

    Public Shared Operator \(num As Single, var As VB6Variant) As VB6Variant
        Return CInt(num) \ var
    End Operator

    ''' <summary>
    ''' A Double divisor follows the same round-half-to-even narrowing, and CInt throws for values
    ''' beyond the Integer range.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, num As Double) As VB6Variant
        Return var \ CInt(num)
    End Operator

    ''' <summary>
    ''' The Double dividend is rounded first. The variant divisor is then rounded and zero-checked
    ''' in the (Integer, VB6Variant) overload.
    ''' </summary>
    Public Shared Operator \(num As Double, var As VB6Variant) As VB6Variant
        Return CInt(num) \ var
    End Operator

    Public Shared Operator \(var As VB6Variant, num As Decimal) As VB6Variant
        Return var \ CInt(num)
    End Operator

    Public Shared Operator \(num As Decimal, var As VB6Variant) As VB6Variant
        Return CInt(num) \ var
    End Operator

    ''' <summary>
    ''' The text divisor is read by StrToDbl and rounded by CInt before it reaches the (VB6Variant,
    ''' Integer) overload.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, num As String) As VB6Variant
        Return var \ CInt(StrToDbl(num))
    End Operator

    ''' <summary>
    ''' Because this routes to the (Integer, VB6Variant) overload, a variant that rounds to zero
    ''' raises error 11 here too.
    ''' </summary>
    Public Shared Operator \(num As String, var As VB6Variant) As VB6Variant
        Return CInt(StrToDbl(num)) \ var
    End Operator

    ''' <summary>
    ''' The Char is widened to a one-character String so that the String overload does the work. The
    ''' variant it produces is then converted with CStr, so this pairing yields text rather than a
    ''' VB6Variant.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, str As Char) As String
        Return CStr(var \ CStr(str))
    End Operator

    Public Shared Operator \(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) \ var)
    End Operator

    ''' <summary>
    ''' The dividend's Null is checked before the divisor's, so Null \ x and x \ Null both give
    ''' Null. The divisor is rounded and zero-checked here, while the dividend is converted later by
    ''' the (VB6Variant, Integer) overload that var \ d resolves to.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        If var.IsNull Then
            Return var
        ElseIf var2.IsNull Then
            Return var2
        Else
            Dim d As Integer = CInt(StrToDbl(var2))
            If d = 0 Then
                Err.Raise(11)
            End If
            Return var \ d
        End If
    End Operator

    ''' <summary>
    ''' If TryCastToVB6Variant can wrap the object, the variant-by-variant rules apply, including
    ''' the Null checks and the zero test. Otherwise the object is read by StrToDbl, and the
    ''' overload chosen follows from the type StrToDbl returns.
    ''' </summary>
    Public Shared Operator \(var As VB6Variant, num As Object) As VB6Variant
        Dim num2 As New VB6Variant
        If TryCastToVB6Variant(num, num2) Then
            Return var \ num2
        Else
            Return var \ StrToDbl(num)
        End If
    End Operator

    ''' <summary>
    ''' This mirrors the previous overload with the object as dividend, so a wrapped object still
    ''' gets the variant-by-variant Null order: dividend first, then divisor.
    ''' </summary>
    Public Shared Operator \(num As Object, var As VB6Variant) As VB6Variant
        Dim num2 As New VB6Variant
        If TryCastToVB6Variant(num, num2) Then
            Return num2 \ var
        Else
            Return StrToDbl(num) \ var
        End If
    End Operator

    ''' <summary>
    ''' CDbl turns True into -1.0, so var ^ True is var ^ -1, the reciprocal. For example, a variant
    ''' reading 4 raised to True gives 0.25, and False gives x ^ 0.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, num As Boolean) As VB6Variant
        Return var ^ CDbl(num)
    End Operator

    Public Shared Operator ^(num As Boolean, var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator

    ''' <summary>
    ''' The remaining integer and floating one-liners widen with CDbl into the Double overloads.
    ''' Nothing is rounded to an Integer here, unlike the `\` path.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, num As Byte) As VB6Variant
        Return var ^ CDbl(num)
    End Operator

    Public Shared Operator ^(num As Byte, var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator

    Public Shared Operator ^(var As VB6Variant, num As Int16) As VB6Variant
        Return var ^ CDbl(num)
    End Operator

    Public Shared Operator ^(num As Int16, var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator

    Public Shared Operator ^(var As VB6Variant, num As Integer) As VB6Variant
        Return var ^ CDbl(num)
    End Operator

    Public Shared Operator ^(num As Integer, var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator

    ''' <summary>
    ''' The widening from Int64 to Double cannot overflow, but values beyond 2^53 may lose their low
    ''' digits before the power is taken.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, num As Int64) As VB6Variant
        Return var ^ CDbl(num)
    End Operator

    Public Shared Operator ^(num As Int64, var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator

    Public Shared Operator ^(var As VB6Variant, num As Single) As VB6Variant
        Return var ^ CDbl(num)
    End Operator

    Public Shared Operator ^(num As Single, var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator

    ''' <summary>
    ''' This is the core overload for a variant base. Null gives Null. Otherwise StrToDbl reads the
    ''' variant and Double `^` computes the power, keeping fractional and negative exponents. For
    ''' example, a variant reading 9 raised to 0.5 gives 3.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, num As Double) As VB6Variant
        If var.IsNull Then
            Return var
        Else
            Return CDbl(StrToDbl(var)) ^ num
        End If
    End Operator

    ''' <summary>
    ''' This is the core overload for a variant exponent. A Null exponent makes the whole result
    ''' Null whatever the base.
    ''' </summary>
    Public Shared Operator ^(num As Double, var As VB6Variant) As VB6Variant
        If var.IsNull Then
            Return var
        Else
            Return num ^ CDbl(StrToDbl(var))
        End If
    End Operator

    Public Shared Operator ^(var As VB6Variant, num As Decimal) As VB6Variant
        Return var ^ CDbl(num)
    End Operator

    Public Shared Operator ^(num As Decimal, var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator

    ''' <summary>
    ''' A String exponent is read by StrToDbl and joins the Double path. A String base goes the same
    ''' way in the reversed overload.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, num As String) As VB6Variant
        Return var ^ CDbl(StrToDbl(num))
    End Operator

    Public Shared Operator ^(num As String, var As VB6Variant) As VB6Variant
        Return CDbl(StrToDbl(num)) ^ var
    End Operator

    ''' <summary>
    ''' As with `\`, the Char becomes a String, and the variant result is returned as text through
    ''' CStr.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, str As Char) As String
        Return CStr(var ^ CStr(str))
    End Operator

    Public Shared Operator ^(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) ^ var)
    End Operator

    ''' <summary>
    ''' The exponent's Null is tested before anything about the base, so Empty ^ Null and Null ^
    ''' Null both return the exponent's Null. After that, the base's VarType picks the conversion.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        If var2.VarType = VariantType.Null Then ' Second
            Return var2
        End If
        ' First
        Select Case var.VarType
            Case VariantType.Null
                Return var
            ' An Empty base with a non-Empty exponent yields 0.0 without reading the exponent's
            ' value, so Empty ^ 3 and Empty ^ -1 both give 0.0.
            Case VariantType.Empty
                ' VBA raises an error if both are empty.
                If var2.VarType = VariantType.Empty Then
                    ' Error 6 is VB's Overflow error number.
                    Err.Raise(6)
                End If
                Return New VB6Variant(0.0)
            ' Only a String base goes through StrToDbl. The exponent's Value is converted with
            ' CDbl directly in both this branch and the next, so a String exponent is parsed by
            ' CDbl's own rules here.
            Case VariantType.String
                Return New VB6Variant(CDbl(StrToDbl(var.Value)) ^ CDbl(var2.Value))
            Case Else
                ' Any other base is converted with CDbl on its Value, and the power is wrapped in
                ' a new VB6Variant holding a Double.
                Return New VB6Variant(CDbl(var.Value) ^ CDbl(var2.Value))
        End Select
    End Operator

    ''' <summary>
    ''' A wrapped object takes the variant-by-variant path with its VarType rules, and anything else
    ''' is read by StrToDbl first.
    ''' </summary>
    Public Shared Operator ^(var As VB6Variant, num As Object) As VB6Variant
        Dim num2 As New VB6Variant
        If TryCastToVB6Variant(num, num2) Then
            Return var ^ num2
        Else
            Return var ^ StrToDbl(num)
        End If
    End Operator

    Public Shared Operator ^(num As Object, var As VB6Variant) As VB6Variant
        Dim num2 As New VB6Variant
        If TryCastToVB6Variant(num, num2) Then
            Return num2 ^ var
        Else
            Return StrToDbl(num) ^ var
        End If
    End Operator

    ''' <summary>
    ''' Equality means CompareTo reports 0, and the Boolean outcome is returned inside a VB6Variant.
    ''' </summary>
    Public Shared Operator =(var As VB6Variant, num As Boolean) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    ''' <summary>
    ''' The reversed overload simply swaps sides, because the test does not depend on order. Every
    ''' reversed `=` overload below does the same.
    ''' </summary>
    Public Shared Operator =(num As Boolean, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As Byte) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As Byte, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As Int16) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As Int16, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    ''' <summary>
    ''' Only this overload inspects the comparison result before testing it. When that result is
    ''' Null, it is returned as is instead of being turned into False.
    ''' </summary>
    Public Shared Operator =(var As VB6Variant, num As Integer) As VB6Variant
        Dim result As VB6Variant = var.CompareTo(num)
        If result.IsNull Then
            Return result
        Else
            ' CInt converts the comparison's stored value so that a plain Integer test against 0
            ' decides equality.
            Return CInt(result.Value) = 0
        End If
    End Operator

    Public Shared Operator =(num As Integer, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As Int64) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As Int64, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As Single) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As Single, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As Double) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As Double, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As Decimal) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As Decimal, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As Date) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As Date, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(var As VB6Variant, num As String) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator

    Public Shared Operator =(num As String, var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    ''' <summary>
    ''' The Char is compared as a one-character String, and the True or False outcome comes back as
    ''' text via CStr.
    ''' </summary>
    Public Shared Operator =(var As VB6Variant, str As Char) As String
        Return CStr(var = CStr(str))
    End Operator

    Public Shared Operator =(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) = var)
    End Operator

    ''' <summary>
    ''' Both variant-to-variant and variant-to-Object equality leave all type mixing to CompareTo.
    ''' </summary>
    Public Shared Operator =(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        Return var.CompareTo(var2) = 0
    End Operator

    Public Shared Operator =(var As VB6Variant, obj As Object) As VB6Variant
        Return var.CompareTo(obj) = 0
    End Operator

    Public Shared Operator =(obj As Object, var As VB6Variant) As VB6Variant
        Return var = obj
    End Operator

    ''' <summary>
    ''' Every `&lt;&gt;` overload is the Not of the matching `=`, with reversed operands swapped
    ''' first. Any change to `=` or CompareTo therefore carries over to `&lt;&gt;`.
    ''' </summary>
    Public Shared Operator <>(var As VB6Variant, num As Boolean) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Boolean, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Byte) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Byte, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Int16) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Int16, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Integer) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Integer, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Int64) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Int64, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Single) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Single, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Double) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Double, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Decimal) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As Decimal, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As Date) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(var As VB6Variant, num As String) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(num As String, var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    ''' <summary>
    ''' The Char pairing defers to the String `&lt;&gt;` and returns its outcome as text.
    ''' </summary>
    Public Shared Operator <>(var As VB6Variant, str As Char) As String
        Return CStr(var <> CStr(str))
    End Operator

    Public Shared Operator <>(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) <> var)
    End Operator

    Public Shared Operator <>(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        Return Not (var = var2)
    End Operator

    Public Shared Operator <>(var As VB6Variant, obj As Object) As VB6Variant
        Return Not (var = obj)
    End Operator

    Public Shared Operator <>(obj As Object, var As VB6Variant) As VB6Variant
        Return Not (var = obj)
    End Operator

    ''' <summary>
    ''' Less-than tests CompareTo(num) &lt; 0. For reversed operands, num &lt; var is rewritten as
    ''' var.CompareTo(num) &gt; 0, so every `&lt;` overload calls CompareTo on the variant.
    ''' </summary>
    Public Shared Operator <(var As VB6Variant, num As Boolean) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Boolean, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As Byte) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Byte, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As Int16) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Int16, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    ''' <summary>
    ''' This overload tests for exactly -1 rather than any negative value, so it is True only when
    ''' CompareTo reports -1.
    ''' </summary>
    Public Shared Operator <(var As VB6Variant, num As Integer) As VB6Variant
        Return var.CompareTo(num) = -1
    End Operator

    Public Shared Operator <(num As Integer, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As Int64) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Int64, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As Single) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Single, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As Double) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Double, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As Decimal) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Decimal, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As Date) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As Date, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(var As VB6Variant, num As String) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator <(num As String, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    ''' <summary>
    ''' The Char is treated as a one-character String, and the comparison result is returned as
    ''' text.
    ''' </summary>
    Public Shared Operator <(var As VB6Variant, str As Char) As String
        Return CStr(var < CStr(str))
    End Operator

    Public Shared Operator <(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) < var)
    End Operator

    ''' <summary>
    ''' Variant-to-variant and variant-to-Object ordering depend entirely on CompareTo. The reversed
    ''' Object form flips the sign test instead of the operands.
    ''' </summary>
    Public Shared Operator <(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        Return var.CompareTo(var2) < 0
    End Operator

    Public Shared Operator <(var As VB6Variant, obj As Object) As VB6Variant
        Return var.CompareTo(obj) < 0
    End Operator

    Public Shared Operator <(obj As Object, var As VB6Variant) As VB6Variant
        Return var.CompareTo(obj) > 0
    End Operator

    ''' <summary>
    ''' Greater-than mirrors less-than: var &gt; num is CompareTo &gt; 0, and num &gt; var is
    ''' CompareTo &lt; 0.
    ''' </summary>
    Public Shared Operator >(var As VB6Variant, num As Boolean) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Boolean, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As Byte) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Byte, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As Int16) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Int16, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    ''' <summary>
    ''' Like the matching `&lt;` overload, this one tests for exactly 1, so only a CompareTo result
    ''' of 1 counts as greater.
    ''' </summary>
    Public Shared Operator >(var As VB6Variant, num As Integer) As VB6Variant
        Return var.CompareTo(num) = 1
    End Operator

    Public Shared Operator >(num As Integer, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As Int64) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Int64, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As Single) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Single, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As Double) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Double, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As Decimal) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Decimal, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As Date) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As Date, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, num As String) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator >(num As String, var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(var As VB6Variant, str As Char) As String
        Return CStr(var > CStr(str))
    End Operator

    Public Shared Operator >(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) > var)
    End Operator

    Public Shared Operator >(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        Return var.CompareTo(var2) > 0
    End Operator

    Public Shared Operator >(var As VB6Variant, obj As Object) As VB6Variant
        Return var.CompareTo(obj) > 0
    End Operator

    Public Shared Operator >(obj As Object, var As VB6Variant) As VB6Variant
        Return var.CompareTo(obj) < 0
    End Operator

    ''' <summary>
    ''' `&lt;=` is built as Not of `&gt;`, and reversed pairs call the reversed `&gt;` overload,
    ''' which compares from the variant's side. For example, a variant reading 3 &lt;= 5 has 3 &gt;
    ''' 5 False, so the result is True.
    ''' </summary>
    Public Shared Operator <=(var As VB6Variant, num As Boolean) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Boolean, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Byte) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Byte, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Int16) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Int16, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Integer) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Integer, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Int64) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Int64, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Single) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Single, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Double) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Double, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Decimal) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Decimal, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As Date) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As Date, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, num As String) As VB6Variant
        Return Not (var > num)
    End Operator

    Public Shared Operator <=(num As String, var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    ''' <summary>
    ''' The Char pairing goes through the String `&lt;=` and returns text.
    ''' </summary>
    Public Shared Operator <=(var As VB6Variant, str As Char) As String
        Return CStr(var <= CStr(str))
    End Operator

    Public Shared Operator <=(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) <= var)
    End Operator

    Public Shared Operator <=(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        Return Not (var > var2)
    End Operator

    Public Shared Operator <=(var As VB6Variant, obj As Object) As VB6Variant
        Return Not (var > obj)
    End Operator

    Public Shared Operator <=(obj As Object, var As VB6Variant) As VB6Variant
        Return Not (obj > var)
    End Operator

    ''' <summary>
    ''' `&gt;=` is Not of `&lt;`. For example, a variant reading 5 &gt;= 5 has 5 &lt; 5 False, so
    ''' the result is True. With an Integer operand it relies on the exact -1 test of that `&lt;`
    ''' overload.
    ''' </summary>
    Public Shared Operator >=(var As VB6Variant, num As Boolean) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Boolean, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Byte) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Byte, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Int16) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Int16, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Integer) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Integer, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Int64) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Int64, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Single) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Single, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Double) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Double, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Decimal) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Decimal, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As Date) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As Date, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, num As String) As VB6Variant
        Return Not (var < num)
    End Operator

    Public Shared Operator >=(num As String, var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    ''' <summary>
    ''' As with the other relational Char pairings, the outcome is converted to a String.
    ''' </summary>
    Public Shared Operator >=(var As VB6Variant, str As Char) As String
        Return CStr(var >= CStr(str))
    End Operator

    Public Shared Operator >=(str As Char, var As VB6Variant) As String
        Return CStr(CStr(str) >= var)
    End Operator

    Public Shared Operator >=(var As VB6Variant, var2 As VB6Variant) As VB6Variant
        Return Not (var < var2)
    End Operator

    Public Shared Operator >=(var As VB6Variant, obj As Object) As VB6Variant
        Return Not (var < obj)
    End Operator

    Public Shared Operator >=(obj As Object, var As VB6Variant) As VB6Variant
        Return Not (obj < var)
    End Operator

    ''' <summary>
    ''' Boolean And handles Null as VB does. A False operand gives False even when the variant is
    ''' Null, while True passes the variant through unchanged, Null included.
    ''' </summary>
    Public Shared Operator And(var As VB6Variant, num As Boolean) As VB6Variant
        If Not num Then
            ' The variant is still handed to CheckTrueFalseString before False is returned, so
            ' that check runs even though the variant cannot change the result.
            CheckTrueFalseString(var)
            Return False
        ElseIf var.IsNull Then
            Return var
        ElseIf num Then
            ' Null has already returned above, so on this path CheckTrueFalseString sees only
            ' non-Null variants, and the variant itself is the result.
            CheckTrueFalseString(var)
            Return var
        Else
            Return var And CShort(num)
        End If
    End Operator

    ''' <summary>
    ''' Operands are swapped so that the variant is always first, since And does not depend on
    ''' order.
    ''' </summary>
    Public Shared Operator And(num As Boolean, var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    ''' <summary>
    ''' Byte and the wider integer and floating operands are widened with CDbl and handed to the And
    ''' overload that takes a Double. The reversed forms also put the variant first.
    ''' </summary>
    Public Shared Operator And(var As VB6Variant, num As Byte) As VB6Variant
        Return var And CDbl(num)
    End Operator

    Public Shared Operator And(num As Byte, var As VB6Variant) As VB6Variant
        Return var And CDbl(num)
    End Operator

    Public Shared Operator And(var As VB6Variant, num As Int16) As VB6Variant
        Return var And CDbl(num)
    End Operator

    Public Shared Operator And(num As Int16, var As VB6Variant) As VB6Variant
        Return var And CDbl(num)
    End Operator

    Public Shared Operator And(var As VB6Variant, num As Integer) As VB6Variant
        Return var And CDbl(num)
    End Operator

    Public Shared Operator And(num As Integer, var As VB6Variant) As VB6Variant
        Return var And CDbl(num)
    End Operator

    ''' <summary>
    ''' An Int64 beyond 2^53 may be rounded by CDbl before the Double overload sees it.
    ''' </summary>
    Public Shared Operator And(var As VB6Variant, num As Int64) As VB6Variant
        Return var And CDbl(num)
    End Operator

    Public Shared Operator And(num As Int64, var As VB6Variant) As VB6Variant
        Return var And CDbl(num)
    End Operator

    ''' <summary>
    ''' A Single is widened to Double the same way, so the Double overload alone decides how the
    ''' variant and the number combine.
    ''' </summary>
    Public Shared Operator And(var As VB6Variant, num As Single) As VB6Variant
        Return var And CDbl(num)
    End Operator

End Structure
