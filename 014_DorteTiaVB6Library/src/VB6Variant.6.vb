' Gives a VB6-style Variant structure its bitwise And, Or, Xor and Mod operators, its conversions
' to and from .NET types, and its IConvertible members. Most operator overloads first reduce the
' other operand to Double: a Char becomes a String, an Object goes through TryCastToVB6Variant or
' StrToDbl, and other types use CDbl, StrToDbl or VB6Methods.CDbl6. They then dispatch to the
' (VB6Variant, Double) overload or the variant-variant overload. Those two overloads apply Null
' propagation, the constant shortcuts, and Int32 bit arithmetic. And, Or and Xor swap operands so
' one overload serves both orders, while Mod keeps the operand order. Conversions to numbers go
' through VB6Methods.CDbl6, and typed arrays are tagged with VariantType.Array combined with their
' element type.
Partial Public Structure VB6Variant
    Implements IEnumerable
    Implements IConvertible

#Region "Operators"

#Region "And"

    ''' <summary>
    ''' Widens the Single to Double and reuses the (VB6Variant, Double) overload; since And is
    ''' commutative, the variant is placed on the left.
    ''' </summary>
    Public Shared Operator And(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return (var And CDbl(num))
    End Operator

    ''' <summary>
    ''' Central numeric And. A zero operand wins over everything, including Null, because the zero
    ''' test runs before the Null test, so Null And 0 gives 0. A -1 operand (all bits set) returns
    ''' var unchanged, and Null otherwise propagates. Every other case rounds both sides to Int32
    ''' with CInt, which rounds half to even and throws OverflowException outside Int32, and then
    ''' ANDs the bits: 6 And 3 gives 2 (110 &amp; 011 = 010).
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Dim res As Integer
        If num = 0 Then
            ' CheckTrueFalseString still runs on var even though the result is already fixed at 0,
            ' so whatever it does to a string operand also happens on this path.
            CheckTrueFalseString(var)
            Return 0
        ElseIf var.IsNull Then
            Return var
        ElseIf num = -1 Then
            CheckTrueFalseString(var)
            ' Returns the original variant with its own type intact, not an Integer copy of it.
            Return var
        Else
            res = CInt(StrToDbl(var)) And CInt(num)
            Return res
        End If
    End Operator

    Public Shared Operator And(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return (var And num)
    End Operator

    ''' <summary>
    ''' The Decimal is narrowed to Double before the bit step, so digits beyond Double precision are
    ''' gone before CInt rounds.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return (var And CDbl(num))
    End Operator

    Public Shared Operator And(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return (var And CDbl(num))
    End Operator

    ''' <summary>
    ''' A Date becomes its numeric serial through VB6Methods.CDbl6 and is then rounded with CInt.
    ''' Unlike the Double overload, there are no 0 or -1 shortcuts here, only Null propagation.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Date) As VB6Variant
        Dim res As Integer
        If var.IsNull Then
            Return var
        Else
            res = CInt(StrToDbl(var)) And CInt(VB6Methods.CDbl6(num))
            Return res
        End If
    End Operator

    Public Shared Operator And(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return (var And num)
    End Operator

    ''' <summary>
    ''' The string is parsed with StrToDbl first, so the Double overload's 0 and -1 shortcuts also
    ''' apply to text that parses to those values.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return (var And StrToDbl(num))
    End Operator

    Public Shared Operator And(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return (var And num)
    End Operator

    ''' <summary>
    ''' Declared as String: the Char becomes a one-character String, the String overload yields a
    ''' VB6Variant, and that result becomes text through the widening conversion to String, which is
    ''' var.ToString.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal str As Char) As String
        Return (var And CStr(str))
    End Operator

    Public Shared Operator And(ByVal str As Char, ByVal var As VB6Variant) As String
        ' CStr(str) And var resolves to the (String, VB6Variant) overload, which swaps the
        ' operands and ends in the same path.
        Return (CStr(str) And var)
    End Operator

    ''' <summary>
    ''' Checks run in a fixed order: a Boolean False on either side gives False, a numeric zero on
    ''' either side gives 0, Null on either side gives Null, and otherwise both sides are parsed
    ''' with StrToDbl and ANDed as Int32. Because False and zero come first, False And Null is False
    ''' and 0 And Null is 0, while True And Null is Null.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Dim res As Integer
        If (var.VarType = VariantType.Boolean) AndAlso (Not CBool(var.Value)) Then
            CheckTrueFalseString(var2)
            Return False
        ElseIf (var2.VarType = VariantType.Boolean) AndAlso (Not CBool(var2.Value)) Then
            CheckTrueFalseString(var)
            Return False
        ElseIf var.IsNumeric AndAlso CDbl(var.Value) = 0 Then
            Return 0
        ElseIf var2.IsNumeric AndAlso CDbl(var2.Value) = 0 Then
            Return 0
        ElseIf var.IsNull OrElse var2.IsNull Then
            Return Null
        Else
            ' For example, 12 And 10 gives 8 (1100 & 1010 = 1000).
            res = CInt(StrToDbl(var)) And CInt(StrToDbl(var2))
            Return res
        End If
    End Operator

    ''' <summary>
    ''' If obj can be read as a VB6Variant, the variant-variant rules apply, including the Boolean
    ''' False shortcut. Otherwise obj is parsed to Double and the Double overload decides.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Dim vb6var As New VB6Variant
        If TryCastToVB6Variant(obj, vb6var) Then
            Return (var And vb6var)
        Else
            Return (var And StrToDbl(obj))
        End If
    End Operator

    Public Shared Operator And(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return (var And obj)
    End Operator

#End Region

#Region "Or"

    ''' <summary>
    ''' Boolean Or: True returns True after CheckTrueFalseString, even when var is Null. False
    ''' returns var unchanged, except that a Null var is returned by the Null test first.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        If num Then
            CheckTrueFalseString(var)
            Return True
        End If

        If var.IsNull Then Return var

        If Not num Then
            CheckTrueFalseString(var)
            Return var
        End If

        Return CShort(num) Or var
    End Operator

    Public Shared Operator Or(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return (var Or num)
    End Operator

    ''' <summary>
    ''' Byte, Short, Integer, Long and Single operands all widen to Double and reuse the Double
    ''' overload in both operand orders.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    ''' <summary>
    ''' Mirrors the numeric And. A -1 operand returns True before the Null test, so Null Or -1 is
    ''' True. Null then propagates, and 0 returns var unchanged. Other values are rounded to Int32
    ''' and ORed: 5 Or 2 gives 7.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Dim res As Integer
        If num = -1 Then
            CheckTrueFalseString(var)
            ' The result is the Boolean True, not the number -1, so the outcome carries a Boolean
            ' type.
            Return True
        ElseIf var.IsNull Then
            Return var
        ElseIf num = 0 Then
            CheckTrueFalseString(var)
            Return var
        Else
            res = CInt(StrToDbl(var)) Or CInt(num)
            Return res
        End If
    End Operator

    Public Shared Operator Or(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return (var Or num)
    End Operator

    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    Public Shared Operator Or(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return (var Or CDbl(num))
    End Operator

    ''' <summary>
    ''' As with And, a Date goes through CDbl6 and CInt with no 0 or -1 shortcuts.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As Date) As VB6Variant
        Dim res As Integer
        If var.IsNull Then
            Return var
        Else
            res = CInt(StrToDbl(var)) Or CInt(VB6Methods.CDbl6(num))
            Return res
        End If
    End Operator

    Public Shared Operator Or(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return (var Or num)
    End Operator

    ''' <summary>
    ''' StrToDbl runs first, so a string that parses to -1 returns True through the Double overload.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return (var Or StrToDbl(num))
    End Operator

    Public Shared Operator Or(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return (var Or num)
    End Operator

    ''' <summary>
    ''' Same Char-to-String route as And, with the final VB6Variant turned into text by ToString.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal str As Char) As String
        Return (var Or CStr(str))
    End Operator

    Public Shared Operator Or(ByVal str As Char, ByVal var As VB6Variant) As String
        Return (CStr(str) Or var)
    End Operator

    ''' <summary>
    ''' Checks run in order: a Boolean True on either side gives True, a numeric -1 on either side
    ''' gives -1, Null then propagates, and the rest is an Int32 OR. So True Or Null is True, -1 Or
    ''' Null is -1, and False Or Null is Null.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Dim res As Integer
        If (var.VarType = VariantType.Boolean) AndAlso CBool(var.Value) Then
            CheckTrueFalseString(var2)
            Return True
        ElseIf (var2.VarType = VariantType.Boolean) AndAlso CBool(var2.Value) Then
            CheckTrueFalseString(var)
            Return True
        ElseIf var.IsNumeric AndAlso CDbl(var.Value) = -1 Then
            Return -1
        ElseIf var2.IsNumeric AndAlso CDbl(var2.Value) = -1 Then
            Return -1
        ElseIf var.IsNull OrElse var2.IsNull Then
            Return Null
        Else
            ' For example, 4 Or 1 gives 5 (100 | 001 = 101).
            res = CInt(StrToDbl(var)) Or CInt(StrToDbl(var2))
            Return res
        End If
    End Operator

    ''' <summary>
    ''' If obj can be read as a VB6Variant, the variant-variant Or runs; otherwise obj is parsed
    ''' with StrToDbl and the Double overload runs.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Dim vb6var As New VB6Variant
        If TryCastToVB6Variant(obj, vb6var) Then
            Return (var Or vb6var)
        Else
            Return (var Or StrToDbl(obj))
        End If
    End Operator

    Public Shared Operator Or(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return (var Or obj)
    End Operator

#End Region

#Region "Xor"

    ''' <summary>
    ''' Xor cannot be settled without var, so a Null var returns Null for either Boolean. False
    ''' leaves var unchanged. True becomes CShort(True) = -1, and -1 Xor var passes through the
    ''' Short and Double overloads to a bitwise complement: 5 Xor True gives -6.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        If var.IsNull Then Return var

        If Not num Then
            CheckTrueFalseString(var)
            Return var
        End If

        Return CShort(num) Xor var
    End Operator

    Public Shared Operator Xor(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor num)
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    ''' <summary>
    ''' Null propagates first, and 0 returns var unchanged. Any other value is rounded to Int32 and
    ''' XORed: 6 Xor 3 gives 5. There is no -1 shortcut, because -1 flips every bit instead of
    ''' fixing the result.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Dim res As Integer
        If var.IsNull Then
            Return var
        ElseIf num = 0 Then
            CheckTrueFalseString(var)
            Return var
        Else
            res = CInt(StrToDbl(var)) Xor CInt(num)
            Return res
        End If
    End Operator

    Public Shared Operator Xor(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor num)
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor CDbl(num))
    End Operator

    ''' <summary>
    ''' A Date becomes its CDbl6 serial rounded with CInt; a zero date serial is not given the
    ''' identity shortcut of the Double overload.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As Date) As VB6Variant
        Dim res As Integer
        If var.IsNull Then
            Return var
        Else
            res = CInt(StrToDbl(var)) Xor CInt(VB6Methods.CDbl6(num))
            Return res
        End If
    End Operator

    Public Shared Operator Xor(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor num)
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return (var Xor StrToDbl(num))
    End Operator

    Public Shared Operator Xor(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor num)
    End Operator

    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal str As Char) As String
        Return (var Xor CStr(str))
    End Operator

    Public Shared Operator Xor(ByVal str As Char, ByVal var As VB6Variant) As String
        Return (CStr(str) Xor var)
    End Operator

    ''' <summary>
    ''' A Boolean False or a numeric zero on either side acts as the identity, so the other operand
    ''' is returned as is, Null included. Only after those checks does Null propagate, and the
    ''' remaining case is an Int32 XOR.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Dim res As Integer
        If (var.VarType = VariantType.Boolean) AndAlso (Not CBool(var.Value)) Then
            ' StrToDbl's result is discarded. The call only puts var2 through the same parsing the
            ' full XOR would, so any exception it raises still surfaces, while var2 itself is
            ' returned unconverted.
            StrToDbl(var2)
            Return var2
        ElseIf (var2.VarType = VariantType.Boolean) AndAlso (Not CBool(var2.Value)) Then
            StrToDbl(var)
            Return var
        ElseIf var.IsNumeric AndAlso CDbl(var.Value) = 0 Then
            Return var2
        ElseIf var2.IsNumeric AndAlso CDbl(var2.Value) = 0 Then
            Return var
        ElseIf var.IsNull OrElse var2.IsNull Then
            Return Null
        Else
            res = CInt(StrToDbl(var)) Xor CInt(StrToDbl(var2))
            Return res
        End If
    End Operator

    ''' <summary>
    ''' If obj can be read as a VB6Variant, the variant-variant Xor runs; otherwise obj is parsed to
    ''' Double first.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Dim vb6var As New VB6Variant
        If TryCastToVB6Variant(obj, vb6var) Then
            Return (var Xor vb6var)
        Else
            Return (var Xor StrToDbl(obj))
        End If
    End Operator

    Public Shared Operator Xor(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return (var Xor obj)
    End Operator

#End Region

#Region "Mod"

    ''' <summary>
    ''' Both sides become Short, the variant through its widening conversion (CDbl6 then CShort).
    ''' False converts to 0, so x Mod False raises DivideByZeroException. True is -1, so x Mod True
    ''' gives 0.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        If var.IsNull Then Return var
        Return CShort(var) Mod CShort(num)
    End Operator

    ''' <summary>
    ''' In this order True is the dividend, so the result is -1 Mod var, and a var that rounds to 0
    ''' raises DivideByZeroException.
    ''' </summary>
    Public Shared Operator Mod(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        If var.IsNull Then Return var
        Return CShort(num) Mod CShort(var)
    End Operator

    ''' <summary>
    ''' A Byte variant keeps Byte arithmetic and returns a Byte. Any other variant is rounded to
    ''' Short first, so 300.6 becomes 301, and 301 Mod 7 gives 0 as a Short.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        If var.IsNull Then Return var
        If var.VarType = VariantType.Byte Then
            Return CByte(var) Mod num
        Else
            Return CShort(var) Mod num
        End If
    End Operator

    Public Shared Operator Mod(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        If var.IsNull Then Return var
        If var.VarType = VariantType.Byte Then
            Return num Mod CByte(var)
        Else
            Return num Mod CShort(var)
        End If
    End Operator

    ''' <summary>
    ''' The variant is rounded to Short and the result is a Short.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        If var.IsNull Then Return var
        If (var.VarType = VariantType.Byte) OrElse (var.VarType = VariantType.Short) Then
            Return CShort(var) Mod num
        Else
            Return CShort(var) Mod num
        End If
    End Operator

    Public Shared Operator Mod(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        If var.IsNull Then Return var
        If (var.VarType = VariantType.Byte) OrElse (var.VarType = VariantType.Short) Then
            Return num Mod CShort(var)
        Else
            Return num Mod CShort(var)
        End If
    End Operator

    ''' <summary>
    ''' CInt(var) goes through the widening conversion, so the variant is read with CDbl6 and
    ''' rounded half to even before the remainder.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        If var.IsNull Then Return var
        Return (CInt(var) Mod num)
    End Operator

    Public Shared Operator Mod(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        If var.IsNull Then Return var
        Return (num Mod CInt(var))
    End Operator

    ''' <summary>
    ''' Long, Single, Decimal, Date and String operands are converted to Double and handled by the
    ''' Double overloads in the same operand order, since Mod is not commutative.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        Return (var Mod CDbl(num))
    End Operator

    Public Shared Operator Mod(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return (CDbl(num) Mod var)
    End Operator

    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return (var Mod CDbl(num))
    End Operator

    Public Shared Operator Mod(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return (CDbl(num) Mod var)
    End Operator

    ''' <summary>
    ''' Both operands are rounded to Int32 before dividing, so fractions never reach the remainder:
    ''' 7.5 Mod 2.4 becomes 8 Mod 2 and gives 0. A divisor that rounds to 0, such as 0.4, raises
    ''' DivideByZeroException. The sign follows the dividend, so -7 Mod 3 gives -1.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        If var.IsNull Then Return var
        Return CInt(StrToDbl(var)) Mod CInt(num)
    End Operator

    Public Shared Operator Mod(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        If var.IsNull Then Return var
        ' For example, 10 Mod a variant holding 2.5 rounds 2.5 to 2 and gives 0.
        Return CInt(num) Mod CInt(StrToDbl(var))
    End Operator

    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return (var Mod CDbl(num))
    End Operator

    Public Shared Operator Mod(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return (CDbl(num) Mod var)
    End Operator

    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As Date) As VB6Variant
        Return (var Mod VB6Methods.CDbl6(num))
    End Operator

    Public Shared Operator Mod(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return (VB6Methods.CDbl6(num) Mod var)
    End Operator

    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return (var Mod StrToDbl(num))
    End Operator

    Public Shared Operator Mod(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return (StrToDbl(num) Mod var)
    End Operator

    ''' <summary>
    ''' The Char becomes a String, the String Mod runs, and the result is returned as text through
    ''' ToString.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal str As Char) As String
        Return (var Mod CStr(str))
    End Operator

    Public Shared Operator Mod(ByVal str As Char, ByVal var As VB6Variant) As String
        Return (CStr(str) Mod var)
    End Operator

    ''' <summary>
    ''' Null on either side is returned, with the left side checked first. Otherwise both sides go
    ''' through StrToDbl and CInt, so numeric text is parsed before the integer remainder is taken.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        If var.IsNull Then Return var
        If var2.IsNull Then Return var2
        Return CInt(StrToDbl(var)) Mod CInt(StrToDbl(var2))
    End Operator

    Public Shared Operator Mod(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Dim vb6var As New VB6Variant
        If TryCastToVB6Variant(obj, vb6var) Then
            Return (var Mod vb6var)
        Else
            Return (var Mod StrToDbl(obj))
        End If
    End Operator

    ''' <summary>
    ''' Unlike the commutative operators, obj stays on the left, so obj Mod var keeps obj as the
    ''' dividend.
    ''' </summary>
    Public Shared Operator Mod(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Dim vb6var As New VB6Variant
        If TryCastToVB6Variant(obj, vb6var) Then
            Return (vb6var Mod var)
        Else
            Return (StrToDbl(obj) Mod var)
        End If
    End Operator

#End Region

#End Region

#Region "Conversion and Casting operators"

#Region "To other types"

    ''' <summary>
    ''' A String variant uses VB's own String-to-Boolean conversion of the stored value, which
    ''' accepts "True", "False" and numeric text and throws InvalidCastException on other text. Any
    ''' other variant is False when Null or numerically 0 and True otherwise, so 0.0 is False and
    ''' 0.1 is True.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Boolean
        If var.VarType = VariantType.String Then _
            Return CType(var.Value, Boolean)
        If var.IsNull OrElse VB6Methods.CDbl6(var) = 0 Then Return False
        Return True
    End Operator

    ''' <summary>
    ''' Numeric conversions go through CDbl6 and then VB's CByte, CShort, CInt or CLng, which round
    ''' half to even and raise OverflowException when out of range: 2.5 gives 2, 3.5 gives 4, and
    ''' 256 overflows Byte. Because they are declared Widening, VB applies them implicitly.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Byte
        Return CByte(VB6Methods.CDbl6(var))
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Short
        Return CShort(VB6Methods.CDbl6(var))
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Integer
        Return CInt(VB6Methods.CDbl6(var))
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Long
        Return CLng(VB6Methods.CDbl6(var))
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Single
        Return CSng(VB6Methods.CDbl6(var))
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Double
        Return VB6Methods.CDbl6(var)
    End Operator

    ''' <summary>
    ''' A stored Decimal is returned directly so it keeps all its digits. Other values pass through
    ''' Double, which holds only about 15 to 16 significant digits.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Decimal
        If TypeOf var.Value Is Decimal Then
            Return CType(var.Value, Decimal)
        Else
            Return CDec(VB6Methods.CDbl6(var))
        End If
    End Operator

    ''' <summary>
    ''' Numeric and Empty variants are read as a day count added to the fixed base date, with the
    ''' fraction becoming time of day, so 1.5 gives the base date plus one day and twelve hours. All
    ''' other variants, strings included, go to VB6Methods.CDate6.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Date
        If var.IsNumeric OrElse var.IsEmpty Then
            Return #12/30/1899#.AddDays(VB6Methods.CDbl6(var))
        Else
            Return VB6Methods.CDate6(var.Value)
        End If
    End Operator

    ''' <summary>
    ''' The Char overloads of And, Or, Xor and Mod depend on this conversion for their String
    ''' results.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As String
        Return var.ToString
    End Operator

    ''' <summary>
    ''' Empty converts to Nothing. A variant that is neither flagged as an array nor holding a .NET
    ''' array, and whose Value is not Nothing, is reported through VB6Errors.TypeMismatch. A Nothing
    ''' Value skips that check, and DirectCast then returns Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Array
        If var.IsEmpty Then Return Nothing
        If Not var.IsArray AndAlso var.Value IsNot Nothing AndAlso Not var.Value.GetType.IsArray Then VB6Errors.TypeMismatch(Nothing)
        Return DirectCast(var.Value, Array)
    End Operator

    ''' <summary>
    ''' The variant is rounded to Int32 through the Integer conversion and decoded as an OLE color
    ''' by VB6Support.FromOleColor6.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As System.Drawing.Color
        Return VB6Support.FromOleColor6(CInt(var))
    End Operator

    ''' <summary>
    ''' No type check is made here: a Value of another type makes DirectCast throw
    ''' InvalidCastException, and a Nothing Value gives Nothing.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As Collection
        Return DirectCast(var.Value, Collection)
    End Operator

#End Region

#Region "From other types"

    ''' <summary>
    ''' Scalar conversions use the one-argument constructor and leave the choice of VariantType to
    ''' it.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As Boolean) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Byte) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Short) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Integer) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Long) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Single) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Double) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Decimal) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Date) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As String) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    ''' <summary>
    ''' A plain Array uses the one-argument constructor, while the typed arrays below pass their
    ''' element type explicitly.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As Array) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As DBNull) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    ''' <summary>
    ''' The variant stores the OLE color value from VB6Support.ToOleColor6, so converting back to
    ''' Color goes through CInt and FromOleColor6.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As System.Drawing.Color) As VB6Variant
        Return New VB6Variant(VB6Support.ToOleColor6(val))
    End Operator

    Public Shared Widening Operator CType(ByVal val As Collection) As VB6Variant
        Return New VB6Variant(val)
    End Operator

    ''' <summary>
    ''' Each typed array is tagged by OR-ing VariantType.Array with its element type, for example
    ''' Array Or Integer for an Integer().
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As Boolean()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Boolean)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Byte()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Byte)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Short()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Short)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Integer()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Integer)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Long()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Long)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Single()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Single)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Double()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Double)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Decimal()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Decimal)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Date()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Date)
    End Operator

    Public Shared Widening Operator CType(ByVal val As String()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.String)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Object()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Object)
    End Operator

    Public Shared Widening Operator CType(ByVal val As VB6Variant()) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Variant)
    End Operator

    ''' <summary>
    ''' Two-dimensional arrays get the same tags as one-dimensional ones, so the rank is known only
    ''' from the stored array.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As Boolean(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Boolean)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Byte(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Byte)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Short(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Short)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Integer(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Integer)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Long(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Long)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Single(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Single)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Double(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Double)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Decimal(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Decimal)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Date(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Date)
    End Operator

    Public Shared Widening Operator CType(ByVal val As String(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.String)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Object(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Object)
    End Operator

    Public Shared Widening Operator CType(ByVal val As VB6Variant(,)) As VB6Variant
        Return New VB6Variant(val, VariantType.Array Or VariantType.Variant)
    End Operator

#End Region

#End Region

#Region "IConvertible Implementation"

    ''' <summary>
    ''' TryCast gives Nothing when Value does not implement IConvertible, for example an array or a
    ''' Collection.
    ''' </summary>
    Private ReadOnly Property IConvertibleValue() As IConvertible
        Get
            Return TryCast(Value, IConvertible)
        End Get
    End Property

    ''' <summary>
    ''' Null, Empty and non-convertible values report TypeCode.Object; any other value reports its
    ''' own type code.
    ''' </summary>
    Private Function System_IConvertible_GetTypeCode() As System.TypeCode Implements System.IConvertible.GetTypeCode
        If (Not IsNull) AndAlso (Not IsEmpty) AndAlso (IConvertibleValue IsNot Nothing) Then Return IConvertibleValue.GetTypeCode()
        Return System.TypeCode.Object
    End Function

    ''' <summary>
    ''' Each conversion forwards to the stored value's IConvertible with the caller's provider, so
    ''' results and exceptions are those of the underlying type. These members need Value to
    ''' implement IConvertible, because IConvertibleValue is Nothing otherwise.
    ''' </summary>
    Private Function System_IConvertible_ToBoolean(ByVal provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
        Return IConvertibleValue.ToBoolean(provider)
    End Function

    Private Function System_IConvertible_ToByte(ByVal provider As IFormatProvider) As Byte Implements IConvertible.ToByte
        Return IConvertibleValue.ToByte(provider)
    End Function

    Private Function System_IConvertible_ToChar(ByVal provider As IFormatProvider) As Char Implements IConvertible.ToChar
        Return IConvertibleValue.ToChar(provider)
    End Function

    Private Function System_IConvertible_ToDateTime(ByVal provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
        Return IConvertibleValue.ToDateTime(provider)
    End Function

    Private Function System_IConvertible_ToDecimal(ByVal provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
        Return IConvertibleValue.ToDecimal(provider)
    End Function

    Private Function System_IConvertible_ToDouble(ByVal provider As IFormatProvider) As Double Implements IConvertible.ToDouble
        Return IConvertibleValue.ToDouble(provider)
    End Function

    Private Function System_IConvertible_ToInt16(ByVal provider As IFormatProvider) As Short Implements IConvertible.ToInt16
        Return IConvertibleValue.ToInt16(provider)
    End Function

    Private Function System_IConvertible_ToInt32(ByVal provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
        Return IConvertibleValue.ToInt32(provider)
    End Function

    Private Function System_IConvertible_ToInt64(ByVal provider As IFormatProvider) As Long Implements IConvertible.ToInt64
        Return IConvertibleValue.ToInt64(provider)
    End Function

    Private Function System_IConvertible_ToSByte(ByVal provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
        Return IConvertibleValue.ToSByte(provider)
    End Function

    Private Function System_IConvertible_ToSingle(ByVal provider As IFormatProvider) As Single Implements IConvertible.ToSingle
        Return IConvertibleValue.ToSingle(provider)
    End Function

    Private Function System_IConvertible_ToString(ByVal provider As IFormatProvider) As String Implements IConvertible.ToString
        Return IConvertibleValue.ToString(provider)
    End Function

    ''' <summary>
    ''' ToType also forwards, so a conversion to an arbitrary target type is decided entirely by the
    ''' stored value.
    ''' </summary>
    Private Function System_IConvertible_ToType(ByVal conversionType As System.Type, ByVal provider As IFormatProvider) As Object Implements IConvertible.ToType
        Return IConvertibleValue.ToType(conversionType, provider)
    End Function

    Private Function System_IConvertible_ToUInt16(ByVal provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
        Return IConvertibleValue.ToUInt16(provider)
    End Function

    Private Function System_IConvertible_ToUInt32(ByVal provider As IFormatProvider) As UInt32 Implements IConvertible.ToUInt32
        Return IConvertibleValue.ToUInt32(provider)
    End Function

    Private Function System_IConvertible_ToUInt64(ByVal provider As IFormatProvider) As UInt64 Implements IConvertible.ToUInt64
        Return IConvertibleValue.ToUInt64(provider)
    End Function

#End Region

End Structure
